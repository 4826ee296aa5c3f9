' Each routine here builds one brace-nested text block of switch configuration and writes it to
' config_stmt.txt in the application path. The policy, routing-options and BGP routines read
' per-device rows from temp tables over the shared Connection, filtered by the number that
' function_toretdevicenumber returns for system_device. The PoE, STP and VLAN routines instead
' format tokens already held in the shared commands array. Every routine opens the file in Output
' mode, so the file keeps only the block from the most recent call. Nesting is shown by five extra
' spaces per level, and lines are joined with CR LF.
Imports System.Data.OleDb
Imports System.Timers

Partial Module modsim

    ''' <summary>
    ''' Makes one Policy-statement block for each from_matchconditions_temp row of the device.
    ''' Column 1 is the policy name, column 2 the term and column 3 the protocol. The then block
    ''' comes from then_actions_temp rows with the same policy name, and all blocks are wrapped in
    ''' one policy-options block.
    ''' </summary>
    Private Sub store_policystatement_tofile()
        Dim fileNumber As Integer = FreeFile()
        Dim config_str As String = ""
        Dim tempstr As String = ""

        Dim config_cmd As OleDbCommand
        Dim config_rs2, config_rs3 As OleDbDataReader

        Dim device_num As Integer

        device_num = function_toretdevicenumber(system_device)

        config_cmd = New OleDbCommand("select * from from_matchconditions_temp where dev_num=" & device_num, Connection)
        config_rs2 = config_cmd.ExecuteReader

        Do While config_rs2.Read
            ' OleDb binds "?" placeholders by position, so the "@policy_name" name is only a
            ' label. Reassigning config_cmd does not disturb the outer reader, which was already
            ' executed.
            config_cmd = New OleDbCommand("select * from then_actions_temp where dev_num=" & device_num & " and policy_name=?", Connection)
            config_cmd.Parameters.AddWithValue("@policy_name", config_rs2.Item(1))
            config_rs3 = config_cmd.ExecuteReader
            tempstr = ""

            If config_rs3.HasRows = True Then
                ' Only the first matching action row is read, and its column 3 becomes the single
                ' line inside then.
                config_rs3.Read()
                ' tempstr is cleared for each policy, so a policy without a then-action gets no
                ' then block.
                tempstr = Space(20) & "then{" & Chr(13) & Chr(10) & Space(25) & config_rs3.Item(3) & Chr(13) & Chr(10) & Space(20) & "}"

            End If
            config_rs3.Close()


            ' For a row with policy P1, term T1 and protocol bgp, plus an action accept, this
            ' appends "Policy-statement P1{", "term T1{", "from{", "protocol bgp", "}", the then
            ' block, and two closing braces. When tempstr is empty, the CR LF on both sides of it
            ' still leaves a blank line in its place.
            config_str = config_str & Chr(13) & Chr(10) & Space(10) & "Policy-statement " & config_rs2.Item(1) & "{" & Chr(13) & Chr(10) & Space(15) & "term " _
            & config_rs2.Item(2) & "{" & Chr(13) & Chr(10) & Space(20) & "from{" & Chr(13) & Chr(10) & Space(25) & "protocol " & config_rs2.Item(3) & Chr(13) & Chr(10) & Space(20) & "}" _
            & Chr(13) & Chr(10) & tempstr & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(10) & "}"

        Loop
        config_rs2.Close()

        ' If the device has no match-condition rows, the file gets only the policy-options header,
        ' a blank line and the closing brace.
        config_str = Space(5) & "policy-options {" & Chr(13) & Chr(10) & config_str & Chr(13) & Chr(10) & Space(5) & "}"

        ' Output mode truncates config_stmt.txt, so any block saved earlier by another routine is
        ' replaced.
        FileOpen(fileNumber, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(fileNumber, config_str)
        FileClose(fileNumber)
    End Sub
    ''' <summary>
    ''' Writes a routing-options block from the first BGP_details_temp row of the device. Column 0
    ''' is taken as the AS number, and column 1 as the router id, where "UA" stands for no router id
    ''' set.
    ''' </summary>
    Private Sub save_routingoption_asnumtofile()
        Dim fileNumber As Integer = FreeFile()
        Dim config_str As String = ""
        Dim asnum As Integer
        Dim config_cmd As OleDbCommand
        Dim config_rs4 As OleDbDataReader
        Dim device_num As Integer


        Dim routerid As String = ""

        device_num = function_toretdevicenumber(system_device)

        config_cmd = New OleDbCommand("select * from BGP_details_temp where dev_num=" & device_num, Connection)
        config_rs4 = config_cmd.ExecuteReader

        If config_rs4.HasRows = True Then
            config_rs4.Read()
            asnum = config_rs4.Item(0)
            routerid = config_rs4.Item(1)

        End If
        config_rs4.Close()

        If asnum <> 0 And routerid = "UA" Then
            config_str = Space(5) & "routing-options{" & Chr(13) & Chr(10) & Space(10) & "autonomous-system " & asnum & Chr(13) & Chr(10) & Space(5) & "}"
        ElseIf asnum <> 0 And routerid <> "UA" Then
            config_str = Space(5) & "routing-options{" & Chr(13) & Chr(10) & Space(10) & "autonomous-system " & asnum & Chr(13) & Chr(10) & Space(10) & "router-id " & routerid _
                & Chr(13) & Chr(10) & Space(5) & "}"
        ElseIf asnum = 0 And routerid <> "UA" Then
            config_str = Space(5) & "routing-options{" & Chr(13) & Chr(10) & Space(10) & "router-id " & routerid & Chr(13) & Chr(10) & Space(5) & "}"

        End If

        FileOpen(fileNumber, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(fileNumber, config_str)
        FileClose(fileNumber)
    End Sub
    ''' <summary>
    ''' Builds a protocols/bgp block with one group block per distinct group and type pair of the
    ''' device. Each group lists its peers from BGP_negdetails_temp, and the peer-as line is placed
    ''' according to how the AS numbers run from row to row.
    ''' </summary>
    Private Sub save_bgptabledettofile() 'Added
        Dim fileNumber As Integer = FreeFile()
        Dim config_str As String = ""
        Dim tempstr As String = ""

        Dim asnum As Long

        Dim config_rs5, config_rs6 As OleDbDataReader
        Dim device_num As Integer
        Dim config_cmd As OleDbCommand

        'Variable for storing BGP table entries
        Dim neighbouradd As String = ""
        Dim groupname As String = ""
        Dim typename As String = ""
        Dim mygroupname As String = ""


        device_num = function_toretdevicenumber(system_device)

        config_str = Space(5) & "protocols{" & Chr(13) & Chr(10) & Space(10) & "bgp{"


        ' Rows whose group_name or type_name is the "UA" placeholder are skipped. DISTINCT covers
        ' both columns, so a group stored with two type names yields two group blocks. The inner
        ' query filters only on group name, so each of those blocks lists the same peers.
        config_cmd = New OleDbCommand("select distinct group_name,type_name from BGP_negdetails_temp where dev_num=" & device_num & " and group_name<>'UA' and type_name<>'UA'", Connection)
        config_rs5 = config_cmd.ExecuteReader

        Do While config_rs5.Read

            config_str = config_str & Chr(13) & Chr(10) & Space(15) & "group " & config_rs5.Item(0) & "{" & Chr(13) & Chr(10) & Space(20) & "type " & config_rs5.Item(1)

            ' Only the peers of this group are listed.
            asnum = 0
            ' The group name is bound positionally through "?", as with the policy lookup above.
            config_cmd = New OleDbCommand("select peer_address,peer_as from BGP_negdetails_temp where dev_num=" & device_num & " and group_name=?", Connection)
            config_cmd.Parameters.AddWithValue("@group_name", config_rs5.Item(0).ToString())
            config_rs6 = config_cmd.ExecuteReader

            Do While config_rs6.Read
                ' asnum is reset for each group, so it holds the AS of the previous peer row of
                ' this group. For peers with AS 100, 100 and 200 this gives "peer-as 100" plus
                ' "neighbor a", then a bare "neighbor b", then "neighbor c { peer-as 200 }".
                If asnum = 0 Then
                    config_str = config_str & Chr(13) & Chr(10) & Space(20) & "peer-as " & config_rs6.Item(1) & Chr(13) & Chr(10) & Space(20) & "neighbor " & config_rs6.Item(0)

                ElseIf asnum <> 0 Then
                    If config_rs6.Item(1) = asnum Then
                        config_str = config_str & Chr(13) & Chr(10) & Space(20) & "neighbor " & config_rs6.Item(0)

                    Else
                        config_str = config_str & Chr(13) & Chr(10) & Space(20) & "neighbor " & config_rs6.Item(0) & " {" & Chr(13) & Chr(10) & Space(25) & "peer-as " & config_rs6.Item(1) & Chr(13) & Chr(10) & Space(20) & "}"
                    End If
                End If
                ' asnum is remembered after every peer row. A peer whose AS is 0 sends the next
                ' row back to the first-row branch, which writes a group-level peer-as line again.
                asnum = config_rs6.Item(1)
            Loop
            config_rs6.Close()

            ' This brace closes the group block opened before the peer loop.
            config_str = config_str & Chr(13) & Chr(10) & Space(15) & "}"
        Loop
        config_rs5.Close()

        ' The file receives this closing brace at five spaces after the last group.
        config_str = config_str & Chr(13) & Chr(10) & Space(5) & "}"

        FileOpen(fileNumber, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(fileNumber, config_str)
        FileClose(fileNumber)
    End Sub
    ''' <summary>
    ''' Writes a poe block from the tokens in commands. commands(1) picks the statement and
    ''' commands(2) holds its value or the interface name. For interfaces, commands(3) names the
    ''' option and commands(4) gives its value. For example, guard-band 15 gives "poe {",
    ''' "guard-band = 15", "}".
    ''' </summary>
    Private Sub save_poedetailsto_conffile()
        Dim fileNumber As Integer = FreeFile()
        Dim config_str As String
        Dim device_num As Integer

        device_num = function_toretdevicenumber(system_device)

        config_str = Space(5) & "poe {" & Chr(13) & Chr(10)
        If commands(1) = "guard-band" Then

            ' The module-level guard_band is updated along with the file. The management branch
            ' does the same for poemanage.
            guard_band = commands(2)
            config_str = config_str & Space(10) & "guard-band = " & commands(2) & Chr(13) & Chr(10) & Space(5) & "}"

        ElseIf commands(1) = "management" Then
            poemanage = commands(2)

            config_str = config_str & Space(10) & "management = " & commands(2) & Chr(13) & Chr(10) & Space(5) & "}"

        ElseIf commands(1) = "interface" And commands(2) = "all" Then
            ' The "all" branch and the named-interface branch below build the same layout. Only
            ' the header differs: the literal "all{" here, and commands(2) followed by "{" below.
            If commands(3) = "maximum-power" Then
                config_str = config_str & Space(10) & "interface all{" & Chr(13) & Chr(10) & Space(15) & "maximum-power = " & commands(4) & Chr(13) & Chr(10) & Space(10) & "}" _
                    & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(3) = "priority" Then
                config_str = config_str & Space(10) & "interface all{" & Chr(13) & Chr(10) & Space(15) & "priority = " & commands(4) & Chr(13) & Chr(10) & Space(10) & "}" _
                    & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(3) = "disable" Then
                ' For disable, the option token itself is written, giving "int_status = disable".
                ' An unrecognised option leaves config_str with only the "poe {" line.
                config_str = config_str & Space(10) & "interface all{" & Chr(13) & Chr(10) & Space(15) & "int_status = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" _
                    & Chr(13) & Chr(10) & Space(5) & "}"

            End If

        ElseIf commands(1) = "interface" And commands(2) <> "all" Then
            If commands(3) = "maximum-power" Then
                config_str = config_str & Space(10) & "interface " & commands(2) & "{" & Chr(13) & Chr(10) & Space(15) & "maximum-power = " & commands(4) & Chr(13) & Chr(10) & Space(10) & "}" _
                    & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(3) = "priority" Then
                config_str = config_str & Space(10) & "interface " & commands(2) & "{" & Chr(13) & Chr(10) & Space(15) & "priority = " & commands(4) & Chr(13) & Chr(10) & Space(10) & "}" _
                    & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(3) = "disable" Then
                config_str = config_str & Space(10) & "interface " & commands(2) & "{" & Chr(13) & Chr(10) & Space(15) & "int_status = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" _
                    & Chr(13) & Chr(10) & Space(5) & "}"

            End If

        End If


        FileOpen(fileNumber, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(fileNumber, config_str)
        FileClose(fileNumber)
    End Sub
    ''' <summary>
    ''' Writes a protocols/stp block. commands(2) picks the setting and commands(3) holds its value
    ''' or an interface name. Interface options are in commands(4), with mode and priority taking
    ''' commands(5) as their value. For example, hello-time 2 gives "protocols {", "stp {",
    ''' "hello-time = 2", then two closing braces.
    ''' </summary>
    Private Sub save_stptable_dettoconffile()
        Dim fileNumber As Integer = FreeFile()
        Dim config_str As String
        Dim device_num As Integer

        device_num = function_toretdevicenumber(system_device)
        config_str = Space(5) & "protocols {" & Chr(13) & Chr(10) & Space(10) & "stp {" & Chr(13) & Chr(10)

        If commands(2) = "bridge-priority" Then
            config_str = config_str & Space(15) & "bridge-priority = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
        ElseIf commands(2) = "forward-delay" Then
            config_str = config_str & Space(15) & "forward-delay = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
        ElseIf commands(2) = "hello-time" Then
            config_str = config_str & Space(15) & "hello-time = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
        ElseIf commands(2) = "max-age" Then
            config_str = config_str & Space(15) & "max-age = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
        ElseIf commands(2) = "disable" Then
            ' The value written is the token "disable" itself, and this line starts with one extra
            ' space, giving 16 in all.
            config_str = config_str & Space(15) & " stp-status = " & commands(2) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"

        ElseIf commands(2) = "interface" And commands(3) <> "all" Then
            ' edge and no-root-port are flags, so they are written with a trailing semicolon and
            ' no value. Any other option leaves only the two opening lines.
            If commands(4) = "edge" Then
                config_str = config_str & Space(15) & "interface " & commands(3) & "{" & Chr(13) & Chr(10) & Space(20) & "edge;" & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(4) = "no-root-port" Then
                config_str = config_str & Space(15) & "interface " & commands(3) & "{" & Chr(13) & Chr(10) & Space(20) & "no-root-port;" & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(10) _
                      & "}" & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(4) = "mode" Then
                config_str = config_str & Space(15) & "interface " & commands(3) & "{" & Chr(13) & Chr(10) & Space(20) & "mode = " & commands(5) & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(4) = "priority" Then
                config_str = config_str & Space(15) & "interface " & commands(3) & "{" & Chr(13) & Chr(10) & Space(20) & "priority = " & commands(5) & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"

            End If

        ElseIf commands(2) = "interface" And commands(3) = "all" Then
            If commands(4) = "edge" Then
                config_str = config_str & Space(15) & "interface all{" & Chr(13) & Chr(10) & Space(20) & "edge;" & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(4) = "no-root-port" Then
                config_str = config_str & Space(15) & "interface all{" & Chr(13) & Chr(10) & Space(20) & "no-root-port;" & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) _
                    & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(4) = "mode" Then
                config_str = config_str & Space(15) & "interface all{" & Chr(13) & Chr(10) & Space(20) & "mode = " & commands(5) & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
            ElseIf commands(4) = "priority" Then
                config_str = config_str & Space(15) & "interface all{" & Chr(13) & Chr(10) & Space(20) & "priority = " & commands(5) & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"

            End If

        End If

        FileOpen(fileNumber, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(fileNumber, config_str)
        FileClose(fileNumber)
    End Sub
    ''' <summary>
    ''' Writes a vlans block for the VLAN named in commands(1), with commands(2) as the property and
    ''' commands(3) as its value. For example, v10 vlan-id 10 gives "vlans {", "v10{", "vlan-id =
    ''' 10", "}", "}". An empty name or an unlisted property writes only the "vlans {" line.
    ''' </summary>
    Private Sub proctosave_vlandet_tofile() 'Added
        Dim fileNumber As Integer = FreeFile()
        Dim config_str As String = ""
        Dim device_num As Integer

        device_num = function_toretdevicenumber(system_device)

        config_str = Space(5) & "vlans {" & Chr(13) & Chr(10)

        If commands(1) <> "" And commands(2) = "vlan-id" Then
            config_str = config_str & Space(10) & commands(1) & "{" & Chr(13) & Chr(10) & Space(15) & "vlan-id = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"

        ElseIf commands(1) <> "" And commands(2) = "primary-vlan" Then
            config_str = config_str & Space(10) & commands(1) & "{" & Chr(13) & Chr(10) & Space(15) & "primary-vlan = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"

        ElseIf commands(1) <> "" And commands(2) = "description" Then
            config_str = config_str & Space(10) & commands(1) & "{" & Chr(13) & Chr(10) & Space(15) & "description = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"

        ElseIf commands(1) <> "" And commands(2) = "mac-table-aging-time" Then
            config_str = config_str & Space(10) & commands(1) & "{" & Chr(13) & Chr(10) & Space(15) & "mac-table-aging-time = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"


        ElseIf commands(1) <> "" And commands(2) = "l3-interface" Then
            config_str = config_str & Space(10) & commands(1) & "{" & Chr(13) & Chr(10) & Space(15) & "l3-interface = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"

        ElseIf commands(1) <> "" And commands(2) = "vlan-range" Then
            config_str = config_str & Space(10) & commands(1) & "{" & Chr(13) & Chr(10) & Space(15) & "vlan-range = " & commands(3) & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"

        End If

        ' Like the other routines, this overwrites config_stmt.txt, so only this VLAN block
        ' remains in the file.
        FileOpen(fileNumber, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(fileNumber, config_str)
        FileClose(fileNumber)
    End Sub
End Module
