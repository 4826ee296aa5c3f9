' Builds the text of simulated switch show commands by querying the shared OLE DB Connection for
' the device named in system_device, and padding each column with Space so fields line up under a
' fixed header. The terse interface listings call fetch_ipv6add for each interface to add an inet6
' block. The IPv6 RIP and OSPF interface listings first look up the device number, then check each
' interface's protocol through check_ripprotocol_exists or check_ospfprotocol_exists. The version,
' history and CLI routines write into the shared cmd_status string instead of returning a value.
' The two config routines rewrite cmds_show in place, nest its entries in braces and write
' config_stmt.txt under App_path.
Imports System.Data.OleDb

Partial Module modsim
    ''' <summary>
    ''' Lists every interface of the current device, one row per joined row, with both Admin and
    ''' Link taken from int_status and Remote fixed at "0/0". For "ge-0/0/0" (8 characters),
    ''' Space(13 - 8) adds 5 spaces so the state starts at column 14. Interface names must stay
    ''' under 14 characters, IPv4 addresses under 46 and so on, because Space throws when given a
    ''' negative count.
    ''' </summary>
    Private Function functoret_showinterface_tersedet() As String
        'Function to return terse details of interfaces
        Dim str1, str3, stradmin, strlink As String
        Dim flg As Boolean


        Dim addr As String
        Dim ret1 As String
        Dim ipv6det As String
        Dim cmdsql As OleDbCommand
        Dim rsql As OleDbDataReader
        Dim stradmin1 As String


        str1 = ""
        str3 = ""
        stradmin = ""
        'Variables to store the interface details

        ret1 = "interface    Admin   Link   Proto    Local" & Space(40) & "Remote"

        ' The join keeps only interfaces whose dev_num belongs to the dev_names row for
        ' system_device, and a Nothing device name is sent as an empty string.
        cmdsql = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rsql = cmdsql.ExecuteReader()
        ' The Finally closes the reader even when a read fails, for example when a null int_status
        ' cannot be converted to the Boolean flg.
        Try
        While rsql.Read()
            ''Iterating through the dataset, populating 
            'the variables with values from db
            str3 = rsql(0)
            flg = rsql(1)
            addr = rsql(2)

            'Setting the varibles which indicates the status
            'of the interface depending on the vlaue of flg
            'for status of global admin
            If flg = True Then
                stradmin = "up"
                stradmin1 = "up"
            ElseIf flg = False Then
                stradmin = "down"
                stradmin1 = "down"
            End If

            ' A non-empty result is the two-line inet6 block for this interface, and it is placed
            ' directly under the IPv4 row.
            ipv6det = fetch_ipv6add(str3)
            If ipv6det <> "" Then
                ret1 = ret1 + vbCrLf + str3 + Space(13 - Len(str3)) + stradmin + Space(8 - Len(stradmin)) + stradmin1 + Space(7 - Len(stradmin1)) + "inet     " + addr + Space(45 - Len(addr)) + "0/0" + vbCrLf + ipv6det
            Else
                ret1 = ret1 + vbCrLf + str3 + Space(13 - Len(str3)) + stradmin + Space(8 - Len(stradmin)) + stradmin1 + Space(7 - Len(stradmin1)) + "inet     " + addr + Space(45 - Len(addr)) + "0/0"
            End If
        End While

        Finally
            rsql.Close()
        End Try
        ''returning the variable which has the
        'formatted details of the interface to populate the screen
        Return ret1
    End Function
    ''' <summary>
    ''' Does the same as the full listing for the single interface named in commands(2), and prints
    ''' that name rather than the stored one. If no row matches the device and name, only the header
    ''' is returned.
    ''' </summary>
    Private Function functoret_interface_tersedet() As String
        'To return terse details of a interface
        Dim str1, str3, stradmin, strlink As String
        Dim flg1, flg2 As Boolean
        Dim addr, ret1 As String
        Dim ipv6det As String
        Dim cmdsql As OleDbCommand
        Dim rsql As OleDbDataReader
        Dim stradmin1 As String
        Dim int_name As String
        int_name = commands(2)
        str1 = ""
        str3 = ""
        stradmin = ""

        ret1 = "interface    Admin   Link   Proto    Local                                        Remote"
        ' Both the device name and the interface name must match, so a name from another device
        ' gives no rows.
        cmdsql = New OleDbCommand("select interface_details_pmt.int_status,interface_details_pmt.interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=? and interface_name=?", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        cmdsql.Parameters.AddWithValue("@interface_name", If(int_name, ""))
        rsql = cmdsql.ExecuteReader()

        'Setting the varibles which indicates the status
        'of the interface depending on the vlaue of flg
        'for status of global admin
        While rsql.Read()
            flg1 = rsql(0)
            addr = rsql(1)

            If flg1 = True Then
                stradmin = "up"
                stradmin1 = "up"
            ElseIf flg1 = False Then
                stradmin = "down"
                stradmin1 = "down"

            End If

            ' IPv6 details are looked up by the name that was typed, which matched the row through
            ' the interface_name filter above.
            ipv6det = fetch_ipv6add(int_name)
            If ipv6det <> "" Then
                ret1 = ret1 + vbCrLf + int_name + Space(13 - Len(int_name)) + stradmin + Space(8 - Len(stradmin)) + stradmin1 + Space(7 - Len(stradmin1)) + "inet     " + addr + Space(45 - Len(addr)) + "0/0" + vbCrLf + ipv6det
            Else
                ret1 = ret1 + vbCrLf + int_name + Space(13 - Len(int_name)) + stradmin + Space(8 - Len(stradmin)) + stradmin1 + Space(7 - Len(stradmin1)) + "inet     " + addr + Space(45 - Len(addr)) + "0/0"
            End If

        End While
        ' There is no Try here, so the reader is closed only when the loop ends normally.
        rsql.Close()
        ''returning the variable which has the
        'formatted details of the interface to populate the screen
        functoret_interface_tersedet = ret1

    End Function
    ''' <summary>
    ''' Returns the inet6 part of a terse row for one interface, or "" when the device has no
    ''' IPV6_Info_pmt row for it or when the first column holds "UA". Only the first matching row is
    ''' used.
    ''' </summary>
    Private Function fetch_ipv6add(ByVal inname As String) As String
        Dim cmdsql As OleDbCommand
        Dim rsql As OleDbDataReader
        Dim devname As String
        Dim devnum As Integer
        Dim ip_fulladd As String
        Dim append_add As String
        Dim append_add1 As String
        Dim subnet_mask As String
        devname = system_device
        ip_fulladd = ""
        append_add = ""
        append_add1 = ""
        subnet_mask = ""
        cmdsql = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name = ? ", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rsql = cmdsql.ExecuteReader()
        rsql.Read()
        ' There is no check on Read, so system_device must match a row in dev_names or this line
        ' throws. The first match is taken.
        devnum = rsql(0)
        rsql.Close()
        ' devnum is an Integer read from the database, so concatenating it keeps the SQL numeric,
        ' and the interface name still goes in as a parameter.
        cmdsql = New OleDbCommand("select ip_fulladd,subnet_mask,link_localaddr from IPV6_Info_pmt where ref=" & devnum & " and int_name=?", Connection)
        cmdsql.Parameters.AddWithValue("@int_name", If(inname, ""))
        rsql = cmdsql.ExecuteReader()
        If rsql.HasRows = True Then
            rsql.Read()
            ' Columns are read by position, so subnet_mask holds ip_fulladd, append_add holds
            ' subnet_mask, which is not used later, and append_add1 holds link_localaddr.
            subnet_mask = rsql(0)
            append_add = rsql(1)
            append_add1 = rsql(2)
            If subnet_mask <> "UA" Then
                ' The global address is always shown with a /64 prefix length, whatever the stored
                ' mask.
                subnet_mask = subnet_mask & "/64"
                ' The link-local address is shortened to its first group, "::" and groups 4 to 7,
                ' so "fe80:0:0:0:1:2:3:4" becomes "fe80::1:2:3:4". It needs at least eight
                ' colon-separated groups, or temp(7) throws.
                Dim temp() As String = Split(append_add1, ":")
                append_add1 = temp(0) & "::" & temp(4) & ":" & temp(5) & ":" & temp(6) & ":" & temp(7)
                ' The first line leaves the interface column blank with 13 spaces. The second line
                ' is indented 37 columns, which is 13 + 8 + 7 + 9, the widths of the interface,
                ' admin, link and "inet6    " fields, so the link-local address lines up under
                ' Local.
                ip_fulladd = Space(13) & "up" & Space(8 - Len("up")) & "up" & Space(7 - Len("up")) + "inet6    " + subnet_mask + vbCrLf & Space(37) & append_add1 & Space(45 - Len(append_add1)) + "0/0"
            End If

        End If
        rsql.Close()

        fetch_ipv6add = ip_fulladd
    End Function
    ''' <summary>
    ''' Lists the RIP neighbours of the current device from its interfaces with protocol 'r'. Each
    ''' row shows the interface name, state, source (the interface IP), destination, send mode,
    ''' receive mode fixed at "none" and metric fixed at 1.
    ''' </summary>
    Private Function functoret_show_ripneighbourdet() As String
        'To return the details of the rip neighbours
        Dim temp As String
        Dim cmdsql As OleDbCommand
        Dim rsql As OleDbDataReader
        Dim dest, snds, rcvs, destmode, rcvmode As String

        Dim stspt, flgsnd As Boolean
        Dim stat As String
        temp = ""

        temp = "Neighbor    State  Source Address    Destination Address   SendMode   ReceiveMode   InMet"

        cmdsql = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.next_interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=? and interface_details_pmt.interface_protocol='r' ", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))

        rsql = cmdsql.ExecuteReader()

        While rsql.Read()

            snds = rsql(0)
            rcvs = rsql(1)
            dest = rsql(3)
            ' A next_interface_ip of "UA" is treated as having no neighbour address, so the row
            ' shows multicast to the RIP group 224.0.0.9. Any other value is shown as a broadcast
            ' destination.
            If dest = "UA" Then
                destmode = "mcast"
                dest = "224.0.0.9"
            Else
                destmode = "bcast"
                dest = rsql(3)
            End If
            flgsnd = rsql(2)

            ' int_status is read as Boolean, so the state is always either "Up" or "Dn".
            If flgsnd = True Then
                stat = "Up"
            ElseIf flgsnd = False Then
                stat = "Dn"
            End If
            rcvmode = "none"
            temp = temp + vbCrLf + rcvs + Space(12 - Len(rcvs)) + stat + Space(7 - Len(stat)) + snds + Space(18 - Len(snds)) + dest + Space(22 - Len(dest)) + destmode + Space(6) + rcvmode + Space(10) + "1"

        End While
        rsql.Close()
        functoret_show_ripneighbourdet = temp
    End Function
    ''' <summary>
    ''' Lists IPv6 RIP neighbours. Every IPV6_Info_pmt row of the device is read, and a row is
    ''' printed only when check_ripprotocol_exists finds "rpng" for that interface. State is fixed
    ''' at "up" and send mode at "Yes", with 42-wide address columns for IPv6 text.
    ''' </summary>
    Private Function functoret_show_ripneighbourdet_foripv6() As String
        'Returns the details of rip neighbours for ipV6
        Dim temp As String
        Dim cmdsql, cmdsql1 As OleDbCommand
        Dim rsql, rsql1 As OleDbDataReader
        Dim dest, snds, rcvs, destmode, rcvmode As String

        Dim stspt, flgsnd As Boolean
        Dim stat As String
        ' LIKE with a parameter that has no wildcard characters matches as equality. Only the
        ' first device row is read, and an unknown device makes rsql1(0) throw.
        cmdsql1 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmdsql1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rsql1 = cmdsql1.ExecuteReader()
        rsql1.Read()
        Dim devnum As Integer
        devnum = rsql1(0)
        rsql1.Close()
        temp = ""

        temp = "Neighbor    State  Source Address" & Space(28) & "Destination Address" & Space(23) & "SendMode   ReceiveMode   InMet"

        cmdsql = New OleDbCommand("select ip_fulladd,int_name,next_hopip from IPV6_Info_pmt where ref=" & devnum, Connection)

        rsql = cmdsql.ExecuteReader()

        While rsql.Read()

            snds = rsql(0)
            rcvs = rsql(1)
            dest = rsql(2)


            stat = "up"

            ' The protocol check opens its own reader while rsql is still open on the same
            ' Connection.
            If check_ripprotocol_exists(rsql(1), devnum) Then
                temp = temp + vbCrLf + rcvs + Space(12 - Len(rcvs)) + stat + Space(7 - Len(stat)) + snds + Space(42 - Len(snds)) + dest + Space(42 - Len(dest)) + "Yes" + Space(8) + "none" + Space(10) + "1"
            End If


        End While
        rsql.Close()
        functoret_show_ripneighbourdet_foripv6 = temp
    End Function
    ''' <summary>
    ''' Returns True only when the first interface_details_pmt row for this interface name and
    ''' device number has protocol exactly "rpng". A missing row leaves strprot empty, so the result
    ''' is False.
    ''' </summary>
    Private Function check_ripprotocol_exists(ByVal strdevintname As String, ByVal intdevnum As Integer) As Boolean
        Dim CMDSQL As OleDbCommand
        Dim rsql As OleDbDataReader
        Dim strprot As String
        strprot = ""
        check_ripprotocol_exists = False

        CMDSQL = New OleDbCommand("select interface_protocol from interface_details_pmt where interface_name=? and dev_num=" & intdevnum, Connection)
        CMDSQL.Parameters.AddWithValue("@interface_name", If(strdevintname, ""))
        rsql = CMDSQL.ExecuteReader()

        If rsql.HasRows Then
            rsql.Read()
            strprot = rsql(0)
        End If
        rsql.Close()

        If strprot = "rpng" Then
            check_ripprotocol_exists = True
        End If
    End Function
    ''' <summary>
    ''' Returns the raw protocol string of the first matching interface row, or "" when none exists.
    ''' Callers compare it with "o" for OSPF and "ospf3" for OSPFv3.
    ''' </summary>
    Private Function check_ospfprotocol_exists(ByVal strdevintname As String, ByVal intdevnum As Integer) As String
        Dim CMDSQL As OleDbCommand
        Dim rsql As OleDbDataReader
        Dim strprot As String
        strprot = ""
        check_ospfprotocol_exists = False
        CMDSQL = New OleDbCommand("select interface_protocol from interface_details_pmt where interface_name=? and dev_num=" & intdevnum, Connection)
        CMDSQL.Parameters.AddWithValue("@interface_name", If(strdevintname, ""))
        rsql = CMDSQL.ExecuteReader()
        If rsql.HasRows Then
            rsql.Read()
            strprot = rsql(0)
        End If
        rsql.Close()
        check_ospfprotocol_exists = strprot
    End Function
    ''' <summary>
    ''' Lists OSPF neighbours. For each OSPF interface of this device that has a next-hop address,
    ''' the routine finds any OSPF interface whose own address equals that next hop and treats its
    ''' dev_num as the neighbour device. Priority 125 and dead time 37 are fixed text, and the ID
    ''' stays blank when no such interface exists.
    ''' </summary>
    Private Function functoret_show_ospfneighbourdet() As String
        'returns the details of the ospf neighbours
        Dim temp1, flgsnd, temp As String
        Dim cmdsql As OleDbCommand
        Dim rsql, rsql1, rsqlnew As OleDbDataReader
        Dim dest, snds, rcvs, destmode, rcvmode As String
        Dim temprcvs As String
        Dim tempipadd As String
        tempipadd = ""
        temprcvs = ""

        temp = "Address           Interface   State  ID                Pri  Dead"
        cmdsql = New OleDbCommand("SELECT [interface_details_pmt].[interface_name], [interface_details_pmt].[next_interface_ip] FROM interface_details_pmt INNER JOIN dev_names ON [interface_details_pmt].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_pmt].[interface_protocol] = 'o' and [interface_details_pmt].[next_interface_ip] <> 'UA' ", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rsql = cmdsql.ExecuteReader()
        While rsql.Read()
            rcvs = rsql(0)
            snds = rsql(1)
            tempipadd = ""
            ' The lookup covers every device, and only the first matching row's dev_num is used.
            cmdsql = New OleDbCommand("SELECT interface_protocol,dev_num FROM interface_details_pmt where interface_protocol = 'o' and interface_ip = ? ", Connection)
            cmdsql.Parameters.AddWithValue("@interface_ip", If(snds, ""))
            rsql1 = cmdsql.ExecuteReader()
            If rsql1.HasRows Then
                rsql1.Read()
                ' The first non-"UA" address of the neighbour device seeds tempipadd, so the
                ' comparison loop below has a starting value.
                cmdsql = New OleDbCommand("SELECT interface_ip FROM interface_details_pmt where dev_num = " & rsql1(1) & " and interface_ip <> 'UA' ", Connection)
                rsqlnew = cmdsql.ExecuteReader()
                If rsqlnew.HasRows Then
                    rsqlnew.Read()
                    tempipadd = rsqlnew("interface_ip")
                End If
                rsqlnew.Close()

                ' The same query is run again so the loop can compare every address of the
                ' neighbour device against the seed.
                cmdsql = New OleDbCommand("SELECT interface_ip FROM interface_details_pmt where dev_num = " & rsql1(1) & " and interface_ip <> 'UA' ", Connection)
                rsqlnew = cmdsql.ExecuteReader()
                ' The neighbour's ID is the largest of its interface addresses. The four octets
                ' are padded to three digits, joined without dots and compared as text, and
                ' addresses that do not split into four parts are ignored.
                While rsqlnew.Read()
                    'Grep the highest ip address from the interface ip list
                    Dim temp2() As String = Split(tempipadd, ".")
                    Dim temp3() As String = Split(rsqlnew("interface_ip"), ".")
                    Dim tempmaxip As String
                    Dim tempmaxipnw As String
                    Dim i As Integer
                    If UBound(temp2) = 3 And UBound(temp3) = 3 Then
                        tempmaxip = temp2(0).PadLeft(3, "0"c)
                        tempmaxipnw = temp3(0).PadLeft(3, "0"c)
                        For i = 1 To 3
                            tempmaxip = tempmaxip & temp2(i).PadLeft(3, "0"c)
                            tempmaxipnw = tempmaxipnw & temp3(i).PadLeft(3, "0"c)
                        Next
                        If tempmaxip < tempmaxipnw Then
                            tempipadd = rsqlnew("interface_ip")
                        End If
                    End If
                End While
                rsqlnew.Close()
            End If
            rsql1.Close()
            ' The state is always "Full" for any matched row, and the ID column is padded to 18
            ' characters.
            temp = temp + vbCrLf + snds + Space(18 - Len(snds)) + rcvs + Space(12 - Len(rcvs)) + "Full " + Space(2) + tempipadd + Space(18 - Len(tempipadd)) + "125  37"
        End While
        rsql.Close()
        functoret_show_ospfneighbourdet = temp
    End Function
    Private Function functoret_show_ospfinterface() As String
        'Returns ospf interface info
        Dim cmdsql As OleDbCommand
        Dim rsql As OleDbDataReader
        Dim temp, temp1, prot As String
        prot = ""
        temp1 = ""
        cmdsql = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rsql = cmdsql.ExecuteReader()
        rsql.Read()
        Dim devnum As Integer
        devnum = rsql(0)
        rsql.Close()
        cmdsql = New OleDbCommand("SELECT area_pmt.area_num, ospf_interfaces_pmt.interface_name FROM (area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref) INNER JOIN dev_names ON area_pmt.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rsql = cmdsql.ExecuteReader()
        temp = "Interface   State     Area            DR ID     BDR ID    Nbrs"
        While rsql.Read()
            prot = check_ospfprotocol_exists(rsql(1), devnum)
            Dim tempnum As Integer
            ' area_num must convert to Integer, and its digit count sizes the padding that
            ' follows.
            tempnum = rsql(0)
            Dim letemp As Integer
            letemp = Len(CStr(tempnum))
            If prot = "o" Then
                temp = temp & vbCrLf & rsql(1) & Space(12 - Len(rsql(1))) & "PtToPt" & Space(10 - Len("PtToPt")) & "0.0.0." & rsql(0) & Space(16 - (6 + letemp)) & "0.0.0.0" & Space(3) & "0.0.0.0" & Space(3) & "1"
            End If


        End While
        rsql.Close()
        functoret_show_ospfinterface = temp
    End Function
    ''' <summary>
    ''' Builds the same table as the OSPF interface listing, but keeps only interfaces whose
    ''' protocol is "ospf3".
    ''' </summary>
    Private Function functoret_show_ospf3interface() As String
        Dim cmdsql As OleDbCommand
        Dim rsql As OleDbDataReader
        Dim temp, temp1, prot As String
        prot = ""
        temp1 = ""
        cmdsql = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rsql = cmdsql.ExecuteReader()
        rsql.Read()
        Dim devnum As Integer
        devnum = rsql(0)
        rsql.Close()
        cmdsql = New OleDbCommand("SELECT area_pmt.area_num, ospf_interfaces_pmt.interface_name FROM (area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref) INNER JOIN dev_names ON area_pmt.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", Connection)
        cmdsql.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rsql = cmdsql.ExecuteReader()
        temp = "Interface   State     Area            DR ID     BDR ID    Nbrs"
        While rsql.Read()
            prot = check_ospfprotocol_exists(rsql(1), devnum)
            Dim tempnum As Integer
            tempnum = rsql(0)
            Dim letemp As Integer
            letemp = Len(CStr(tempnum))
            If prot = "ospf3" Then
                temp = temp & vbCrLf & rsql(1) & Space(12 - Len(rsql(1))) & "PtToPt" & Space(10 - Len("PtToPt")) & "0.0.0." & rsql(0) & Space(16 - (6 + letemp)) & "0.0.0.0" & Space(3) & "0.0.0.0" & Space(3) & "1"
            End If


        End While
        rsql.Close()
        functoret_show_ospf3interface = temp
    End Function
    ''' <summary>
    ''' Only system_device and device_cat vary, and every package line carries the same fixed
    ''' release text.
    ''' </summary>
    Private Sub procto_showversion_brief()
        'Function to return version details of the system

        cmd_status = "System " + system_device + vbCrLf + "model: " & device_cat & vbCrLf & "JUNOS Base OS boot [5.5R2.3]" & vbCrLf & "JUNOS Base OS Software Suite [5.5R2.3]" & vbCrLf & "JUNOS Kernel Software Suite  [5.5R2.3]" & vbCrLf & "JUNOS Packet Forwarding Engine Support [5.5R2.3]" & vbCrLf & "JUNOS Routing Software Suite [5.5R2.3]" & vbCrLf & "JUNOS Online Documentation   [5.5R2.3]" & vbCrLf & "JUNOS Crypto Software Suite  [5.5R2.3]"

    End Sub
    ''' <summary>
    ''' Writes one "time -- command" line per history entry, starting at index 0. UBound of
    ''' CmdHistory sets the count, so cmdhis_time must have at least as many entries.
    ''' </summary>
    Private Sub procto_showcli_history()
        'To show the cli history
        Dim x As Integer

        cmd_status = cmdhis_time(0) & " -- " & CmdHistory(0)
        For x = 1 To UBound(CmdHistory)
            cmd_status = cmd_status & vbCrLf & cmdhis_time(x) & " -- " & CmdHistory(x)
        Next x

    End Sub
    ''' <summary>
    ''' Sets cmd_status to a fixed block of CLI settings, with nothing read from state.
    ''' </summary>
    Private Sub procto_showcli_foswitch()
        cmd_status = "CLI idle-timeout disabled" & vbCrLf & "CLI restart-on-upgrade set to on" & vbCrLf & "CLI screen-length set to 47" & vbCrLf & "CLI screen-width set to 132" & vbCrLf & "CLI terminal is 'vt100'" & vbCrLf & "CLI is operating in enhanced mode" & vbCrLf & "CLI timestamp disabled" & vbCrLf & "CLI working directory is '/var/home/regress'"
    End Sub
    ''' <summary>
    ''' Writes the entries of cmds_show from index 1 onward as one nested block, with duplicates and
    ''' "description = description" dropped. Entries A, B, C give "A {", "    B {", "        C;", "
    ''' }", "}", with each level indented 4 spaces and the closing braces counting back down.
    ''' </summary>
    Public Sub create_current_config()
        'Create a text file with current config on display
        'Used for creating a config file on filesystem
        Dim str As String
        Dim tempstr() As String
        Dim x, y, count1, j As Integer
        Dim boolflg As Boolean
        Dim fileno As Integer
        fileno = FreeFile()
        boolflg = False
        ReDim tempstr(0)
        ' cmds_show is changed in place, so callers see the stripped and trimmed entries
        ' afterwards. Index 0 is never read.
        For x = 1 To UBound(cmds_show)
            ' Begin and End are removed in any letter case wherever they stand as whole words.
            cmds_show(x) = System.Text.RegularExpressions.Regex.Replace(cmds_show(x), "\bBegin\b", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            cmds_show(x) = System.Text.RegularExpressions.Regex.Replace(cmds_show(x), "\bEnd\b", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            cmds_show(x) = Trim(cmds_show(x))
        Next
        ' The first entry is kept without a check. tempstr always keeps one empty slot at its end,
        ' which is why the loops stop at UBound - 1.
        tempstr(UBound(tempstr)) = cmds_show(1)
        ReDim Preserve tempstr(UBound(tempstr) + 1)
        For x = 1 To UBound(cmds_show)
            boolflg = False
            ' Only filled slots are compared. The first pass of the outer loop matches
            ' cmds_show(1) against tempstr(0), so that entry is not added twice.
            For y = 0 To UBound(tempstr) - 1
                If cmds_show(x) = tempstr(y) Then
                    boolflg = True
                    Exit For
                End If
                ' This check sits inside the inner loop, which always runs at least once because
                ' tempstr(0) is filled, so the placeholder entry is always skipped.
                If cmds_show(x) = "description = description" Then
                    boolflg = True
                    Exit For
                End If
            Next
            If boolflg = False Then
                tempstr(UBound(tempstr)) = cmds_show(x)
                ReDim Preserve tempstr(UBound(tempstr) + 1)
            End If
        Next
        str = tempstr(0)
        count1 = 0
        For x = 1 To UBound(tempstr) - 1
            ' Entry x is indented x * 4 spaces, and the " {" is added to the end of the previous
            ' line.
            str = str & " {" + vbCrLf + Space(x * 4) & tempstr(x)
            count1 = count1 + 1
        Next
        str = str & ";"
        For x = 1 To count1
            ' count1 closing braces are added, indented from (count1 - 1) * 4 spaces down to none,
            ' one for each " {" opened above.
            str = str & vbCrLf & Space((count1 - x) * 4) & "}"
        Next


        ' FreeFile supplies an unused file number, and OpenMode.Output replaces any existing
        ' config_stmt.txt.
        FileOpen(fileno, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(fileno, str)
        FileClose(fileno)
    End Sub
    ''' <summary>
    ''' Nests every entry of cmds_show from index 1 onward, one level deeper each, without removing
    ''' duplicates. It ends with one more closing brace at column 0.
    ''' </summary>
    Public Sub create_current_config1()
        'Create a text file with current config on display
        'Used for creating a config file on filesystem
        Dim str As String
        Dim x, count1, j As Integer
        Dim fileno As Integer
        fileno = FreeFile()

        For x = 1 To UBound(cmds_show)
            ' Replace with CompareMethod.Text also removes the text inside longer words in any
            ' letter case, so "Endpoint" becomes "point".
            cmds_show(x) = Replace(cmds_show(x), "Begin", "", 1, -1, CompareMethod.Text)
            cmds_show(x) = Replace(cmds_show(x), "End", "", 1, -1, CompareMethod.Text)
            cmds_show(x) = Trim(cmds_show(x))
        Next
        str = cmds_show(1)

        count1 = 0
        For x = 2 To UBound(cmds_show) - 1
            str = str & " {" + vbCrLf + Space((x - 1) * 4) & cmds_show(x)
            count1 = count1 + 1
        Next
        ' After the loop x equals UBound(cmds_show), so the last entry is indented (UBound - 1) *
        ' 4 spaces, one level below the previous entry.
        str = str & " {" + vbCrLf + Space((x - 1) * 4) & cmds_show(UBound(cmds_show))

        str = str & ";"
        ' Closing braces run from count1 * 4 spaces down to 4, and the final "}" below adds the
        ' last one at column 0. With entries A, B, C, that gives one brace at 4 spaces and one at
        ' 0.
        For x = 0 To count1 - 1
            str = str & vbCrLf & Space((count1 - x) * 4) & "}"
        Next
        str = str & vbCrLf & "}"

        FileOpen(fileno, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(fileno, str)
        FileClose(fileno)
    End Sub
End Module
