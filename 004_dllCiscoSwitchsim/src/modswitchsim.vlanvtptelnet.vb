' Handles the simulated switch's VLAN, VTP, routing-network, MAC-table and telnet commands by
' reading and writing an OLE DB database through the shared Connection. Each command routine
' splits the typed text on single spaces. It finds the current device's number through
' functoret_finddeviceid and keys rows by that number, or by a column named after deviceused in
' the config-variable table swvblestbl. Most results go back through the module-level response and
' prompt strings rather than return values. Some commands depend on earlier ones: a VLAN name is
' stored against the intvlan_num set by the preceding vlan command, and protocol_enable acts on
' the prot_used code set by procto_store_protcolused.
Imports System.Data.OleDb

Partial Module modswitchsim

    'Table names

    '(for holding the physical interface matched from the phys  interf. table)



#Region "vlan add"
    ''' <summary>
    ''' Older VLAN handler. "vlan N" creates a row and remembers N in intvlan_num, "vlan A-B"
    ''' creates each missing number in the range, "name X" names the remembered VLAN, and "no vlan
    ''' N" deletes it and resets ports. vlancmd is the full text; vlancmd1 and vlancmd2 are its
    ''' first two words.
    ''' </summary>
    Private Sub vlan_add1(ByVal vlancmd As String, ByVal vlancmd1 As String, ByVal vlancmd2 As String)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim exists As Boolean
        Dim num As Integer
        Dim nam As String = ""
        Dim maxno As Integer
        Dim firstvalnum As Integer
        Dim secondvalnum As Integer
        Dim i As Integer
        Dim phy_attr As String = ""

        Dim devid As Integer = functoret_finddeviceid()
        Dim cmdarry() As String = Split(vlancmd, " ")

        If vlancmd1 = "vlan" Then
            ' Only exactly two words are accepted; "vlan" alone or with extra words returns
            ' without setting a response.
            If UBound(cmdarry) = 1 Then
                ' "vlan 10-12" gives rangepos 3 and takes the range branch; "vlan 10" gives 0.
                Dim rangepos As Integer = InStr(cmdarry(1), "-")
                'Check if first valid command has been typed 
                If rangepos = 0 Then
                    ' The word is converted implicitly to Integer, so a non-numeric word raises an
                    ' exception here.
                    num = cmdarry(1)
                    'Check if vlan number already exists
                    cmd = New OleDbCommand("SELECT * from vlan_info", Connection)
                    dr = cmd.ExecuteReader()
                    exists = False

                    ' Every vlan_info row is scanned. A match needs the first column equal to the
                    ' number and the third column equal to this device's id, so different devices
                    ' can hold the same VLAN number.
                    Do While dr.Read
                        If num = dr(0) And devid = dr(2) Then
                            exists = True
                            Exit Do
                        End If
                    Loop
                    dr.Close()
                    'if num does not exists 
                    If exists = False And num <> 1 Then
                        ' Stored so that a following "name" command updates this row; both
                        ' rejection branches set it to 0 instead.
                        intvlan_num = num
                        cmd = New OleDbCommand("INSERT INTO vlan_info (vlan_num,ref_dev) VALUES ( " & num & "," & devid & ")", Connection)
                        cmd.ExecuteNonQuery()
                    ElseIf exists = False And num = 1 Then
                        intvlan_num = 0
                        response = "VLAN " & num & "is the default vlan give a different number"
                    ElseIf exists = True Then
                        intvlan_num = 0
                        response = "This Vlan number already exists,give a different number"
                        prompt = "(config)#"
                    End If
                ElseIf rangepos > 0 Then
                    'For multiple vlan number addition
                    Dim cmdarry1() As String = Split(cmdarry(1), "-")
                    ' For "vlan 10-12" this gives 10 and 12, and the loop inserts 10, 11 and 12.
                    ' If the first number is larger, the loop runs zero times. A missing second
                    ' part raises an index error.
                    firstvalnum = cmdarry1(0)
                    secondvalnum = cmdarry1(1)
                    For i = firstvalnum To secondvalnum
                        ' check_vlan_numberexists looks at the rows of the current device, so a
                        ' number it already has is skipped.
                        Dim valexists As Boolean = check_vlan_numberexists(i)
                        If valexists = False Then
                            cmd = New OleDbCommand("INSERT INTO vlan_info (vlan_num,ref_dev) VALUES ( " & i & "," & devid & ")", Connection)
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

        ElseIf vlancmd1 = "name" Then
            nam = cmdarry(1)
            ' The row updated is the one recorded in intvlan_num by the last accepted "vlan N", so
            ' "name" must follow that command. The name is passed as a parameter, while the
            ' numbers are concatenated into the SQL.
            cmd = New OleDbCommand("update vlan_info set vlan_name=? where ref_dev=" & devid & " and vlan_num=" & intvlan_num, Connection)
            cmd.Parameters.AddWithValue("?", nam)
            cmd.ExecuteNonQuery()
        ElseIf vlancmd1 = "no" And vlancmd2 = "vlan" Then
            ' "no vlan 20" puts the number in the third word.
            num = cmdarry(2)
            'Check if vlan number already exists
            cmd = New OleDbCommand("SELECT * from vlan_info  ", Connection)
            dr = cmd.ExecuteReader()
            exists = False
            Do While dr.Read
                ' Only the first column is compared here; the DELETE below then limits removal to
                ' this device's row.
                If num = dr(0) Then
                    exists = True
                    Exit Do
                End If
            Loop
            dr.Close()
            'if num exists
            If exists = True Then
                cmd = New OleDbCommand("DELETE * from vlan_info where vlan_num = " & num & " and ref_dev=" & devid, Connection)
                cmd.ExecuteNonQuery()

            End If
            'check for port vlan number and set to 1 if deleted in any of the physical port config variable entries

            Dim dt As New DataTable

            ' Ports FastEthernet0/1 to 0/12 each have a config-variable row named like
            ' "FastEthernet0/3_vlan", holding one column per device.
            For i = 1 To 12
                int_port = "FastEthernet0/" & i & "_vlan"
                Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
                da.Fill(dt)
                For Each dr1 As DataRow In dt.Rows

                    For Each DtCol As DataColumn In dt.Columns
                        ' The device's column is found by name, ignoring case; its value is that
                        ' port's VLAN.
                        If StrComp(DtCol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            phy_attr = DtCol.ColumnName

                            ' A port assigned to the deleted VLAN is moved back to VLAN 1; ports
                            ' on other VLANs are left alone.
                            If CInt(dr1(DtCol)) <> num Then
                                Exit For
                            Else
                                cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & phy_attr & " = 1 where Config_Variable = '" & int_port & "' ", Connection)
                                cmd.ExecuteNonQuery()
                                Exit For
                            End If
                        End If
                    Next
                    ' Only the first returned row for each port is examined.
                    Exit For
                Next
                ' Clearing stops the next Fill from appending to this port's row, which would
                ' otherwise stay first and be checked again.
                dt.Rows.Clear()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns True when vlan_info already has a row with this number for the current device, using
    ''' the same column positions as the inline scans. Each call opens its own reader and looks up
    ''' the device id again.
    ''' </summary>
    Private Function check_vlan_numberexists(ByVal intvalnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim devid As Integer = functoret_finddeviceid()
        cmd = New OleDbCommand("SELECT * from vlan_info  ", Connection)
        dr = cmd.ExecuteReader()
        Dim exists As Boolean = False
        Do While dr.Read
            If intvalnum = dr(0) And devid = dr(2) Then
                exists = True
                Exit Do
            End If
        Loop
        dr.Close()
        Return exists
    End Function


    ''' <summary>
    ''' Current VLAN handler. "vlan N" or "vlan N name X" creates the VLAN in both vlan_info and
    ''' pvst_info and reports it. "no vlan N" deletes it from both tables and resets any ports that
    ''' used it. Ranges are not accepted here.
    ''' </summary>
    Public Sub vlan_add(ByVal vlancmd As String, ByVal vlancmd1 As String, ByVal vlancmd2 As String)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim exists As Boolean
        Dim num As Integer
        Dim nam As String = ""
        Dim maxno As Integer
        Dim phy_attr As String = ""
        Dim devid As Integer = functoret_finddeviceid()
        Dim cmdarry() As String = Split(vlancmd, " ")
        If vlancmd1 = "vlan" Then
            If UBound(cmdarry) = 1 Then
                num = cmdarry(1)
                'Without a given name the vlan gets a default name built from its number
                nam = num
                For i = Len(nam) To 3
                    nam = "0" & nam
                Next
                nam = "VLAN" & nam

            ElseIf UBound(cmdarry) = 3 Then
                num = cmdarry(1)
                nam = cmdarry(3)
            Else
                Exit Sub
            End If

            'Check if vlan number already exists
            cmd = New OleDbCommand("SELECT * from vlan_info", Connection)
            dr = cmd.ExecuteReader()
            Dim val As Boolean
            exists = False
            Do While dr.Read
                If num = dr(0) And devid = dr(2) Then

                    exists = True
                    Exit Do
                End If
            Loop
            dr.Close()
            'if num does not exist
            If exists = False And num <> 1 Then
                cmd = New OleDbCommand("INSERT INTO vlan_info (vlan_num,vlan_name,ref_dev) VALUES ( " & num & ",?," & devid & ")", Connection)
                cmd.Parameters.AddWithValue("?", nam)
                cmd.ExecuteNonQuery()
                'Also store the vlan info in pvst_info table
                cmd = New OleDbCommand("insert into pvst_info(devnum,devname,vlan_num,vlan_name) values(" & devid & ",?," & num & ",?)", Connection)
                cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                cmd.Parameters.AddWithValue("?", nam)
                cmd.ExecuteNonQuery()
                ' For "vlan 10 name Sales" the response is "VLAN  10  added", a new line, then "
                ' Name: Sales".
                response = "VLAN  " & num & "  added" & vbNewLine & "    Name: " & nam
                Exit Sub
            ElseIf exists = False And num = 1 Then
                response = "VLAN " & num & "is the default vlan give a different number"
                Exit Sub
            ElseIf exists = True Then
                response = "This Vlan number already exists,give a different number"
                Exit Sub
            End If

        ElseIf vlancmd1 = "no" And vlancmd2 = "vlan" Then
            num = cmdarry(2)
            'Check if vlan number already exists
            cmd = New OleDbCommand("SELECT * from vlan_info  ", Connection)
            dr = cmd.ExecuteReader()
            exists = False
            Do While dr.Read
                If num = dr(0) Then
                    exists = True
                    Exit Do
                End If
            Loop
            dr.Close()
            'if num exists
            If exists = True Then
                cmd = New OleDbCommand("DELETE * from vlan_info where vlan_num = " & num & " and ref_dev=" & devid, Connection)
                cmd.ExecuteNonQuery()
                ' The matching pvst_info row is removed as well, keyed by devnum instead of
                ' ref_dev.
                cmd = New OleDbCommand("DELETE * from pvst_info where vlan_num = " & num & " and devnum=" & devid, Connection)
                cmd.ExecuteNonQuery()


            End If
            'check for port vlan number and set to 1 if deleted in any of the physical port config variable entries

            Dim dt As New DataTable

            ' As in vlan_add1, this sets back to 1 every port among FastEthernet0/1 to 0/12 whose
            ' column for this device holds the deleted number.
            For i = 1 To 12
                int_port = "FastEthernet0/" & i & "_vlan"
                Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
                da.Fill(dt)
                For Each dr1 As DataRow In dt.Rows

                    For Each DtCol As DataColumn In dt.Columns
                        If StrComp(DtCol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            phy_attr = DtCol.ColumnName

                            If CInt(dr1(DtCol)) <> num Then
                                Exit For
                            Else
                                cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & phy_attr & " = 1 where Config_Variable = '" & int_port & "' ", Connection)
                                cmd.ExecuteNonQuery()
                                Exit For
                            End If
                        End If
                    Next
                    Exit For
                Next
                ' Needed so that each port's Fill starts from an empty table.
                dt.Rows.Clear()
            Next

        End If

    End Sub
