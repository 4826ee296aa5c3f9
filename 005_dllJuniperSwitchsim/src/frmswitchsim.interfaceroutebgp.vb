' Processes each command line typed into the simulated switch console and applies it to the
' current device's working tables in an OleDb database. procto_checkthecomandtyped rejoins the
' tokens in the shared commands array, logs the line to the transcript in strconsoleres1, and then
' hands it to the first handler whose token pattern matches. Most handlers here first look up the
' device's dev_num in dev_names by system_device, then insert, update or delete rows keyed by that
' number in *_temp tables. Results travel back through shared fields: cmd_status carries an error
' or output text, statementpathcheck is cleared on rejection, and config_modified is raised when
' interface, route or address data changes. The ping handler resolves a destination, and on
' success it disables the form buttons and starts tmrPingDisplay to show the output.
Imports System.Data.OleDb
Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tests the branches in order and runs only the first that matches, so order matters. Several
    ''' conditions check only one token position, such as commands(6) = "address", so a command can
    ''' be claimed by an earlier, broader test before a later, more specific one is reached.
    ''' </summary>
    Private Sub procto_checkthecomandtyped(ByVal tmpdevmap As String)

        'Subroutine to process each complete command typed in the console

        Dim complete_cmd As String
        Dim j As Integer

        complete_cmd = commands(0)
        'Get the complete command as a string
        For j = 1 To UBound(commands)
            ' An empty token ends the line, so any non-empty tokens after a gap are left out of
            ' complete_cmd, although the branch tests below still read them.
            If commands(j) = "" Then
                Exit For
            Else
                complete_cmd = complete_cmd & " " & commands(j)
            End If
        Next

        ' The line is logged before dispatch, so commands that a handler later rejects still
        ' appear in the transcript.
        procto_store_usertypedcommand(complete_cmd, tmpdevmap)

        'If the command typed is hostname then assign the Hostname and return back..
        If commands(1) = "host-name" Then
            ' Any command whose second token is host-name comes here, whatever its first token is.
            condto_assignhostname(tmpdevmap)
            Exit Sub
        ElseIf commands(0) = "routing-options" And commands(4) = "next-hop" Then
            staticroute_add(commands(3), commands(5))
            Exit Sub
        ElseIf commands(0) = "routing-options" And (commands(1) = "router-id" Or commands(1) = "autonomous-system") Then
            ' The token name itself ("router-id" or "autonomous-system") is the key that
            ' BGP_table_add switches on.
            BGP_table_add((commands(1)), commands(2))
            Exit Sub
        ElseIf commands(0) = "protocols" And commands(1) = "bgp" Then
            BGP_table_addneighborinfo()
            Exit Sub
        ElseIf commands(0) = "clear" And commands(1) = "bgp" Then
            procto_clearbgptable()
            Exit Sub
        ElseIf commands(6) = "address" Then
            ip_add(commands(1), commands(7))
            Exit Sub
        ElseIf commands(0) = "ping" Then
            condto_check_pingcommand()
            Exit Sub
        ElseIf commands(0) = "traceroute" Then
            condto_check_traceroutecommand()
            Exit Sub
        ElseIf commands(0) = "vlans" And (commands(2) = "vlan-id" Or commands(2) = "description" Or commands(2) = "l3-interface" Or commands(2) = "mac-table-aging-time" Or commands(2) = "primary-vlan" Or commands(2) = "vlan-range") Then
            procto_insert_vlandet()
            Exit Sub
        ElseIf commands(0) = "interfaces" And commands(2) <> "disable" Then
            ' Interface commands that did not match the address test land here unless their third
            ' token is disable; disable lines fall through to the int_det_mod branch further down.
            update_vlan_detailstable()
            Exit Sub
        ElseIf commands(0) = "poe" Then
            update_poetable()
            Exit Sub
        ElseIf commands(1) = "stp" Then
            update_stptable()
            Exit Sub
        ElseIf commands(1) = "vstp" Then
            update_vstptable()
            Exit Sub
        ElseIf commands(0) = "telnet" Then
            condto_check_telnetcommand()
            Exit Sub
        ElseIf commands(2) = "disable" Then
            ' Receives the whole joined line because int_det_mod splits it again by spaces.
            int_det_mod(complete_cmd)
        ElseIf commands(2) = "hold-time" Then
            ' Passes the full line, the "interfaces <name>" path and the hold-time keyword as
            ' three separate arguments.
            config_modify_exception_cmds(complete_cmd, ("interfaces " & commands(1)), ("hold-time"))
            Exit Sub
        ElseIf commands(4) = "export" Then
            ' Here commands(3) and commands(5) are the values on either side of the export
            ' keyword.
            add_export_policy(commands(3), commands(5))
            Exit Sub
        ElseIf commands(6) = "import" Then
            ' An import line records the policy and also registers commands(5) under group
            ' commands(3).
            add_import_policy(commands(5), commands(7))
            add_group_name(commands(3), commands(5))
            Exit Sub
        ElseIf commands(5) = "from" And commands(6) <> "" Then
            ' The two tokens after "from" become one condition string, e.g. commands(6)="protocol"
            ' and commands(7)="bgp" give "protocol bgp". The non-empty check skips a bare "from".
            add_from_match_cond(commands(2), commands(4), (commands(6) & " " & commands(7)))
            Exit Sub
        ElseIf commands(5) = "to" And commands(6) <> "" Then
            ' Joins the two tokens after "to" into one match string, in the same way as the from
            ' branch.
            add_to_match_cond(commands(2), commands(4), (commands(6) & " " & commands(7)))
            Exit Sub
        ElseIf commands(5) = "then" And commands(6) <> "" Then
            ' Only the single token after "then" is stored as the action.
            add_then_action(commands(2), commands(4), commands(6))
            Exit Sub
        ElseIf commands(4) = "neighbor" Then
            ' Reached only when none of the earlier branches matched a token at positions 5 or 6.
            add_group_name(commands(3), commands(5))
            Exit Sub
        ElseIf commands(2) = "area" And commands(4) = "interface" And commands(6) <> "neighbor" Then
            'Insert area numbers to the area table
            insert_area_number(Mid(commands(3), InStrRev(commands(3), ".") + 1))
            insert_ospf_interfaces(Mid(commands(3), InStrRev(commands(3), ".") + 1), commands(5))
            Exit Sub
        ElseIf commands(2) = "area" And commands(4) = "interface" And commands(6) = "neighbor" Then
            'Insert area numbers to the area table
            insert_area_number(Mid(commands(3), InStrRev(commands(3), ".") + 1))
            insert_ospf_interfaces(Mid(commands(3), InStrRev(commands(3), ".") + 1), commands(5))
            ' Same as the previous branch, but it also records the neighbor address in commands(7)
            ' for that area and interface.
            insert_ospf_neighbors(Mid(commands(3), InStrRev(commands(3), ".") + 1), commands(5), commands(7))
            Exit Sub
        ElseIf commands(2) = "area" And commands(4) = "stub" Then
            'Insert area numbers to the area table
            insert_area_number(Mid(commands(3), InStrRev(commands(3), ".") + 1))

            ' The flag passed is "T" when the sixth token is no-summaries and "S" otherwise.
            If commands(5) = "no-summaries" Then
                cmd_status = CreateStubArea(Mid(commands(3), InStrRev(commands(3), ".") + 1), "T")
            Else
                cmd_status = CreateStubArea(Mid(commands(3), InStrRev(commands(3), ".") + 1), "S")
            End If
            ' A non-empty cmd_status from CreateStubArea marks the command as rejected, and
            ' statementpathcheck is cleared.
            If cmd_status <> "" Then
                statementpathcheck = False
                Exit Sub
            End If
        ElseIf commands(2) = "area" And commands(4) = "virtual-link" Then
            'Insert area numbers to the area table
            insert_area_number(Mid(commands(3), InStrRev(commands(3), ".") + 1))
            ' The area for the link comes from the suffix of commands(8), and commands(6) is
            ' passed as the second argument.
            cmd_status = CreateVirtualLink(Mid(commands(8), InStrRev(commands(8), ".") + 1), commands(6))
            If cmd_status <> "" Then
                statementpathcheck = False
                Exit Sub
            End If

        ElseIf commands(5) = "ethernet-switching" Then
            ' This branch is tested last, so it only handles lines that no earlier pattern
            ' claimed.
            update_vlan_detailstable()
        End If

    End Sub

    ''' <summary>
    ''' Appends one transcript line to the shared strconsoleres1: a new line, then "user@" with the
    ''' device name, the prompt, and the command.
    ''' </summary>
    Private Sub procto_store_usertypedcommand(ByVal strconsoleres As String, ByVal tmpdevmap As String)

        Dim strconsoleresone As String

        ' The check runs before Trim, so a whitespace-only string is still logged, as a bare
        ' prompt.
        If strconsoleres = "" Then
            Exit Sub
        End If


        strconsoleres = VB.Trim(strconsoleres)

        strconsoleresone = "user@" & system_device & prompt & strconsoleres

        ' UCase makes the match case-insensitive, so "eui-64" also gets the token appended to the
        ' logged line.
        If UCase(tmpdevmap) = "EUI-64" Then
            strconsoleres1 = strconsoleres1 & vbNewLine & strconsoleresone & " " & tmpdevmap
        Else
            strconsoleres1 = strconsoleres1 & vbNewLine & strconsoleresone
        End If


    End Sub


    ''' <summary>
    ''' Splits on single spaces, which relies on procto_checkthecomandtyped joining tokens with
    ''' exactly one space. strarr(1) is the interface name and strarr(2) is the keyword.
    ''' </summary>
    Sub int_det_mod(ByVal complete_cmd As String)

        Dim strarr() As String
        Dim tmpdevnum As Integer
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader


        strarr = VB.Split(complete_cmd, " ")
        ' config_modified is set before the keyword is checked, so it is raised even when no
        ' update follows.
        config_modified = True

        'Get the device number of the current device.
        dbcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ' OleDb binds "?" placeholders by position, so each AddWithValue must follow the order of
        ' the placeholders in the SQL.
        dbcmd.Parameters.AddWithValue("?", system_device)
        dbreader = dbcmd.ExecuteReader()
        dbreader.Read()
        ' Only the first matching row is read, and its first column is taken as the device number.
        tmpdevnum = CInt(dbreader(0))
        dbreader.Close()

        If strarr(2) = "disable" Then
            'Update the Interface dealts table.


            dbcmd = New OleDbCommand("UPDATE interface_details_temp SET  int_status  = 0 where interface_name = ? and dev_num = " & tmpdevnum, con)
            ' The change is limited to the named interface on the current device. The integer
            ' dev_num is concatenated into the SQL, and only the name is sent as a parameter.
            dbcmd.Parameters.AddWithValue("?", strarr(1))
            dbcmd.ExecuteNonQuery()

        End If

    End Sub
    ''' <summary>
    ''' Adds a new hold-time row on every call, with no check for an existing one, taking the up
    ''' value from commands(4) and the down value from commands(6).
    ''' </summary>
    Private Sub update_interface_details_table(ByVal strinface As String)
        'This is a sub procedure to update the Interface table values.
        Dim temp_dev_num As Integer
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader
        'Get the device number of the current device.
        dbcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dbcmd.Parameters.AddWithValue("?", system_device)
        dbreader = dbcmd.ExecuteReader()
        dbreader.Read()
        temp_dev_num = CInt(dbreader(0))
        dbreader.Close()

        'Insert the hold-time milliseconds into the table..
        dbcmd = New OleDbCommand("Insert into interface_holdtime_temp(int_name,up_holdtime,down_holdtime,dev_num) values(?,?,?," & temp_dev_num & ")", con)
        ' If(x, "") passes an empty string when a value is Nothing. The three parameters fill
        ' int_name, up_holdtime and down_holdtime in that order.
        dbcmd.Parameters.AddWithValue("?", If(strinface, ""))
        dbcmd.Parameters.AddWithValue("?", If(commands(4), ""))
        dbcmd.Parameters.AddWithValue("?", If(commands(6), ""))
        dbcmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' If another device already holds the requested user-facing name, it rejects the change and
    ''' copies the config buffer file to two temp files. Otherwise it renames the entry that matches
    ''' user_device and refreshes the prompt.
    ''' </summary>
    Private Sub condto_assignhostname(ByVal tmpdevmap As String)

        'Sub routine to assign hostname
        'Checking the Hostname
        Dim p1 As Integer
        Dim file_data As String
        Dim filepath As String
        Dim filereader As StreamReader
        Dim filepath1 As String
        Dim writerfile As StreamWriter
        Dim filepath2 As String
        Dim filereader1 As StreamWriter

        ' Only rows 0 to 2 of user_System_devices_map are checked. Column 1 holds the user-facing
        ' name and column 0 the device it belongs to.
        For p1 = 0 To 2
            If user_System_devices_map(p1, 1) = tmpdevmap And user_System_devices_map(p1, 0) <> system_device Then
                'Clear the command statement, since there is no change;
                cmd_status = "Hostname already assigned"
                ' file_data is reset so the copies hold only the buffer's contents.
                file_data = ""

                filepath = gstrpath & "\jconfig_buf.jcf"
                If System.IO.File.Exists(filepath) Then
                    filereader = New StreamReader(filepath)
                    While filereader.Peek <> -1
                        ' A CR LF is added after every line read, so the copies always end with a
                        ' line break.
                        file_data = file_data & filereader.ReadLine() & Chr(13) & Chr(10)
                    End While
                    filereader.Close()
                End If


                filepath1 = gstrpath & "\jconfig_tmp.jcf"
                ' The test is on the buffer file, not the target, so the temp files are written,
                ' and overwritten, only when the buffer exists.
                If System.IO.File.Exists(filepath) Then
                    writerfile = New StreamWriter(filepath1)
                    writerfile.Write(file_data)
                    writerfile.Close()
                End If

                filepath2 = gstrpath & "\jconfig_tmp1.jcf"
                If System.IO.File.Exists(filepath) Then
                    filereader1 = New StreamWriter(filepath2)
                    filereader1.Write(file_data)
                    filereader1.Close()
                End If

                'Clear the path index
                statementpathcheck = False
                ' Exit Sub stops the rename loop from running once the name has been rejected.
                Exit Sub
            End If
        Next
        For p1 = 0 To 2
            ' Finds the entry that currently carries user_device and gives it the new name.
            If user_System_devices_map(p1, 1) = user_device Then
                user_System_devices_map(p1, 1) = tmpdevmap
                user_device = user_System_devices_map(p1, 1)
                ' During a telnet session the name is updated, but user_host and cli_prompt are
                ' left as they are.
                If telnet_session Then
                    Exit For
                End If
                user_host = "user@" & user_device
                cli_prompt = user_host & prompt
                ' Stops after the first match, so at most one entry is renamed.
                Exit Sub
            End If
        Next
    End Sub
    Sub staticroute_add(ByVal dest_ip As String, ByVal nexthop_ip As String)

        Dim strarr() As String
        Dim tmpdestmask As String
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader
        strarr = VB.Split(dest_ip, "/")

        Dim tmpdevnum As Integer
        dest_ip = strarr(0)
        tmpdestmask = strarr(1)

        'Get the device number of the current device.
        dbcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dbcmd.Parameters.AddWithValue("?", system_device)
        dbreader = dbcmd.ExecuteReader()

        dbreader.Read()
        ' The column is read by name here, while the other handlers read index 0; both give
        ' dev_num.
        tmpdevnum = dbreader!dev_num
        dbreader.Close()

        config_modified = True

        ' A new row is inserted on every call, so repeating the same route stores a duplicate row.
        dbcmd = New OleDbCommand("INSERT INTO static_routes_temp (dest_ip,dest_mask,nexthop_ip,dev_num) VALUES (?,?,?," & tmpdevnum & ")", con)
        dbcmd.Parameters.AddWithValue("?", dest_ip)
        dbcmd.Parameters.AddWithValue("?", tmpdestmask)
        dbcmd.Parameters.AddWithValue("?", If(nexthop_ip, ""))
        dbcmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Upserts one BGP field per device: it updates the existing row if there is one, otherwise it
    ''' inserts a row holding only that field. Example: router-id on a fresh device inserts a row,
    ''' and a later autonomous-system 65000 updates as_number on that same row. Any other tmpstr
    ''' does nothing.
    ''' </summary>
    Private Sub BGP_table_add(ByVal tmpstr As String, ByVal tmpstrvalue As String)
        'Insert into the table if BGP commands are executed
        Dim temp_dev_num As Integer
        Dim dbcmd_local As OleDbCommand
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader

        'Get the device number of the current device.
        dbcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dbcmd.Parameters.AddWithValue("?", system_device)
        dbreader = dbcmd.ExecuteReader()
        dbreader.Read()
        temp_dev_num = CInt(dbreader(0))
        dbreader.Close()

        dbcmd = New OleDbCommand("select * from BGP_details_temp where dev_num=" & temp_dev_num, con)
        dbreader = dbcmd.ExecuteReader()
        ' HasRows alone decides between update and insert; the row that is read is not used.
        If dbreader.HasRows Then
            dbreader.Read()
            If tmpstr = "router-id" Then
                dbcmd_local = New OleDbCommand("update BGP_details_temp set router_id=? where dev_num=" & temp_dev_num, con)
                dbcmd_local.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                dbcmd_local.ExecuteNonQuery()
            ElseIf tmpstr = "autonomous-system" Then
                dbcmd_local = New OleDbCommand("update BGP_details_temp set as_number=? where dev_num=" & temp_dev_num, con)
                dbcmd_local.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                dbcmd_local.ExecuteNonQuery()
            End If
        Else
            If tmpstr = "router-id" Then
                dbcmd_local = New OleDbCommand("insert into BGP_details_temp(router_id,dev_num) values(?," & temp_dev_num & ")", con)
                dbcmd_local.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                dbcmd_local.ExecuteNonQuery()
            ElseIf tmpstr = "autonomous-system" Then
                dbcmd_local = New OleDbCommand("insert into BGP_details_temp(as_number,dev_num) values(?," & temp_dev_num & ")", con)
                dbcmd_local.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                dbcmd_local.ExecuteNonQuery()
            End If
        End If

        ' The reader is closed only after the write commands have run.
        dbreader.Close()

    End Sub
    ''' <summary>
    ''' Handles "protocols bgp group ..." lines, and only once this device has a BGP_details_temp
    ''' row with a non-zero as_number. It branches on commands(4): type, peer-as, neighbor (with or
    ''' without peer-as) and hold-time.
    ''' </summary>
    Private Sub BGP_table_addneighborinfo()
        'Insert into the neighbor table if BGP neighbor commands are executed
        Dim temp_dev_num As Integer
        Dim local_asnum As Long
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader


        'Get the device number of the current device.
        dbcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dbcmd.Parameters.AddWithValue("?", system_device)
        dbreader = dbcmd.ExecuteReader()
        dbreader.Read()
        temp_dev_num = CInt(dbreader(0))
        dbreader.Close()

        dbcmd = New OleDbCommand("select * from BGP_details_temp where dev_num=" & temp_dev_num & " and as_number<>0", con)
        dbreader = dbcmd.ExecuteReader()
        If dbreader.HasRows Then
            dbreader.Read()
            ' The first column of the matched row is what gets passed on to
            ' insert_peerasto_bgptable.
            local_asnum = dbreader(0)

            ' Example: "protocols bgp group ext type external" gives group "ext" in commands(3)
            ' and type "external" in commands(5).
            If commands(2) = "group" And (commands(4) = "type") Then
                ' Upsert by group name: it inserts when the group has no row yet, and otherwise
                ' updates type_name on every row of that group.
                If checkfor_groupnameexists(commands(3), temp_dev_num) <> True Then
                    dbcmd = New OleDbCommand("insert into BGP_negdetails_temp(group_name,type_name,dev_num) values(?,?," & temp_dev_num & ")", con)
                    dbcmd.Parameters.AddWithValue("?", If(commands(3), ""))
                    dbcmd.Parameters.AddWithValue("?", If(commands(5), ""))
                    dbcmd.ExecuteNonQuery()
                Else
                    dbcmd = New OleDbCommand("update BGP_negdetails_temp set type_name=? where group_name=? and dev_num=" & temp_dev_num, con)
                    dbcmd.Parameters.AddWithValue("?", If(commands(5), ""))
                    dbcmd.Parameters.AddWithValue("?", If(commands(3), ""))
                    dbcmd.ExecuteNonQuery()
                End If
            ElseIf commands(2) = "group" And (commands(4) = "peer-as") Then
                'Insert into the negigbour table..
                insert_peerasto_bgptable(local_asnum)
            ElseIf commands(2) = "group" And (commands(4) = "neighbor") And commands(6) = "" Then
                ' Neighbor lines always insert, so a group can have several rows, one per
                ' neighbor. Later type or hold-time updates change all of them.
                dbcmd = New OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_address,dev_num) values(?,?," & temp_dev_num & ")", con)
                dbcmd.Parameters.AddWithValue("?", If(commands(3), ""))
                dbcmd.Parameters.AddWithValue("?", If(commands(5), ""))
                dbcmd.ExecuteNonQuery()
            ElseIf commands(2) = "group" And (commands(4) = "hold-time") Then
                'insert the hold time value in the BGP neighbour detail.
                If checkfor_groupnameexists(commands(3), temp_dev_num) <> True Then
                    dbcmd = New OleDbCommand("insert into BGP_negdetails_temp(group_name,hold_time,dev_num) values(?,?," & temp_dev_num & ")", con)
                    dbcmd.Parameters.AddWithValue("?", If(commands(3), ""))
                    dbcmd.Parameters.AddWithValue("?", If(commands(5), ""))
                    dbcmd.ExecuteNonQuery()
                Else
                    dbcmd = New OleDbCommand("update BGP_negdetails_temp set hold_time=? where group_name=? and dev_num=" & temp_dev_num, con)
                    dbcmd.Parameters.AddWithValue("?", If(commands(5), ""))
                    dbcmd.Parameters.AddWithValue("?", If(commands(3), ""))
                    dbcmd.ExecuteNonQuery()
                End If
            ElseIf commands(2) = "group" And (commands(4) = "neighbor") And (commands(6) = "peer-as") Then
                ' The neighbor-with-peer-as form stores the address and that neighbor's AS
                ' together in a single new row.
                dbcmd = New OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_address,peer_as,dev_num) values(?,?,?," & temp_dev_num & ")", con)
                dbcmd.Parameters.AddWithValue("?", If(commands(3), ""))
                dbcmd.Parameters.AddWithValue("?", If(commands(5), ""))
                dbcmd.Parameters.AddWithValue("?", If(commands(7), ""))
                dbcmd.ExecuteNonQuery()
            End If
        Else
            ' Without a local AS, only lines with a fifth token get the error text; shorter lines
            ' are ignored without any message.
            If commands(4) <> "" Then
                cmd_status = "Configure local autonomous system (AS) number of the router"
                dbreader.Close()
                Exit Sub
            End If
        End If
        dbreader.Close()


    End Sub
    ''' <summary>
    ''' Returns True when at least one row exists for the group on the given device; the result
    ''' depends only on HasRows.
    ''' </summary>
    Private Function checkfor_groupnameexists(ByVal tmpgrpname As String, ByVal dev_num As Integer) As Boolean
        'Return a boolean value to check if a group name already exists in the BGP table..
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader

        dbcmd = New OleDbCommand("select * from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name=?", con)
        dbcmd.Parameters.AddWithValue("?", If(tmpgrpname, ""))
        dbreader = dbcmd.ExecuteReader()
        If dbreader.HasRows Then
            dbreader.Read()
            checkfor_groupnameexists = True
        Else
            checkfor_groupnameexists = False
        End If
        dbreader.Close()
    End Function

    Private Sub insert_peerasto_bgptable(ByVal local_asnum As Long)
        'Insert into the BGP  table if BGP neighbor commands are executed
        Dim temp_dev_num As Integer
        Dim dbcmd_local As OleDbCommand
        Dim peer_as_num As Integer
        Dim tmptypename As String
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader

        'Get the device number of the current device.
        dbcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dbcmd.Parameters.AddWithValue("?", system_device)
        dbreader = dbcmd.ExecuteReader()
        dbreader.Read()
        temp_dev_num = CInt(dbreader(0))
        dbreader.Close()

        tmptypename = functo_ret_typename(temp_dev_num)

        'Get the peer as number for insertion
        peer_as_num = CInt(commands(5))

        ' Upsert by group: it inserts a row with peer_as for a new group, and otherwise sets
        ' peer_as on every row of the group.
        If checkfor_groupnameexists(commands(3), temp_dev_num) <> True Then
            dbcmd_local = New OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_as,dev_num) values(?,?," & temp_dev_num & ")", con)
            dbcmd_local.Parameters.AddWithValue("?", If(commands(3), ""))
            dbcmd_local.Parameters.AddWithValue("?", commands(5))
            dbcmd_local.ExecuteNonQuery()
        Else
            dbcmd_local = New OleDbCommand("update BGP_negdetails_temp set peer_as=? where group_name=? and dev_num=" & temp_dev_num, con)
            dbcmd_local.Parameters.AddWithValue("?", commands(5))
            dbcmd_local.Parameters.AddWithValue("?", If(commands(3), ""))
            dbcmd_local.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' "clear bgp table" removes this device's rows from both BGP_details tables, and "clear bgp
    ''' neighbor" removes its rows from both neighbor tables. Any other third token changes nothing.
    ''' </summary>
    Private Sub procto_clearbgptable()
        'Clear the bgp table
        Dim temp_dev_num As Integer
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader

        'Get the device number of the current device.
        dbcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dbcmd.Parameters.AddWithValue("?", system_device)
        dbreader = dbcmd.ExecuteReader()
        dbreader.Read()
        temp_dev_num = CInt(dbreader(0))
        dbreader.Close()

        If commands(2) = "table" Then
            dbcmd = New OleDbCommand("delete * from BGP_details_temp where dev_num=" & temp_dev_num, con)
            dbcmd.ExecuteNonQuery()
            dbcmd = New OleDbCommand("delete * from BGP_details_pmt where dev_num=" & temp_dev_num, con)
            dbcmd.ExecuteNonQuery()
        ElseIf commands(2) = "neighbor" Then
            dbcmd = New OleDbCommand("delete * from BGP_negdetails_pmt where dev_num=" & temp_dev_num, con)
            dbcmd.ExecuteNonQuery()
            dbcmd = New OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & temp_dev_num, con)
            dbcmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Returns the type_name of the first row for group commands(3) on the device. It returns ""
    ''' when there is no row or when the value is DBNull.
    ''' </summary>
    Private Function functo_ret_typename(ByVal dev_num As Integer) As String
        'Sub routine to check if the BGP neighbour table has a group name space 
        ' If no neighbour grp name found form the peers add command, return the parent peer di..
        Dim dbreaderone As OleDbDataReader
        Dim dbcmdone As OleDbCommand

        dbcmdone = New OleDbCommand(("select type_name from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name=?"), con)
        dbcmdone.Parameters.AddWithValue("?", If(commands(3), ""))
        dbreaderone = dbcmdone.ExecuteReader()
        If dbreaderone.HasRows Then
            dbreaderone.Read()
            functo_ret_typename = If(IsDBNull(dbreaderone(0)), "", CStr(dbreaderone(0)))
        Else
            functo_ret_typename = ""
        End If
        dbreaderone.Close()

    End Function

    ''' <summary>
    ''' Assigns an address to an interface after checking for duplicates. It then writes the address
    ''' to the interface's own row and to every row whose next-hop fields point at this interface,
    ''' so both ends of a link hold the same address.
    ''' </summary>
    Sub ip_add(ByVal interf_name As String, ByVal ip_add As String)
        Dim strarr() As String
        Dim tmpinterface_ip As String
        Dim tmpinterface_mask As String
        Dim tmpdevnum As Integer
        Dim dbcmdone As OleDbCommand
        Dim dbreaderone As OleDbDataReader
        Dim dbcmd As OleDbCommand
        Dim dbreader As OleDbDataReader
        strarr = VB.Split(ip_add, "/")

        tmpinterface_ip = strarr(0)
        tmpinterface_mask = strarr(1)

        'Get the device number of the current device.
        dbcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dbcmd.Parameters.AddWithValue("?", system_device)
        dbreader = dbcmd.ExecuteReader()
        dbreader.Read()
        tmpdevnum = CInt(dbreader(0))
        dbreader.Close()


        dbcmdone = New OleDbCommand("select * from interface_details_temp where interface_ip = ? and (interface_name <> ? or dev_num <> " & tmpdevnum & ") ", con)
        dbcmdone.Parameters.AddWithValue("?", tmpinterface_ip)
        dbcmdone.Parameters.AddWithValue("?", If(interf_name, ""))
        dbreaderone = dbcmdone.ExecuteReader()
        If dbreaderone.HasRows Then
            dbreaderone.Read()
            cmd_status = "This Address has already been assigned,please Choose another address"
            dbreaderone.Close()
            Exit Sub
        End If
        dbreaderone.Close()

        'Update the Interface table with the Ip address for the interface of the current device..
        config_modified = True
        ' config_modified is raised only after the duplicate check has passed.
        dbcmd = New OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ? ,interface_mask  = ? where interface_name = ? and dev_num = " & tmpdevnum, con)
        dbcmd.Parameters.AddWithValue("?", tmpinterface_ip)
        dbcmd.Parameters.AddWithValue("?", tmpinterface_mask)
        dbcmd.Parameters.AddWithValue("?", If(interf_name, ""))
        dbcmd.ExecuteNonQuery()

        'Update the Interface table with the Ip address
        dbcmd = New OleDbCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ,next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", con)
        ' The far-end rows are matched by the device's name in next_dev, not by dev_num.
        dbcmd.Parameters.AddWithValue("?", tmpinterface_ip)
        dbcmd.Parameters.AddWithValue("?", tmpinterface_mask)
        dbcmd.Parameters.AddWithValue("?", If(interf_name, ""))
        dbcmd.Parameters.AddWithValue("?", If(system_device, ""))
        dbcmd.ExecuteNonQuery()

        'Update the Vlan details table with the Ip addresses corresponding to the Vlans and Trunk port configuration
        If commands(1) = "vlan" Then
            ' For vlan interfaces, the VLAN details table is refreshed after the address is
            ' written.
            updatevlan_dettable()
        End If

    End Sub
    ''' <summary>
    ''' Resolves the destination either from a host name, when ping_host is set, or from a literal
    ''' address in commands(1), and tests it with route_ping. Failure only sets an error text;
    ''' success starts the timed ping display.
    ''' </summary>
    Private Sub condto_check_pingcommand()
        'Sub routine to check if the ping command is typed,and if there is loopback ip of a router pinged fro the other router,use a loop condition to check

        Dim dbreaderone As OleDbDataReader
        Dim dbcmdone As OleDbCommand
        Dim user_dev_name As String
        Dim device_cnt As Integer
        Dim p1 As Integer
        Dim p10 As Integer
        Dim pingroutecheck As Boolean

        ping_res_display = False
        pingroutecheck = False

        ' des_ip is cleared first, so when a host name cannot be resolved the error message shows
        ' the typed name instead.
        des_ip = ""
        If ping_host = True Then
            'Check if host name is entered instead of the details
            user_dev_name = ""
            Dim tmp_devarr() As String
            'Get Devices count..
            dbcmdone = New OleDbCommand("select count(dev_name) from dev_names", con)
            dbreaderone = dbcmdone.ExecuteReader()
            device_cnt = 0
            If dbreaderone.HasRows Then
                dbreaderone.Read()
                ' device_cnt bounds the scan below, so the map must have at least as many rows as
                ' dev_names has entries.
                device_cnt = dbreaderone(0)
            End If
            dbreaderone.Close()
            For p1 = 0 To device_cnt - 1
                If user_System_devices_map(p1, 1) = commands(1) Then
                    user_dev_name = user_System_devices_map(p1, 0)
                    Exit For
                End If
            Next
            If user_dev_name <> "" Then
                tmp_devarr = find_host_ips(user_dev_name)
                ' The loop starts at index 1, so element 0 of the returned array is never tried.
                ' If the array has only that element, nothing is pinged and the result is failure.
                For p10 = 1 To UBound(tmp_devarr)
                    des_ip = (tmp_devarr(p10))
                    ' route_ping takes no argument, so des_ip is set before each call. The first
                    ' address that succeeds ends the search.
                    pingroutecheck = route_ping()
                    If pingroutecheck = True Then
                        Exit For
                    End If
                Next
            End If
        Else
            des_ip = commands(1)
            pingroutecheck = route_ping()
        End If


        If pingroutecheck = False Then
            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbNewLine & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & vbNewLine & "% Destination unreachable; gateway or host down"
            End If
            Exit Sub
        End If
        ' The save, load and diagram buttons are disabled here, and nothing in this method enables
        ' them again.
        cmdsaveconf.Enabled = False
        cmdloadconfig.Enabled = False
        cmdnetwdgm.Enabled = False
        cmd_status = "PING " & des_ip & ":  56 data bytes"
        ' tel_dot_num is reset to 1 and ping_res_display is raised before tmrPingDisplay starts
        ' showing the reply lines.
        tel_dot_num = 1
        ping_res_display = True
        tmrPingDisplay.Enabled = True
    End Sub

End Class
