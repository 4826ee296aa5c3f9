' Implements the handlers behind a simulated switch CLI, working from the tokenised command in the
' shared commands array. The ping, traceroute and telnet handlers resolve the target to an address
' and try it against the route checks. They leave their text in cmd_status, and ping and
' traceroute also copy it into pingtraceresponse. The configuration handlers write VLAN, interface
' keepalive and bandwidth, PoE and STP settings into *_temp tables over the shared OLE DB
' Connection. Each configuration handler first looks up the dev_num of system_device and uses it
' to scope every row it touches. The VLAN, PoE and STP handlers then call a routine that saves
' their table.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Partial Module modsim

    'Global variable used check the mode of the CLI and set the prompt accordingly.
    'this Global variable used to check the command status and set the ssh response.

    'a flag value for ping or traceroute command

    'ip address for ping. 
    ' a number to append to the response to display the progress '.' in telnet.

    'to store the system device name.
    ' to store the guard band value; required during constrained condition - changed to Integer on 26.09.14
    'to store the poe management; required during constrained condition..

    Private Sub add_textparam(ByVal cmd As OleDbCommand, ByVal value As String)
        ' OLE DB ignores parameter names and binds values to the "?" markers in the order they are
        ' added, so callers must add values in marker order. A Nothing token is stored as an empty
        ' string, not a database null.
        cmd.Parameters.AddWithValue("?", If(value, ""))
    End Sub

    ''' <summary>
    ''' Three paths: with ping_host True the token is a device display name, otherwise it is a
    ''' literal IPv4 or IPv6 address chosen by ipv6ping. Each address that is tried goes through
    ''' route_ping or route_ping_foripv6, and the first True result stops the search.
    ''' </summary>
    Private Sub condto_check_pingcommand()

        Dim rcmd As OleDbCommand
        Dim rrs As OleDbDataReader
        Dim i As Integer
        Dim Result As Boolean
        Dim str As String
        Dim strarr() As String
        Dim str_predef As String
        ' Clearing DestinationIp matters: if no address is ever tried it stays empty, and the
        ' failure message then quotes the typed token instead.
        ping_res_display = False
        Result = False
        DestinationIp = ""
        If ping_host = True Then
            str = ""
            ' The row count of dev_names bounds the scan below, so user_System_devices_map must
            ' hold at least that many rows.
            rcmd = New OleDbCommand("select count(dev_name) from dev_names", Connection)
            rrs = rcmd.ExecuteReader
            i = 0
            If rrs.HasRows = True Then
                rrs.Read()
                ' rrs(0) is an Object; with Option Strict Off it converts implicitly to Integer.
                i = rrs(0)
            End If
            rrs.Close()
            ' For "ping mpls ip R2" the target is the fourth token (commands(3) = "R2"); for "ping
            ' R2" it is commands(1).
            If commands(1) = "mpls" And commands(2) = "ip" Then
                str_predef = commands(3)

            Else
                str_predef = commands(1)
            End If
            ' Column 1 holds the name the user types and column 0 the name find_host_ips expects.
            ' The first match wins, and if nothing matches str stays empty, no ping is tried and
            ' Result remains False.
            For k = 0 To i - 1
                If user_System_devices_map(k, 1) = str_predef Then
                    str = user_System_devices_map(k, 0)
                    Exit For
                End If
            Next
            If str <> "" Then
                strarr = find_host_ips(str)
                ' Addresses are read from index 1 upward and index 0 is skipped. For example, an
                ' array with UBound 2 tries strarr(1) and then strarr(2), and UBound 0 means there
                ' is no IPv4 address.
                If UBound(strarr) > 0 Then
                    For x = 1 To UBound(strarr)
                        DestinationIp = strarr(x)
                        Result = route_ping()
                        If Result = True Then
                            Exit For
                        End If
                    Next
                Else
                    ' IPv6 addresses are used only when the device has no IPv4 address. ipv6ping
                    ' is set True here and is not cleared anywhere in this procedure.
                    strarr = find_host_ipv6ips(str)
                    If UBound(strarr) > 0 Then
                        ipv6ping = True
                        For x = 1 To UBound(strarr)
                            DestinationIp = strarr(x)
                            Result = route_ping_foripv6()
                            If Result = True Then
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

        ElseIf ping_host = False And ipv6ping = False Then

            ' The same mpls token rule applies here; the literal is handed to route_ping
            ' unchanged.
            If commands(1) = "mpls" And commands(2) = "ip" Then
                DestinationIp = commands(3)

            Else
                DestinationIp = commands(1)
            End If
            Result = route_ping()

        ElseIf ping_host = False And ipv6ping = True Then 'if it ipv6 add.
            ' IPv6 literals always come from commands(1) and are normalised by formatipv6add
            ' before the route check.
            DestinationIp = commands(1)
            DestinationIp = formatipv6add(DestinationIp)
            Result = route_ping_foripv6()
        End If

        ' The failure text quotes the last address tried, or the raw token when nothing was
        ' resolved. For example, "ping R9" with R9 not in the device map gives "Trying R9"
        ' followed by the unreachable line.
        If Result = False Then
            If DestinationIp <> "" Then
                cmd_status = "Trying " & DestinationIp & ControlChars.NewLine & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & ControlChars.NewLine & "% Destination unreachable; gateway or host down"
            End If

        Else

            If commands(1) = "mpls" And commands(2) = "ip" Then

                ' For an mpls ping, a reachable route is not enough: mplsenabled_forallpaths must
                ' also return True, otherwise the unreachable message is produced. The success
                ' text is fixed canned output.
                If mplsenabled_forallpaths() = True Then
                    cmd_status = "PING " & DestinationIp & ":  56 data bytes" & ControlChars.NewLine & _
                         "Sending UDP echo requests for LDP IPv4 prefix, timeout = 2 sec" & ControlChars.NewLine & _
                         "!!!!!" & ControlChars.NewLine & _
                         "Success rate = 100% (5/5), round-trip min/avg/max = 4294967295/4/0 ms"
                    enable_controls()
                Else
                    If DestinationIp <> "" Then
                        cmd_status = "Trying " & DestinationIp & ControlChars.NewLine & "% Destination unreachable; gateway or host down"
                    Else
                        cmd_status = "Trying " & commands(3) & ControlChars.NewLine & "% Destination unreachable; gateway or host down"
                    End If

                    enable_controls()
                End If
            Else
                ' A plain ping success sets only the header line here. It also raises
                ' ping_res_display and restarts tel_dot_num at 1 for code that reads them later.
                cmd_status = "PING " & DestinationIp & ":  56 data bytes"
                tel_dot_num = 1
                ping_res_display = True

            End If

        End If
        ' Both success texts begin with "PING ", so either one gets a single sample reply line
        ' appended. Failure texts are copied unchanged.
        pingtraceresponse = cmd_status & If(cmd_status.StartsWith("PING "), ControlChars.NewLine & "64 bytes from " & DestinationIp & " :  icmp_seq=0 ttl=253 time=1.028 ms", "")

    End Sub
    Private Sub enable_controls()

    End Sub
    ''' <summary>
    ''' Resolves the target exactly as the ping handler does, but passes DestinationIp to
    ''' route_trace or route_trace_foripv6. On success this procedure does not assign cmd_status, so
    ''' pingtraceresponse receives whatever value cmd_status already holds.
    ''' </summary>
    Private Sub condto_check_traceroutecommand()

        Dim fork As Boolean
        Dim rcmd As OleDbCommand
        Dim rrs As OleDbDataReader
        Dim i As Integer
        Dim strarr() As String
        fork = False
        DestinationIp = ""
        If ping_host = True Then
            Dim str As String
            str = ""
            rcmd = New OleDbCommand("select count(dev_name) from dev_names", Connection)
            rrs = rcmd.ExecuteReader
            i = 0
            If rrs.HasRows = True Then
                rrs.Read()
                i = rrs(0)
            End If
            rrs.Close()
            Dim str_predef As String
            If commands(1) = "mpls" And commands(2) = "ip" Then
                str_predef = commands(3)
            Else
                str_predef = commands(1)
            End If
            For k = 0 To i - 1
                If user_System_devices_map(k, 1) = str_predef Then
                    str = user_System_devices_map(k, 0)
                    Exit For
                End If
            Next
            ' As in ping, an unmatched name leaves fork False and DestinationIp empty, which
            ' selects the "Trying <token>" wording below.
            If str <> "" Then
                strarr = find_host_ips(str)
                If UBound(strarr) > 0 Then
                    For x = 1 To UBound(strarr)
                        DestinationIp = strarr(x)
                        fork = route_trace(DestinationIp)
                        If fork = True Then
                            Exit For
                        End If
                    Next
                Else
                    strarr = find_host_ipv6ips(str)
                    If UBound(strarr) > 0 Then
                        ipv6ping = True
                        For x = 1 To UBound(strarr)
                            DestinationIp = strarr(x)
                            fork = route_trace_foripv6(DestinationIp)
                            If fork = True Then
                                Exit For
                            End If
                        Next
                    End If

                End If

            End If

        ElseIf ping_host = False And ipv6ping = False Then

            If commands(1) = "mpls" And commands(2) = "ip" Then
                DestinationIp = commands(3)
            Else
                DestinationIp = commands(1)
            End If
            fork = route_trace(DestinationIp)
        ElseIf ping_host = False And ipv6ping = True Then

            DestinationIp = commands(1)
            DestinationIp = formatipv6add(DestinationIp)
            fork = route_trace_foripv6(DestinationIp)
        End If
        ' Only failure builds a message here.
        If fork = False Then
            If DestinationIp <> "" Then
                cmd_status = "Trying " & DestinationIp & ControlChars.NewLine & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & ControlChars.NewLine & "% Destination unreachable; gateway or host down"
            End If

        End If
        pingtraceresponse = cmd_status
    End Sub

    ''' <summary>
    ''' Resolves names like the ping handler but has no mpls form and no IPv6 fallback. A For loop
    ''' whose UBound is 0 runs no iterations, so no UBound check is needed. route_telnet is given
    ''' the typed token, and the address it should use travels through the shared DestinationIp.
    ''' </summary>
    Private Sub condto_check_telnetcommand()
        Dim fork As Boolean
        telnet_res_display = False
        DestinationIp = ""
        If ping_host = True Then
            Dim str As String
            str = ""
            Dim strarr() As String
            Dim rcmd As OleDbCommand
            Dim rrs As OleDbDataReader
            Dim i As Integer
            rcmd = New OleDbCommand("select count(dev_name) from dev_names", Connection)
            rrs = rcmd.ExecuteReader
            i = 0
            If rrs.HasRows = True Then
                rrs.Read()
                i = rrs(0)
            End If
            rrs.Close()
            For k = 0 To i - 1
                If user_System_devices_map(k, 1) = commands(1) Then
                    str = user_System_devices_map(k, 0)
                    Exit For
                End If
            Next
            If str <> "" Then
                strarr = find_host_ips(str)
                For x = 1 To UBound(strarr)
                    DestinationIp = strarr(x)
                    fork = route_telnet(commands(1))
                    If fork = True Then
                        Exit For
                    End If
                Next
            End If
        Else
            ' Any non-host target is taken as a literal address, with no IPv6 formatting.
            DestinationIp = commands(1)
            fork = route_telnet(commands(1))
        End If
        If fork = False Then
            If DestinationIp <> "" Then
                cmd_status = "Trying " & DestinationIp & ControlChars.NewLine & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & ControlChars.NewLine & "% Destination unreachable; gateway or host down"
            End If

        Else
            ' Success starts the dot-progress display: tel_dot_num restarts at 0 and tel_dot_max
            ' is a random count from 1 to 5. Rnd lies in [0,1), so 5*Rnd()+1 lies in [1,6) and Int
            ' truncates it; for example Rnd 0.73 gives 4.65, which becomes 4.
            cmd_status = "Trying " & DestinationIp

            telnet_res_display = True
            tel_dot_num = 0
            tel_dot_max = Int((5 * Rnd()) + 1)
        End If
    End Sub
    ''' <summary>
    ''' Tokens 1 to 3 carry the VLAN name, a property keyword and its value. The keyword picks one
    ''' column of vlan_details_temp, and the row is found by vlan_name and the device's dev_ref.
    ''' </summary>
    Private Sub procto_insert_vlandet()
        Dim rcmd As OleDbCommand
        Dim rrs As OleDbDataReader
        Dim str_devnum As Integer
        ' Without wildcards, LIKE acts as a name match. Read is called without a HasRows check, so
        ' system_device must name an existing row or rrs(0) fails.
        rcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        add_textparam(rcmd, system_device)
        rrs = rcmd.ExecuteReader
        rrs.Read()
        str_devnum = CInt((rrs(0)))
        rrs.Close()

        If commands(1) <> "" And commands(2) = "vlan-id" Then
            ' check_vlanname_exists decides between insert and update. An insert fills only the
            ' name, this one column and dev_ref, leaving the other columns at their defaults,
            ' which later keywords fill in with updates.
            If Not (check_vlanname_exists(commands(1))) Then
                ' dev_ref is concatenated in as an integer literal, so only the two "?" markers
                ' take parameters: name first, then value.
                rcmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,vlan_id,dev_ref)values(?,?," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(1))
                add_textparam(rcmd, commands(3))
                rcmd.ExecuteNonQuery()
            Else
                ' The value is added before the name here because its marker comes first in the
                ' SET clause.
                rcmd = New OleDbCommand("update vlan_details_temp set vlan_id=? where vlan_name=? and dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(3))
                add_textparam(rcmd, commands(1))
                rcmd.ExecuteNonQuery()
            End If
            ' Only the vlan-id keyword also copies the VLAN into the STP-related table through
            ' insertvlandet_tovstptable.
            insertvlandet_tovstptable()
        ElseIf commands(1) <> "" And commands(2) = "primary-vlan" Then
            If Not (check_vlanname_exists(commands(1))) Then
                rcmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,primary_vlanname,dev_ref)values(?,?," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(1))
                add_textparam(rcmd, commands(3))
                rcmd.ExecuteNonQuery()
            Else
                rcmd = New OleDbCommand("update vlan_details_temp set primary_vlanname=? where vlan_name=? and dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(3))
                add_textparam(rcmd, commands(1))
                rcmd.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "description" Then
            If Not (check_vlanname_exists(commands(1))) Then
                rcmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,description,dev_ref)values(?,?," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(1))
                add_textparam(rcmd, commands(3))
                rcmd.ExecuteNonQuery()
            Else
                rcmd = New OleDbCommand("update vlan_details_temp set description=? where vlan_name=? and dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(3))
                add_textparam(rcmd, commands(1))
                rcmd.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "mac-table-aging-time" Then
            If Not (check_vlanname_exists(commands(1))) Then
                rcmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,mac_table_aging,dev_ref)values(?,?," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(1))
                add_textparam(rcmd, commands(3))
                rcmd.ExecuteNonQuery()
            Else
                rcmd = New OleDbCommand("update vlan_details_temp set mac_table_aging=? where vlan_name=? and dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(3))
                add_textparam(rcmd, commands(1))
                rcmd.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "l3-interface" Then
            If Not (check_vlanname_exists(commands(1))) Then
                rcmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,l3interface,dev_ref)values(?,?," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(1))
                add_textparam(rcmd, commands(3))
                rcmd.ExecuteNonQuery()
            Else
                rcmd = New OleDbCommand("update vlan_details_temp set l3interface=? where vlan_name=? and dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(3))
                add_textparam(rcmd, commands(1))
                rcmd.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "vlan-range" Then
            If Not (check_vlanname_exists(commands(1))) Then
                rcmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,vlan_range,dev_ref)values(?,?," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(1))
                add_textparam(rcmd, commands(3))
                rcmd.ExecuteNonQuery()
            Else
                rcmd = New OleDbCommand("update vlan_details_temp set vlan_range=? where vlan_name=? and dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(3))
                add_textparam(rcmd, commands(1))
                rcmd.ExecuteNonQuery()
            End If

        End If
        ' The save runs on every call, even when the keyword matched no branch.
        proctosave_vlandet_tofile()
    End Sub
    ''' <summary>
    ''' Branches are tested in order and the first match wins. commands(6) = "vlan" with a name in
    ''' commands(8) sets interface membership. "port-mode" writes commands(7). Hold-time, keepalive
    ''' and bandwidth forms are passed on with the interface name in commands(1).
    ''' </summary>
    Private Sub update_vlan_detailstable()
        Dim rcmd As OleDbCommand
        Dim rrs As OleDbDataReader
        Dim str_devnum As Integer
        rcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        add_textparam(rcmd, system_device)
        rrs = rcmd.ExecuteReader
        rrs.Read()
        str_devnum = CInt((rrs(0)))
        rrs.Close()
        If commands(6) = "vlan" And commands(8) <> "" Then
            ' This is an existence check only; its result chooses between inserting a membership
            ' row and updating the VLAN name of the existing one.
            rcmd = New OleDbCommand("select * from vlan_interfacedet_temp where int_name=? and dev_ref=?", Connection)
            add_textparam(rcmd, commands(1))
            rcmd.Parameters.AddWithValue("?", str_devnum)
            rrs = rcmd.ExecuteReader
            If rrs.HasRows = False Then
                rrs.Read()
                rcmd = New OleDbCommand("insert into vlan_interfacedet_temp(int_name,vlan_name,dev_ref) values(?,?," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(1))
                add_textparam(rcmd, commands(8))
                rcmd.ExecuteNonQuery()
            Else
                rcmd = New OleDbCommand("update vlan_interfacedet_temp set vlan_name=? where int_name=? and dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(8))
                add_textparam(rcmd, commands(1))
                rcmd.ExecuteNonQuery()
            End If
            rrs.Close()
        ElseIf commands(6) = "port-mode" Then
            ' No interface or VLAN filter is applied, so port_mode is set on every
            ' vlan_details_temp row of this device.
            rcmd = New OleDbCommand("update vlan_details_temp set port_mode=? where dev_ref=" & str_devnum, Connection)
            add_textparam(rcmd, commands(7))
            rcmd.ExecuteNonQuery()
        ElseIf commands(2) = "hold-time" And commands(3) = "up" And commands(5) = "down" Then
            update_interface_details_table(commands(1))
        ElseIf commands(2) = "keepalives" Then
            update_interface_holdtime_table(commands(1))
        ElseIf commands(4) = "bandwidth" Then
            update_interface_bandwidth_table(commands(1))

        End If
        rrs.Close()
    End Sub
    ''' <summary>
    ''' Upserts one interface_holdtime_temp row per device and interface. Tokens 3, 4 and 5 give the
    ''' keepalive interval, down-count and up-count, and all are stored as text parameters.
    ''' </summary>
    Private Sub update_interface_holdtime_table(ByVal strinface As String)
        Dim rcmd As OleDbCommand
        Dim rrs As OleDbDataReader
        Dim str_devnum As Integer
        rcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        add_textparam(rcmd, system_device)
        rrs = rcmd.ExecuteReader
        rrs.Read()
        str_devnum = CInt((rrs(0)))
        rrs.Close()
        rcmd = New OleDbCommand("select * from interface_holdtime_temp where dev_num=" & str_devnum & " and int_name=?", Connection)
        add_textparam(rcmd, strinface)
        rrs = rcmd.ExecuteReader
        If rrs.HasRows = False Then
            rcmd = New OleDbCommand("Insert into interface_holdtime_temp(int_name,dev_num,keep_interval,keep_downcount,keep_upcount) values(?," & str_devnum & ",?,?,?)", Connection)
            add_textparam(rcmd, strinface)
            add_textparam(rcmd, commands(3))
            add_textparam(rcmd, commands(4))
            add_textparam(rcmd, commands(5))
            rcmd.ExecuteNonQuery()
        Else
            ' dev_num is inlined, so the markers run three values first and then int_name, and the
            ' parameters must be added in that order.
            rcmd = New OleDbCommand("update interface_holdtime_temp set keep_interval=?, keep_downcount=?, keep_upcount=? where dev_num=" & str_devnum & " and int_name=?", Connection)
            add_textparam(rcmd, commands(3))
            add_textparam(rcmd, commands(4))
            add_textparam(rcmd, commands(5))
            add_textparam(rcmd, strinface)
            rcmd.ExecuteNonQuery()

        End If
        rrs.Close()
    End Sub
    ''' <summary>
    ''' Bandwidth shares the interface_holdtime_temp row with the keepalive values, keyed by dev_num
    ''' and int_name. Whichever command creates the row leaves the other command's columns at their
    ''' defaults, and later commands update them.
    ''' </summary>
    Private Sub update_interface_bandwidth_table(ByVal strinface As String)
        Dim rcmd As OleDbCommand
        Dim rrs As OleDbDataReader
        Dim str_devnum As Integer
        rcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        add_textparam(rcmd, system_device)
        rrs = rcmd.ExecuteReader
        rrs.Read()
        str_devnum = CInt((rrs(0)))
        rrs.Close()
        rcmd = New OleDbCommand("select * from interface_holdtime_temp where dev_num=" & str_devnum & " and int_name=?", Connection)
        add_textparam(rcmd, strinface)
        rrs = rcmd.ExecuteReader
        If rrs.HasRows = False Then
            rcmd = New OleDbCommand("Insert into interface_holdtime_temp(int_name,dev_num,int_bandwidth) values(?," & str_devnum & ",?)", Connection)
            add_textparam(rcmd, strinface)
            ' The value is read from commands(5), one token after the "bandwidth" keyword that
            ' selected this path.
            add_textparam(rcmd, commands(5))
            rcmd.ExecuteNonQuery()
        Else
            rcmd = New OleDbCommand("update interface_holdtime_temp set int_bandwidth=? where dev_num=" & str_devnum & " and int_name=?", Connection)
            add_textparam(rcmd, commands(5))
            add_textparam(rcmd, strinface)
            rcmd.ExecuteNonQuery()

        End If
        rrs.Close()
    End Sub
    ''' <summary>
    ''' Two independent blocks run on every call. The first sets per-interface columns of
    ''' poe_intdetails_temp: commands(2) is an interface name or "all" for every row of the device,
    ''' commands(3) the keyword and commands(4) the value. The second sets the device-wide guard
    ''' band or management mode in poe_details_temp. A "guard-band 10" command also reaches the
    ''' first block, which acts only if commands(3) holds one of its keywords.
    ''' </summary>
    Private Sub update_poetable()
        Dim rcmd As OleDbCommand
        Dim rrs As OleDbDataReader
        Dim str_devnum As Integer
        Dim postat As String
        ' This is the management mode written when a guard-band command creates the device row.
        postat = "class"
        rcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        add_textparam(rcmd, system_device)
        rrs = rcmd.ExecuteReader
        rrs.Read()
        str_devnum = CInt((rrs(0)))
        rrs.Close()

        If commands(2) = "all" Then
            If commands(3) = "maximum-power" Then
                rcmd = New OleDbCommand("update poe_intdetails_temp set max_power=? where dev_num=" & str_devnum, Connection)
                add_textparam(rcmd, commands(4))
                rcmd.ExecuteNonQuery()
            ElseIf commands(3) = "priority" Then
                rcmd = New OleDbCommand("update poe_intdetails_temp set priority=? where dev_num=" & str_devnum, Connection)
                add_textparam(rcmd, commands(4))
                rcmd.ExecuteNonQuery()
            ElseIf commands(3) = "disable" Then
                ' Disable writes false directly into the SQL; only the device (and interface)
                ' filter uses parameters.
                rcmd = New OleDbCommand("update poe_intdetails_temp set int_status=false where dev_num=" & str_devnum, Connection)
                rcmd.ExecuteNonQuery()
            End If
        Else
            If commands(3) = "maximum-power" Then
                rcmd = New OleDbCommand("update poe_intdetails_temp set max_power=? where dev_num=" & str_devnum & " and int_name=?", Connection)
                add_textparam(rcmd, commands(4))
                add_textparam(rcmd, commands(2))
                rcmd.ExecuteNonQuery()
            ElseIf commands(3) = "priority" Then
                rcmd = New OleDbCommand("update poe_intdetails_temp set priority=? where dev_num=" & str_devnum & " and int_name=?", Connection)
                add_textparam(rcmd, commands(4))
                add_textparam(rcmd, commands(2))
                rcmd.ExecuteNonQuery()
            ElseIf commands(3) = "disable" Then
                rcmd = New OleDbCommand("update poe_intdetails_temp set int_status=false where dev_num=" & str_devnum & " and int_name=?", Connection)
                add_textparam(rcmd, commands(2))
                rcmd.ExecuteNonQuery()
            End If
        End If
        If commands(1) = "guard-band" Then
            ' The guard band is kept in memory as an Integer via CInt, which throws on non-numeric
            ' text, and is also stored in the table as text.
            guard_band = CInt(commands(2))
            rcmd = New OleDbCommand("select * from poe_details_temp where dev_ref=" & str_devnum, Connection)
            rrs = rcmd.ExecuteReader
            ' The reader only tests whether the device row exists, choosing between updating it
            ' and creating it.
            If rrs.HasRows = True Then
                rcmd = New OleDbCommand("update poe_details_temp set poe_guardband=? where dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(2))
                rcmd.ExecuteNonQuery()
            Else
                rcmd = New OleDbCommand("insert into poe_details_temp(poe_guardband,poe_management,dev_ref) values(?,'" & postat & "'," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(2))
                rcmd.ExecuteNonQuery()
            End If
            rrs.Close()
        ElseIf commands(1) = "management" Then
            ' poemanage mirrors the chosen mode in memory.
            poemanage = commands(2)
            rcmd = New OleDbCommand("select * from poe_details_temp where dev_ref=" & str_devnum, Connection)
            rrs = rcmd.ExecuteReader
            If rrs.HasRows = True Then
                rcmd = New OleDbCommand("update poe_details_temp set poe_management=? where dev_ref=" & str_devnum, Connection)
                add_textparam(rcmd, commands(2))
                rcmd.ExecuteNonQuery()
            Else
                ' A row created here leaves poe_guardband at its default.
                rcmd = New OleDbCommand("insert into poe_details_temp(poe_management,dev_ref) values(?," & str_devnum & ")", Connection)
                add_textparam(rcmd, commands(2))
                rcmd.ExecuteNonQuery()
            End If
            rrs.Close()
        End If

        ' The PoE tables are saved on every call, even when no branch matched.
        save_poedetailsto_conffile()
    End Sub
    ''' <summary>
    ''' Device-wide STP values are updated only, matched on dev_name rather than dev_num, so nothing
    ''' changes if the device has no stp_details_temp row yet. Interface values are upserted into
    ''' stp_interfacedet_temp by int_name and dev_num, and dev_name is also stored when a row is
    ''' inserted.
    ''' </summary>
    Private Sub update_stptable()
        Dim rcmd As OleDbCommand
        Dim rrs As OleDbDataReader
        Dim str_devnum As Integer
        rcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        add_textparam(rcmd, system_device)
        rrs = rcmd.ExecuteReader
        rrs.Read()
        str_devnum = CInt((rrs(0)))
        rrs.Close()
        ' The keyword is commands(2) and the value commands(3).
        If commands(2) = "bridge-priority" Then
            rcmd = New OleDbCommand("update stp_details_temp set bridge_priority=? where dev_name=?", Connection)
            add_textparam(rcmd, commands(3))
            add_textparam(rcmd, system_device)
            rcmd.ExecuteNonQuery()

        ElseIf commands(2) = "forward-delay" Then
            rcmd = New OleDbCommand("update stp_details_temp set forward_delay=? where dev_name=?", Connection)
            add_textparam(rcmd, commands(3))
            add_textparam(rcmd, system_device)
            rcmd.ExecuteNonQuery()
        ElseIf commands(2) = "hello-time" Then
            rcmd = New OleDbCommand("update stp_details_temp set hello_time=? where dev_name=?", Connection)
            add_textparam(rcmd, commands(3))
            add_textparam(rcmd, system_device)
            rcmd.ExecuteNonQuery()
        ElseIf commands(2) = "max-age" Then
            rcmd = New OleDbCommand("update stp_details_temp set max_age=? where dev_name=?", Connection)
            add_textparam(rcmd, commands(3))
            add_textparam(rcmd, system_device)
            rcmd.ExecuteNonQuery()
        ElseIf commands(2) = "disable" Then
            ' disable writes stp_status = 1; no branch in this procedure writes any other value to
            ' it.
            rcmd = New OleDbCommand("update stp_details_temp set stp_status = 1  where dev_name=?", Connection)
            add_textparam(rcmd, system_device)
            rcmd.ExecuteNonQuery()
        ElseIf commands(2) = "interface" And commands(3) <> "all" Then
            ' For interface commands the interface is commands(3), the keyword commands(4) and any
            ' value commands(5). checkfor_intname decides between update and insert.
            If commands(4) = "edge" Then
                If checkfor_intname(commands(3)) = True Then
                    ' The edge column receives the keyword text itself ("edge"), not a flag.
                    rcmd = New OleDbCommand("update stp_interfacedet_temp set edge=? where int_name=? and dev_num=" & str_devnum, Connection)
                    add_textparam(rcmd, commands(4))
                    add_textparam(rcmd, commands(3))
                    rcmd.ExecuteNonQuery()
                Else
                    rcmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,edge,dev_num,dev_name) values(?,?," & str_devnum & ",?)", Connection)
                    add_textparam(rcmd, commands(3))
                    add_textparam(rcmd, commands(4))
                    add_textparam(rcmd, system_device)
                    rcmd.ExecuteNonQuery()

                End If
            ElseIf commands(4) = "no-root-port" Then
                If checkfor_intname(commands(3)) = True Then
                    ' no-root-port stores the constant 1 in norootport, written into the SQL
                    ' rather than passed as a parameter.
                    rcmd = New OleDbCommand("update stp_interfacedet_temp set norootport= 1 where int_name=? and dev_num=" & str_devnum, Connection)
                    add_textparam(rcmd, commands(3))
                    rcmd.ExecuteNonQuery()
                Else
                    rcmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,norootport,dev_num,dev_name) values(?," & "1" & "," & str_devnum & ",?)", Connection)
                    add_textparam(rcmd, commands(3))
                    add_textparam(rcmd, system_device)
                    rcmd.ExecuteNonQuery()

                End If
            ElseIf commands(4) = "mode" Then
                If checkfor_intname(commands(3)) = True Then
                    rcmd = New OleDbCommand("update stp_interfacedet_temp set mode=? where int_name=? and dev_num=" & str_devnum, Connection)
                    add_textparam(rcmd, commands(5))
                    add_textparam(rcmd, commands(3))
                    rcmd.ExecuteNonQuery()
                Else
                    rcmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,mode,dev_num,dev_name) values(?,?," & str_devnum & ",?)", Connection)
                    add_textparam(rcmd, commands(3))
                    add_textparam(rcmd, commands(5))
                    add_textparam(rcmd, system_device)
                    rcmd.ExecuteNonQuery()

                End If

            ElseIf commands(4) = "priority" Then

                If checkfor_intname(commands(3)) = True Then
                    rcmd = New OleDbCommand("update stp_interfacedet_temp set port_priority=? where int_name=? and dev_num=" & str_devnum, Connection)
                    add_textparam(rcmd, commands(5))
                    add_textparam(rcmd, commands(3))
                    rcmd.ExecuteNonQuery()
                Else
                    rcmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,port_priority,dev_num,dev_name) values(?,?," & str_devnum & ",?)", Connection)
                    add_textparam(rcmd, commands(3))
                    add_textparam(rcmd, commands(5))
                    add_textparam(rcmd, system_device)
                    rcmd.ExecuteNonQuery()


                End If
            End If

        ElseIf commands(2) = "interface" And commands(3) = "all" Then
            ' "interface all" is handled entirely by updateallstp_interfaces for this device
            ' number.
            updateallstp_interfaces(str_devnum)
        End If
        ' The STP tables are saved on every call, including when no keyword matched.
        save_stptable_dettoconffile()
    End Sub

End Module
