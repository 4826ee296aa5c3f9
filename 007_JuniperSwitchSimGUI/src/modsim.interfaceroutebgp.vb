' Carries out the simulated switch's CLI commands for DHCP client addressing, interface disable
' and hold-time, hostname changes, IPv4/IPv6 static routes, BGP settings and clearing BGP or
' firewall data. Each routine reads the parsed command words from the module-level commands array
' and works on the shared OLE DB Connection. It first turns system_device into a device number,
' then reads or writes that device's rows in the *_temp tables; the clear routines also delete
' from the *_pmt tables. Failures are reported by setting cmd_status and returning early, and
' every positional "?" is filled through add_sqlparam in the order the placeholders appear.
Imports System.Data.OleDb
Imports System.IO

Partial Module modsim
#Region " *** MAIN MODULE in CLI_COMMAND EXECUTION block"
    ''' <summary>
    ''' Gives the interface named in commands(1) the first free address of the DHCP pool whose next
    ''' hop is this interface on this device. The same address is then written into the DHCP row,
    ''' this interface's row and the far end's next_interface columns, so both sides of the link see
    ''' it.
    ''' </summary>
    Private Sub proctogenerate_ipaddressfor_client()
        Dim temp As Integer
        Dim oledbcmd As OleDbCommand
        Dim rd_rec As OleDbDataReader
        Dim dhcpname As String = ""
        Dim ipaddress_low, ipaddress_high, commandstr, temp_mac As String
        Dim domainname_dhcp As String
        Dim strtruefalse As Boolean
        Dim ServerIP As String
        Dim maskip As String
        Dim intname As String = commands(1)
        Dim dhcptypename As String
        Dim tmpcnt As Integer = 0
        Dim ip_strtocreate As String = ""
        Dim lstrangestr As String = ""
        Dim hstrangestr As String = ""
        ' The device number is concatenated into each SQL string below, while user text goes in as
        ' parameters.
        temp = function_toretdevicenumber(system_device)
        ' 'UA' marks an unset address in these tables, so any row holding a real address means
        ' this device already has one and nothing is changed.
        oledbcmd = New OleDbCommand("select interface_ip from interface_details_temp where dev_num=" & temp & " and interface_ip<>'UA'", Connection)
        rd_rec = oledbcmd.ExecuteReader
        If rd_rec.HasRows Then
            rd_rec.Close()
            cmd_status = "Address has already been assigned to this device"
            Exit Sub
        End If
        rd_rec.Close()
        ' Only pools with both range columns set and pointing at this interface and device
        ' qualify; if several match, only the first row read is used.
        oledbcmd = New OleDbCommand("select * from DHCP_Details_temp where ipaddrange_low<>'UA' and ipaddrange_high<>'UA' and next_hop_intname=? and next_hop_dev=?", Connection)
        add_sqlparam(oledbcmd, commands(1))
        add_sqlparam(oledbcmd, system_device)
        rd_rec = oledbcmd.ExecuteReader
        If rd_rec.HasRows Then
            rd_rec.Read()
            dhcpname = CStr(rd_rec(0))
            ipaddress_low = rd_rec(3)
            ipaddress_high = rd_rec(4)
            domainname_dhcp = rd_rec(5)
            ServerIP = CStr(rd_rec(13))
            strtruefalse = CBool(rd_rec(16))
            maskip = rd_rec(17)
            commandstr = rd_rec(1)
            dhcptypename = rd_rec(2)
            rd_rec.Close()
            ' InStr returns 0 when the text is absent, so names containing neither "ge" nor "fe"
            ' are rejected.
            If InStr(intname, "ge") = 0 And InStr(intname, "fe") = 0 Then
                cmd_status = "Only Ethernet interface is allowed to assign the IP address"
                Exit Sub
            End If
            If ipaddress_low = "UA" Then
                cmd_status = "IP address of a DNS server that is available to a DHCP client is not specified"
                Exit Sub
            End If
            If ipaddress_high = "UA" Then
                cmd_status = "IP address of the default router for a DHCP client is not specified"
                Exit Sub
            End If
            If domainname_dhcp = "UA" Then
                cmd_status = "Domain-Name for the DHCP client is not specified"
                Exit Sub
            End If
            If ServerIP = "UA" Then
                cmd_status = "IP address for server is not configured"
                Exit Sub
            End If
            If Not check_dhcpserveripin_samesubnet(dhcpname, ServerIP, maskip) Then
                cmd_status = "The IP address of the interface must be in the same network as the DHCP pool"
                Exit Sub
            End If
            ' Column 16 must be true before any address is handed out.
            If Not strtruefalse Then
                cmd_status = "Inbound service for each interface that is associated with DHCP is not specified"
                Exit Sub
            End If
        Else
            rd_rec.Close()
            cmd_status = "There is no address in the pool,first configure dhcp pool or there is no proper connection between client and server to assign the address"
            Exit Sub
        End If
        Dim sarr As String() = Split(commandstr, ".")
        lstrangestr = sarr(3)
        Dim earr As String() = Split(dhcptypename, ".")
        hstrangestr = earr(3)
        Dim tmp_ip As String
        ' The String bounds are converted to numbers by late binding. A non-numeric octet raises
        ' an exception, and a start above the end runs no iterations.
        For tmpcnt = lstrangestr To hstrangestr
            ip_strtocreate = sarr(0) & "." & sarr(1) & "." & sarr(2) & "." & tmpcnt
            If Not checkiprepeatfunction(ip_strtocreate) Then
                Exit For
            End If
        Next
        ' A For loop that runs to the end leaves its counter one past the limit. In the example,
        ' all three taken leaves tmpcnt at 8, which is greater than 7, so this branch reports an
        ' exhausted pool.
        If tmpcnt > CInt(hstrangestr) Then
            cmd_status = "There is no free address in the pool"
            Exit Sub
        End If

        ' The MAC is a fixed prefix followed by whatever CreateMacAddr returns.
        tmp_ip = "00A0.c914."
        temp_mac = tmp_ip + CreateMacAddr()
        ' The DHCP row is matched by ref equal to the device number and by the interface name.
        oledbcmd = New OleDbCommand("update DHCP_Details_temp set ip_addr=?,mac_addr=? where ref=" & temp & " and int_name=?", Connection)
        add_sqlparam(oledbcmd, ip_strtocreate)
        add_sqlparam(oledbcmd, temp_mac)
        add_sqlparam(oledbcmd, intname)
        oledbcmd.ExecuteNonQuery()
        oledbcmd = New OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ? ,interface_mask  = ? where interface_name = ? and dev_num = " & temp, Connection)
        add_sqlparam(oledbcmd, ip_strtocreate)
        add_sqlparam(oledbcmd, maskip)
        add_sqlparam(oledbcmd, intname)
        oledbcmd.ExecuteNonQuery()
        ' This updates the neighbour's view of the link: rows whose next hop is this interface on
        ' this device get the new address and mask.
        oledbcmd = New OleDbCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ,next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", Connection)
        add_sqlparam(oledbcmd, ip_strtocreate)
        add_sqlparam(oledbcmd, maskip)
        add_sqlparam(oledbcmd, intname)
        add_sqlparam(oledbcmd, system_device)
        oledbcmd.ExecuteNonQuery()
        Exit Sub
    End Sub
    Private Function check_dhcpserveripin_samesubnet(ByVal strdhcpsubnet As String, ByVal strdevipadd As String, ByVal strmaskaddr As String) As Boolean
        Dim result As Integer
        ' Only the part before "/" is kept; a name without "/" is compared whole.
        Dim stensubnet As String() = Split(strdhcpsubnet, "/")
        strdhcpsubnet = stensubnet(0)
        strmaskaddr = destntion_prefix_calculation(strmaskaddr)
        strdevipadd = subnetanding(strdevipadd, strmaskaddr)

        result = StrComp(strdevipadd, strdhcpsubnet, CompareMethod.Text)
        If Not CBool(result) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True when the candidate address is already in use. Used means it is assigned to any
    ''' interface of any device, or it equals one of three address columns in the first
    ''' DHCP_Details_temp row.
    ''' </summary>
    Private Function checkiprepeatfunction(ByVal stripadd As String) As Boolean
        Dim intfip As String = ""
        Dim dhcppoolstartrange As String = ""
        Dim modemacaddr As String = ""
        Dim tmpdevnum As Integer
        tmpdevnum = function_toretdevicenumber(system_device)
        Dim oleclient As OleDbCommand
        Dim rd_rec1 As OleDbDataReader
        ' This lookup has no dev_num filter, so an address held on another simulated device also
        ' counts as taken.
        oleclient = New OleDbCommand("select interface_ip from interface_details_temp where interface_ip=?", Connection)
        add_sqlparam(oleclient, stripadd)
        rd_rec1 = oleclient.ExecuteReader
        If rd_rec1.HasRows Then
            rd_rec1.Close()
            Return True
        End If
        rd_rec1.Close()
        ' Only the first DHCP row is read, and its columns 3, 4 and 13 are treated as reserved
        ' addresses. On an empty table the three stay "", so they match only an empty candidate.
        oleclient = New OleDbCommand("select * from DHCP_Details_temp", Connection)
        rd_rec1 = oleclient.ExecuteReader
        If rd_rec1.HasRows Then
            rd_rec1.Read()
            intfip = rd_rec1(3)
            dhcppoolstartrange = rd_rec1(4)
            modemacaddr = rd_rec1(13)
        End If
        rd_rec1.Close()
        If dhcppoolstartrange = stripadd Then
            Return True
        ElseIf intfip = stripadd Then
            Return True
        ElseIf modemacaddr = stripadd Then
            Return True
        Else
            rd_rec1.Close()
        End If
        Return False
    End Function
    ''' <summary>
    ''' Handles an interface command split on single spaces, where word 1 is the interface and word
    ''' 2 the action. Example: "interfaces ge-0/0/1 disable" sets int_status to 0 for ge-0/0/1. Any
    ''' other action only sets config_modified.
    ''' </summary>
    Public Sub int_det_mod(ByVal complete_cmd As String)
        Dim command_piece As String() = Split(complete_cmd, " ")
        config_modified = True
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        ' The device number is found with LIKE on system_device. If no row exists, Read returns
        ' False and reading column 0 raises, so the device must already be listed in dev_names.
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        rd_rec.Read()
        Dim tmp_dev_num As Integer
        tmp_dev_num = CInt(rd_rec(0))
        rd_rec.Close()
        If command_piece(2) = "disable" Then
            oleclient = New OleDbCommand("UPDATE interface_details_temp SET  int_status  = 0 where interface_name = ? and dev_num = " & tmp_dev_num, Connection)
            add_sqlparam(oleclient, command_piece(1))
            oleclient.ExecuteNonQuery()
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Inserts or updates the hold-time row for this interface, taking the up value from
    ''' commands(4) and the down value from commands(6). It then rewrites config_stmt.txt from what
    ''' was stored.
    ''' </summary>
    Private Sub update_interface_details_table(ByVal strinface As String)
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        rd_rec.Read()
        Dim tmp_dev_num As Integer
        tmp_dev_num = CInt(rd_rec(0))
        rd_rec.Close()
        oleclient = New OleDbCommand("select * from interface_holdtime_temp where dev_num=" & tmp_dev_num & " and int_name=?", Connection)
        add_sqlparam(oleclient, strinface)
        rd_rec = oleclient.ExecuteReader
        ' The existence reader stays open while the insert or update runs, and is closed only
        ' afterwards.
        If Not rd_rec.HasRows Then
            oleclient = New OleDbCommand("Insert into interface_holdtime_temp(int_name,up_holdtime,down_holdtime,dev_num) values(?,?,?," & tmp_dev_num & ")", Connection)
            add_sqlparam(oleclient, strinface)
            add_sqlparam(oleclient, commands(4))
            add_sqlparam(oleclient, commands(6))
            oleclient.ExecuteNonQuery()
        Else
            oleclient = New OleDbCommand("UPDATE interface_holdtime_temp SET  up_holdtime=?, down_holdtime=? where int_name = ? and dev_num = " & tmp_dev_num, Connection)
            add_sqlparam(oleclient, commands(4))
            add_sqlparam(oleclient, commands(6))
            add_sqlparam(oleclient, strinface)
            oleclient.ExecuteNonQuery()
        End If
        rd_rec.Close()
        save_holdtimeto_conffile(strinface)
    End Sub
    ''' <summary>
    ''' Rebuilds config_stmt.txt from the stored hold times. OpenMode.Output truncates the file, so
    ''' any earlier statement is replaced.
    ''' </summary>
    Private Sub save_holdtimeto_conffile(ByVal strinface As String)
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        Dim result As Integer
        Dim str As String = "", iuptime As Integer, idowntime As Integer
        result = FreeFile()
        Dim tmpdevnum As Integer
        tmpdevnum = function_toretdevicenumber(system_device)
        oleclient = New OleDbCommand("select up_holdtime,down_holdtime from interface_holdtime_temp where int_name=? and dev_num=" & tmpdevnum, Connection)
        add_sqlparam(oleclient, strinface)
        rd_rec = oleclient.ExecuteReader
        If rd_rec.HasRows Then
            rd_rec.Read()
            ' NULL columns become 0. IIf evaluates both branches, which is harmless here because
            ' the reader is positioned on a row.
            iuptime = IIf(IsDBNull(rd_rec(0)) = True, 0, rd_rec(0))
            idowntime = IIf(IsDBNull(rd_rec(1)) = True, 0, rd_rec(1))
        End If
        rd_rec.Close()
        ' An up time of 0, including a missing row, writes an empty line instead of a block.
        ' Example: up 100 and down 200 on ge-0/0/1 produce "hold-time = up 100, down 200" nested
        ' in interfaces and interface braces.
        If iuptime = 0 Then
            str = ""
        Else
            str = "interfaces {" & vbCrLf & Space(5) & strinface & "{" & vbCrLf & Space(10) & "hold-time = up " & iuptime & ", down " & idowntime & vbCrLf & Space(5) & "}" & vbCrLf & "}"
        End If
        FileOpen(result, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(result, str)
        FileClose(result)
    End Sub
    ''' <summary>
    ''' Renames the current device's hostname to tmpdevmap unless another device already uses it.
    ''' The map's column 0 holds device names and column 1 holds hostnames, and exactly rows 0 to 2
    ''' are scanned.
    ''' </summary>
    Private Sub condto_assignhostname(ByVal tmpdevmap As String)
        Dim cond As Boolean
        For i = 0 To 2
            ' A match on this device's own row is allowed, so re-entering the current name is not
            ' an error.
            If user_System_devices_map(i, 1) = tmpdevmap And user_System_devices_map(i, 0) <> system_device Then
                cmd_status = "Hostname already assigned"
                cond = True
                Exit For
            End If
        Next
        If cond Then
            Dim jcf As String
            Dim buf As String = ""
            jcf = App_path() & "\jconfig_buf.jcf"
            ' The buffer file's text is read line by line with CRLF endings and written back to
            ' the same file, so its content survives the rejected command.
            If File.Exists(jcf) Then
                Dim objReader As New StreamReader(jcf)
                Do While objReader.Peek() <> -1
                    buf = buf & objReader.ReadLine & vbCrLf
                Loop
                objReader.Close()
            End If
            Dim jcftemp As String
            jcftemp = App_path() & "\jconfig_tmp.jcf"
            If File.Exists(jcf) Then
                Dim objWriter As New System.IO.StreamWriter(jcf)
                objWriter.Write(buf)
                objWriter.Close()
            End If

            Dim jcftemp1 As String
            jcftemp1 = App_path() & "\jconfig_tmp1.jcf"
            If File.Exists(jcf) Then
                Dim objWriter As New System.IO.StreamWriter(jcf)
                objWriter.Write(buf)
                objWriter.Close()
            End If
            ' The rejection clears statementpathcheck before returning, and the hostname map is
            ' left untouched.
            statementpathcheck = False
            Exit Sub
        End If
        For i = 0 To 2
            ' The row holding the current user_device is renamed, and only the first match is
            ' changed.
            If user_System_devices_map(i, 1) = user_device Then
                user_System_devices_map(i, 1) = tmpdevmap
                user_device = user_System_devices_map(i, 1)

                ' The prompt is rebuilt as "user@" plus the new name plus prompt only outside a
                ' telnet session. Inside one, the prompt text keeps the old name.
                If Not telnet_session Then
                    user_host = "user@" & user_device
                    cli_prompt = user_host & prompt
                End If
                Exit For
            End If
        Next
    End Sub
    Public Sub staticroute_add(ByVal dest_ip As String, ByVal nexthop_ip As String)
        Dim arr() As String = Split(dest_ip, "/")
        dest_ip = arr(0)
        Dim dest_mask As String = arr(1)
        Dim tmp_dev_num As Integer
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        rd_rec.Read()
        tmp_dev_num = CInt(rd_rec("dev_num"))
        rd_rec.Close()
        config_modified = True
        oleclient = New OleDbCommand("INSERT INTO static_routes_temp (dest_ip,dest_mask,nexthop_ip,dev_num) VALUES (?,?,?," & tmp_dev_num & ")", Connection)
        add_sqlparam(oleclient, dest_ip)
        add_sqlparam(oleclient, dest_mask)
        add_sqlparam(oleclient, nexthop_ip)
        oleclient.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Stores an IPv6 static route whose destination and prefix length come from the module-level
    ''' stripvaddr and prflen, which must be set before this call. Only the next hop is a parameter,
    ''' and it is normalised by formatipv6add first.
    ''' </summary>
    Private Sub ipv6staticroute_add(ByVal nexthop_ip As String)
        nexthop_ip = formatipv6add(nexthop_ip)
        Dim dest_mask As String = CStr(prflen)
        Dim tmp_dev_num As Integer
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        rd_rec.Read()
        tmp_dev_num = CInt(rd_rec("dev_num"))
        rd_rec.Close()
        config_modified = True
        oleclient = New OleDbCommand("INSERT INTO static_routes_temp (dest_ip,dest_mask,nexthop_ip,dev_num) VALUES (?,?,?," & tmp_dev_num & ")", Connection)
        add_sqlparam(oleclient, stripvaddr)
        add_sqlparam(oleclient, dest_mask)
        add_sqlparam(oleclient, nexthop_ip)
        oleclient.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Keeps one BGP_details_temp row per device. "router-id" and "autonomous-system" update that
    ''' row's column or create it with only that column filled. Any other key changes nothing.
    ''' </summary>
    Private Sub BGP_table_add(ByVal tmpstr As String, ByVal tmpstrvalue As Object)
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        rd_rec.Read()
        Dim tmp_dev_num As Integer
        tmp_dev_num = CInt(rd_rec(0))
        rd_rec.Close()
        oleclient = New OleDbCommand("select * from BGP_details_temp where dev_num=" & tmp_dev_num, Connection)
        rd_rec = oleclient.ExecuteReader
        ' The reader opened here stays open during the update and is closed at the end.
        If rd_rec.HasRows Then
            rd_rec.Read()
            If tmpstr = "router-id" Then
                oleclient = New OleDbCommand("update BGP_details_temp set router_id=? where dev_num=" & tmp_dev_num, Connection)
                add_sqlparam(oleclient, tmpstrvalue)
                oleclient.ExecuteNonQuery()
            ElseIf tmpstr = "autonomous-system" Then
                oleclient = New OleDbCommand("update BGP_details_temp set as_number=? where dev_num=" & tmp_dev_num, Connection)
                add_sqlparam(oleclient, tmpstrvalue)
                oleclient.ExecuteNonQuery()
            End If
        Else
            If tmpstr = "router-id" Then
                oleclient = New OleDbCommand("insert into BGP_details_temp(router_id,dev_num) values(?," & tmp_dev_num & ")", Connection)
                add_sqlparam(oleclient, tmpstrvalue)
                oleclient.ExecuteNonQuery()
            ElseIf tmpstr = "autonomous-system" Then
                oleclient = New OleDbCommand("insert into BGP_details_temp(as_number,dev_num) values(?," & tmp_dev_num & ")", Connection)
                add_sqlparam(oleclient, tmpstrvalue)
                oleclient.ExecuteNonQuery()
            End If
        End If
        rd_rec.Close()
    End Sub
    ''' <summary>
    ''' Records BGP group settings from commands(3) (group), commands(4) (keyword) and the following
    ''' words. This is allowed only once the device has a row with a nonzero AS number.
    ''' </summary>
    Private Sub BGP_table_addneighborinfo()
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        rd_rec.Read()
        Dim tmp_dev_num As Integer
        tmp_dev_num = CInt(rd_rec(0))
        rd_rec.Close()
        oleclient = New OleDbCommand("select * from BGP_details_temp where dev_num=" & tmp_dev_num & " and as_number<>0", Connection)
        rd_rec = oleclient.ExecuteReader
        Dim as_num As Long
        If rd_rec.HasRows Then
            rd_rec.Read()
            ' The first column of the matched row is taken as the local AS and passed on to the
            ' peer-as handler.
            as_num = rd_rec(0)
            ' type and hold-time upsert by group name, so repeating the command overwrites the
            ' value. Neighbor commands always insert, so the same neighbour entered twice yields
            ' two rows.
            If commands(2) = "group" And commands(4) = "type" Then
                If Not checkfor_groupnameexists(commands(3), tmp_dev_num) Then
                    oleclient = New OleDbCommand("insert into BGP_negdetails_temp(group_name,type_name,dev_num) values(?,?," & tmp_dev_num & ")", Connection)
                    add_sqlparam(oleclient, commands(3))
                    add_sqlparam(oleclient, commands(5))
                    oleclient.ExecuteNonQuery()
                Else
                    oleclient = New OleDbCommand("update BGP_negdetails_temp set type_name=? where group_name=? and dev_num=" & tmp_dev_num, Connection)
                    add_sqlparam(oleclient, commands(5))
                    add_sqlparam(oleclient, commands(3))
                    oleclient.ExecuteNonQuery()
                End If
            ElseIf commands(2) = "group" And commands(4) = "peer-as" Then
                insert_peerasto_bgptable(as_num)
            ElseIf commands(2) = "group" And commands(4) = "neighbor" And commands(6) = "" Then
                oleclient = New OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_address,dev_num) values(?,?," & tmp_dev_num & ")", Connection)
                add_sqlparam(oleclient, commands(3))
                add_sqlparam(oleclient, commands(5))
                oleclient.ExecuteNonQuery()
            ElseIf commands(2) = "group" And commands(4) = "hold-time" Then
                If Not checkfor_groupnameexists(commands(3), tmp_dev_num) Then
                    oleclient = New OleDbCommand("insert into BGP_negdetails_temp(group_name,hold_time,dev_num) values(?,?," & tmp_dev_num & ")", Connection)
                    add_sqlparam(oleclient, commands(3))
                    add_sqlparam(oleclient, commands(5))
                    oleclient.ExecuteNonQuery()
                Else
                    oleclient = New OleDbCommand("update BGP_negdetails_temp set hold_time=? where group_name=? and dev_num=" & tmp_dev_num, Connection)
                    add_sqlparam(oleclient, commands(5))
                    add_sqlparam(oleclient, commands(3))
                    oleclient.ExecuteNonQuery()
                End If
            ElseIf commands(2) = "group" And commands(4) = "neighbor" And commands(6) = "peer-as" Then
                oleclient = New OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_address,peer_as,dev_num) values(?,?,?," & tmp_dev_num & ")", Connection)
                add_sqlparam(oleclient, commands(3))
                add_sqlparam(oleclient, commands(5))
                add_sqlparam(oleclient, commands(7))
                oleclient.ExecuteNonQuery()
            End If
        Else
            ' Without a local AS, a command with a keyword is refused. A shorter command passes
            ' silently with no change.
            If commands(4) <> "" Then
                cmd_status = "Configure local autonomous system (AS) number of the router"
                rd_rec.Close()
                Exit Sub
            End If
        End If
        rd_rec.Close()
    End Sub
    ''' <summary>
    ''' Returns True when this device already has at least one BGP_negdetails_temp row for the group
    ''' name.
    ''' </summary>
    Private Function checkfor_groupnameexists(ByVal tmpgrpname As String, ByVal dev_num As Integer) As Boolean
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        Dim result As Boolean
        oleclient = New OleDbCommand("select * from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name=?", Connection)
        add_sqlparam(oleclient, tmpgrpname)
        rd_rec = oleclient.ExecuteReader
        If rd_rec.HasRows Then
            rd_rec.Read()
            result = True
        Else
            result = False
        End If
        rd_rec.Close()
        Return result
    End Function
    ''' <summary>
    ''' Upserts the peer AS in commands(5) for the group in commands(3). The Integer conversion of
    ''' commands(5) runs first, so a non-numeric value raises before anything is written.
    ''' </summary>
    Private Sub insert_peerasto_bgptable(ByVal local_asnum As Long)
        Dim sysdevnum As Integer
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        rd_rec.Read()
        sysdevnum = CInt(rd_rec(0))
        rd_rec.Close()
        Dim dev_typename = functo_ret_typename(sysdevnum)
        Dim asnum As Integer = commands(5)
        If Not checkfor_groupnameexists(commands(3), sysdevnum) Then
            oleclient = New OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_as,dev_num) values(?,?," & sysdevnum & ")", Connection)
            add_sqlparam(oleclient, commands(3))
            add_sqlparam(oleclient, commands(5))
            oleclient.ExecuteNonQuery()
        Else
            oleclient = New OleDbCommand("update BGP_negdetails_temp set peer_as=? where group_name=? and dev_num=" & sysdevnum, Connection)
            add_sqlparam(oleclient, commands(5))
            add_sqlparam(oleclient, commands(3))
            oleclient.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' "table" deletes this device's BGP_details rows and "neighbor" deletes its neighbour rows, in
    ''' both the temp and pmt tables. Any other word deletes nothing. config_stmt.txt is blanked in
    ''' every case.
    ''' </summary>
    Private Sub procto_clearbgptable()
        Dim result As Integer
        result = FreeFile()
        Dim tmpdevnum As Integer
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        rd_rec.Read()
        tmpdevnum = CInt(rd_rec(0))
        rd_rec.Close()
        If commands(2) = "table" Then
            oleclient = New OleDbCommand("delete * from BGP_details_temp where dev_num=" & tmpdevnum, Connection)
            oleclient.ExecuteNonQuery()
            oleclient = New OleDbCommand("delete * from BGP_details_pmt where dev_num=" & tmpdevnum, Connection)
            oleclient.ExecuteNonQuery()
        ElseIf commands(2) = "neighbor" Then
            oleclient = New OleDbCommand("delete * from BGP_negdetails_pmt where dev_num=" & tmpdevnum, Connection)
            oleclient.ExecuteNonQuery()
            oleclient = New OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & tmpdevnum, Connection)
            oleclient.ExecuteNonQuery()
        End If
        FileOpen(result, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(result, "")
        FileClose(result)
    End Sub
    ''' <summary>
    ''' Removes the filter named in commands(3) from this device's ACL tables and from every input
    ''' or output binding, in both temp and pmt copies. If the device is not found, tmpdevnum stays
    ''' 0 and the deletes target ref 0.
    ''' </summary>
    Private Sub procto_clear_firewalltable()
        Dim tmpdevnum As Integer
        Dim filter_name As String = commands(3)
        Dim oleclient As OleDbCommand
        Dim rd_rec As OleDbDataReader
        oleclient = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        add_sqlparam(oleclient, system_device)
        rd_rec = oleclient.ExecuteReader
        If rd_rec.HasRows Then
            rd_rec.Read()
            tmpdevnum = CInt(rd_rec(0))
        End If
        rd_rec.Close()
        oleclient = New OleDbCommand("delete * from ACL_pmt where ref=" & tmpdevnum & " and filter_name=?", Connection)
        add_sqlparam(oleclient, filter_name)
        oleclient.ExecuteNonQuery()
        oleclient = New OleDbCommand("delete * from ACL_temp where ref=" & tmpdevnum & " and filter_name=?", Connection)
        add_sqlparam(oleclient, filter_name)
        oleclient.ExecuteNonQuery()
        oleclient = New OleDbCommand("delete * from ACLfilterinout_pmt where ref=" & tmpdevnum & " and filter_input=?", Connection)
        add_sqlparam(oleclient, filter_name)
        oleclient.ExecuteNonQuery()
        oleclient = New OleDbCommand("delete * from ACLfilterinout_pmt where ref=" & tmpdevnum & " and filter_output=?", Connection)
        add_sqlparam(oleclient, filter_name)
        oleclient.ExecuteNonQuery()
        oleclient = New OleDbCommand("delete * from ACLfilterinout_temp where ref=" & tmpdevnum & " and filter_input=?", Connection)
        add_sqlparam(oleclient, filter_name)
        oleclient.ExecuteNonQuery()
        oleclient = New OleDbCommand("delete * from ACLfilterinout_temp where ref=" & tmpdevnum & " and filter_output=?", Connection)
        add_sqlparam(oleclient, filter_name)
        oleclient.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' OLE DB binds parameters by position, so call order must follow the "?" order in the SQL.
    ''' Nothing is sent as an empty string rather than NULL.
    ''' </summary>
    Private Sub add_sqlparam(ByVal oleclient As OleDbCommand, ByVal value As Object)
        If value Is Nothing Then
            value = ""
        End If
        oleclient.Parameters.AddWithValue("?", value)
    End Sub
#End Region
End Module