#End Region

#Region "vtp mode"
    ''' <summary>
    ''' Looks up the device's number by name, first in DeviceTable's dev_name column and then in the
    ''' device table's Device_Name column. It takes the first column of the first match and returns
    ''' 0 when neither table has the name. A null deviceused is searched as an empty string.
    ''' </summary>
    Private Function functoret_finddeviceid() As Integer
        Dim deviceid As Integer = 0
        Dim cmd As New OleDbCommand("SELECT [" & DeviceTable & "].[dev_no]  FROM " & DeviceTable & " where [" & DeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            deviceid = dr(0)

        Else
            ' The first reader is closed before the second command runs on the same connection.
            dr.Close()
            Dim cmd1 As New OleDbCommand("select * from device where Device_Name = ?", Connection)
            cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            dr = cmd1.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                deviceid = dr(0)

            End If
        End If
        dr.Close()

        Return deviceid
    End Function

    ''' <summary>
    ''' Returns False only when the device's vtp_mode value equals "client", ignoring case; any
    ''' other value gives True. If there is no row or no column for the device, the default False is
    ''' returned.
    ''' </summary>
    Private Function vtpmode_check() As Boolean
        Dim dt As New DataTable
        Dim mode As Boolean
        Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", Connection)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows

            For Each DtCol As DataColumn In dt.Columns
                If StrComp(DtCol.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                    If StrComp(dr(DtCol), "client", CompareMethod.Text) = 0 Then
                        mode = False
                    Else
                        mode = True
                    End If
                    Exit For
                End If
            Next
            Exit For

        Next
        Return mode
    End Function

    ''' <summary>
    ''' When the stored mode already matches, ignoring case, it only sets a message. Otherwise it
    ''' writes mode into this device's column of the vtp_mode row.
    ''' </summary>
    Private Sub vtpmode_insert(ByVal mode As String)
        Dim cmd As OleDbCommand
        Dim dt As New DataTable
        Dim colname As String = ""
        If UCase(checkfor_vtpmode()) = UCase(mode) Then
            response = "Device mode already VTP " & mode
            Exit Sub
        End If


        ' The whole table is loaded only to learn its column names; the loop stops with colname at
        ' the one matching deviceused, ignoring case.
        Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl, Connection)
        da.Fill(dt)
        For Each DtCol As DataColumn In dt.Columns
            colname = DtCol.ColumnName
            If StrComp(colname, deviceused, CompareMethod.Text) = 0 Then
                Exit For
            End If
        Next
        cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = ? where Config_Variable = 'vtp_mode' ", Connection)
        cmd.Parameters.AddWithValue("?", If(mode, ""))
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Returns this device's stored VTP mode, or "" when it is absent. Unlike vtpmode_check, the
    ''' column name must match deviceused exactly, including case. If several rows exist, the last
    ''' one wins.
    ''' </summary>
    Private Function checkfor_vtpmode() As String
        Dim dt As New DataTable

        Dim outstr As String = ""
        Dim da As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", Connection)
        da.Fill(dt)
        For Each dr As DataRow In dt.Rows

            For Each DtCol As DataColumn In dt.Columns
                If StrComp(DtCol.ColumnName, deviceused, CompareMethod.Binary) = 0 Then
                    outstr = dr(DtCol)
                    Exit For
                End If
            Next

        Next

        Return outstr
    End Function

#End Region

#Region "Network number Add/Replace for Routers"
    'specific Procedure for handling protocol enable/replace when network number typed
    Private Sub condto_endisprotocols()
        Dim cmdary() As String = Split(query_rec, " ")
        network_num = cmdary(1)
        ' RIP, EIGRP and BGP accept only "network <net>"; any extra word marks the command as not
        ' found.
        If prot_used = "r" Or prot_used = "e" Or prot_used = "b" Then
            'check if extra arguements are typed
            If UBound(cmdary) > 1 Then
                CommandFound = False
            Else
                Call protocol_enable(network_num, 0)
            End If
        ElseIf prot_used = "o" Then
            'check if extra arguements are typed
            If UBound(cmdary) < 4 Then
                CommandFound = False
            Else
                wild_mask = cmdary(2)
                area_id = cmdary(4)
                Call protocol_enable(network_num, wild_mask, area_id)
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each address the device has in swiptbl, computes its network number by ANDing each octet
    ''' with the mask. When RIP is the active protocol and that number equals the typed network, it
    ''' marks the address's nw_protocol as "r". Other protocols write nothing here.
    ''' </summary>
    Private Sub protocol_enable(ByVal given_net_num As String, Optional ByVal wild_mask As String = "", Optional ByVal area_id As Integer = 0)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim sc_ippart() As String
        Dim dev_ip As String
        Dim op_ip_part(3) As String
        Dim tmpstr As String
        Dim intf_to_con(3) As String
        Dim calnet_num As String
        Dim netmat_ind As Boolean
        deviceused = deviceused
        cmd = New OleDbCommand("SELECT [" & DeviceTable & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd.ExecuteReader()
        Do While dr.Read
            dev_ip = dr(1)
            Dim devmask As String = dr(2)
            sc_ippart = Split(dev_ip, ".")
            Dim sm_ippart() As String = Split(devmask, ".")
            ' Addresses that do not split into four parts are skipped.
            If UBound(sc_ippart) = 3 Then
                For n = 0 To UBound(sc_ippart)
                    op_ip_part(n) = sc_ippart(n) And sm_ippart(n)
                Next
                calnet_num = op_ip_part(0) & "." & op_ip_part(1) & "." & op_ip_part(2) & "." & op_ip_part(3)
                If prot_used <> "o" Then
                    If prot_used = "r" Then
                        If given_net_num = calnet_num Then
                            Dim cmd2 As New OleDbCommand("UPDATE " & swiptbl & " SET  nw_protocol  = '" & "r" & "' where ip = ? ", Connection)
                            cmd2.Parameters.AddWithValue("?", dev_ip)
                            cmd2.ExecuteNonQuery()
                        End If
                    End If
                End If
            End If
        Loop
        dr.Close()
    End Sub

    ''' <summary>
    ''' Records the routing protocol from the second command word as the one-letter code used by
    ''' condto_endisprotocols and protocol_enable. An unrecognised word leaves the previous code in
    ''' place.
    ''' </summary>
    Private Sub procto_store_protcolused()
        If CommandWords(1) = "rip" Then
            prot_used = "r"
        ElseIf CommandWords(1) = "ospf" Then
            prot_used = "o"
        ElseIf CommandWords(1) = "eigrp" Then
            prot_used = "e"
        ElseIf CommandWords(1) = "bgp" Then
            prot_used = "b"
        End If
    End Sub

    ''' <summary>
    ''' "area 1 stub" (three words) selects type "S", and "area 1 stub no-summary" selects "T". The
    ''' area id comes from word 1 and is converted to Integer.
    ''' </summary>
    Private Sub condfor_areacommand()
        Dim scmdparts() As String = Split(query_rec, " ")
        area_id = scmdparts(1)
        If CommandWords(2) = "virtual-link" Then
            Dim nbr_id As Integer = scmdparts(3)
        ElseIf CommandWords(2) = "stub" Then
            If UBound(scmdparts) = 2 Then
                response = stub_area_enable(area_id, "S")
            ElseIf CommandWords(3) = "no-summary" Then
                response = stub_area_enable(area_id, "T")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Area 0 is rejected, with the message returned as the result. For any other area, the device
    ''' number is looked up by name.
    ''' </summary>
    Private Function stub_area_enable(ByVal area_id As Integer, ByVal area_type As String) As String
        If area_id = 0 Then
            stub_area_enable = "Backbone area(Area 0) cannot be set as stub type"
            Exit Function
        End If
        Dim devno As Integer
        Dim cmd As New OleDbCommand("SELECT [" & DeviceTable & "].[dev_no] FROM " & DeviceTable & " where [" & DeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            devno = dr(0)

        End If
        dr.Close()

    End Function


    Private Function virtual_link_check(ByVal area_id As Integer, ByVal device_id As String) As String

    End Function
#End Region

#Region "mac address table"

    ''' <summary>
    ''' Takes the MAC address, VLAN number and port list from words 2, 4 and 7 of the command and
    ''' inserts a static row into mac_addr. A command with fewer than eight words raises an index
    ''' error.
    ''' </summary>
    Private Sub mac_add(ByVal maccmd As String)
        Dim maccmdpart() As String = Split(maccmd, " ")
        Dim macadd As String = maccmdpart(2)
        Dim vla_num As Integer = maccmdpart(4)
        Dim ports As String = maccmdpart(7)
        Dim cmd As New OleDbCommand("INSERT INTO mac_addr (vla_num,mac_addr,type,ports) VALUES (" & vla_num & ", ?,'static',?)", Connection)
        cmd.Parameters.AddWithValue("?", macadd)
        cmd.Parameters.AddWithValue("?", ports)
        cmd.ExecuteNonQuery()

    End Sub
#End Region

#Region "To Emulate pings coming as Telnet into the network"
    ''' <summary>
    ''' An argument containing a dot is treated as an IP address. Otherwise it is resolved as a host
    ''' name and sent to a path chosen by fetch_deviceid: a result of 2 goes to one routine, any
    ''' other value to the second. ping_success is cleared first so a result from an earlier command
    ''' is not reused.
    ''' </summary>
    Private Sub procfor_telnet()
        Dim scmdparts() As String = Split(query_rec, " ")
        Dim ip_add As String = scmdparts(1)
        Dim true_hname As String = scmdparts(1)
        Dim host_name As String
        'For storing the destination ip address for which ping has to be emulated

        'check if the ping address given is an i/p address
        ' if yes then chk the host name attached to it, if no ip add
        'exists then ping fails
        ' If the no ip address then check the name against the device table 
        ' if device name not fund - ping fails otherwise direct_pingproc2(hname()
        Dim t_ind As Integer = InStr(ip_add, ".")
        If t_ind = 0 Then 'chking if an ip address is typed along with telnet
            host_name = hostname_resolve(true_hname)
            ping_success = False
            If fetch_deviceid(host_name) = 2 Then
                'if host name is a router
                condfor_telnetwhen_devind_istwo(host_name)

            Else
                'if device is a hedge and not a router
                condfor_telnetwhen_devind_isnot_two(host_name)
            End If

        Else
            ping_success = False
            procfor_telnet_whenipaddresstyped(ip_add)
        End If
    End Sub


    ''' <summary>
    ''' When the current device is not of kind 1, each entry from mast_rout_lookup becomes the
    ''' source in turn. For each source, the addresses mast_lookup returns are pinged until one
    ''' succeeds, or the typed address itself is pinged when none are returned. Kind 1 goes to the
    ''' router routine instead.
    ''' </summary>
    Private Sub procfor_telnet_whenipaddresstyped(ByVal ip_add As String)
        'if the telnet command contains an ip addrss
        Dim obcmdtosend(0) As String
        Dim con_devfromip(0) As String
        If dev_used_ind <> 1 Then
            obcmdtosend = mast_rout_lookup()
            If UBound(obcmdtosend) > 0 Then
                ' Index 0 of these arrays is not used and entries start at 1, so UBound > 0 means
                ' at least one entry.
                For i = 1 To UBound(obcmdtosend)
                    src_dev = obcmdtosend(i)
                    start_dev = obcmdtosend(i)
                    con_devfromip = mast_lookup(ip_add)
                    'if connected d1
                    If UBound(con_devfromip) > 0 Then
                        For j = 1 To UBound(con_devfromip)
                            ip_add = con_devfromip(j)
                            ping_success = route_ping(ip_add)
                            If ping_success Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_ping(ip_add)
                    End If
                    If ping_success Then
                        Exit For
                    End If
                Next
            Else
                Exit Sub
            End If
        Else
            'if device is a router itself
            procfor_telnet_whenipaddresstyped_forrouter(ip_add)
        End If
    End Sub

    ''' <summary>
    ''' Uses the current device as both source and start, and tries each address mast_lookup returns
    ''' until a ping succeeds. When none succeeds, it sets the error response and a prompt for kinds
    ''' 1 and 3. No ping is tried when mast_lookup returns no entries.
    ''' </summary>
    Private Sub procfor_telnet_whenipaddresstyped_forrouter(ByVal ip_add As String)
        'if telnet command contains ip and the device selected is itself a mast
        src_dev = deviceused
        start_dev = deviceused
        Dim con_devfromip(0) As String
        con_devfromip = mast_lookup(ip_add)
        If UBound(con_devfromip) > 0 Then
            For j = 1 To UBound(con_devfromip)
                ip_add = con_devfromip(j)
                ping_success = route_ping(ip_add)
                If ping_success Then
                    Exit For
                End If
            Next

        End If
        If ping_success = False Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If
        ' src_dev and start_dev are cleared so later commands do not start from this device.
        src_dev = ""
        start_dev = ""
    End Sub

    ''' <summary>
    ''' Reads each address of the named host from swiptbl, skipping empty and "UA" entries, and
    ''' tries them until a ping succeeds. The source device is chosen the same way as in the IP
    ''' path. The error response is set when no usable address was found or no ping succeeded.
    ''' </summary>
    Private Sub condfor_telnetwhen_devind_isnot_two(ByVal host_name As String)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ip As String
        Dim obcmdtosend(0) As String
        Dim con_devfromip(0) As String
        cmd = New OleDbCommand("SELECT [" & DeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(host_name, ""))
        dr = cmd.ExecuteReader()
        Dim d_found As Boolean = False
        Do While dr.Read
            If (dr(1) <> "" And dr(1) <> "UA") Then
                ip = dr(1)
                d_found = True
                If dev_used_ind <> 1 Then
                    obcmdtosend = mast_rout_lookup()
                    If UBound(obcmdtosend) > 0 Then
                        For i = 1 To UBound(obcmdtosend)
                            src_dev = obcmdtosend(i)
                            start_dev = obcmdtosend(i)
                            con_devfromip = mast_lookup(ip)
                            'if connected d1
                            If UBound(con_devfromip) > 0 Then
                                For j = 1 To UBound(con_devfromip)
                                    ip = con_devfromip(j)
                                    ping_success = route_ping(ip)
                                    If ping_success Then
                                        Exit For
                                    End If

                                Next
                            Else
                                ping_success = route_ping(ip)
                            End If
                            If ping_success Then
                                Exit For
                            End If

                        Next
                    End If

                Else
                    'this part is for telenet when device used is a router
                    src_dev = deviceused
                    start_dev = deviceused
                    con_devfromip = mast_lookup(ip)
                    If UBound(con_devfromip) > 0 Then
                        For j = 1 To UBound(con_devfromip)
                            ip = con_devfromip(j)
                            ping_success = route_ping(ip)
                            If ping_success Then
                                Exit For
                            End If
                        Next

                    End If
                End If
            End If
            ' Stops reading further addresses once one is reachable.
            If ping_success Then
                Exit Do
            End If
        Loop
        dr.Close()

        'if host name is found
        If d_found = False Or ping_success = False Then 'value is set true earlier
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If

        End If
        src_dev = ""
        start_dev = ""
    End Sub
#End Region

End Module
