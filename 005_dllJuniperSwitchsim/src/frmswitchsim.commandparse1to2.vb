' Parses typed hierarchical configuration commands one level at a time against the commands1,
' commands2 and commands3 tables, and records VLAN and VSTP settings in temporary tables through
' the shared OleDb connection con. The level checks pass state through form fields rather than
' arguments: the first level fills commands(0), cmd_smae_hier(0), blnLeafStmt(0) and cmdindex(1),
' which the second level and the third-level end check then read, and the second level sets
' cmdindex(2) before descending. Each level reports its outcome in cmd_status, where an empty
' string means accepted. Each accepted level clears routvbles, refills it through find_rout_vbles,
' and applies it through config_rename_check for rename or annotate, or through config_modify for
' any other verb.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Updates the VSTP interface row of the current device, picking the column from the option
    ''' keyword in commands(6), with the interface name in commands(5) and the option value in
    ''' commands(7). OleDb binds "?" placeholders by position, so each block adds its parameters in
    ''' the same order as the placeholders; the "@" names do not affect binding.
    ''' </summary>
    Private Sub update_vstpallinterfacetable()
        Dim cmd As OleDbCommand
        If commands(6) = "bpdu-timeout-action " Then
            ' Only "block" and "log" are handled under this option; any other value in commands(7)
            ' leaves the table unchanged.
            If commands(7) = "block" Then
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where dev_name=?", con)
                cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
                cmd.Parameters.AddWithValue("@block", If(commands(7), ""))
                cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd.ExecuteNonQuery()
            ElseIf commands(7) = "log" Then
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where dev_name=?", con)
                cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
                cmd.Parameters.AddWithValue("@log", If(commands(7), ""))
                cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "cost" Then
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@cost", If(commands(7), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "disable" Then
            ' Disabling writes the fixed value 1 into int_status instead of taking a typed value,
            ' so this command has only two parameters.
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "edge" Then
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            ' Here, and for "no=root-port" below, the column receives the keyword from commands(6)
            ' itself, not commands(7).
            cmd.Parameters.AddWithValue("@edge", If(commands(6), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "mode" Then
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@mode", If(commands(7), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "no=root-port" Then
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@norootport", If(commands(6), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "priority" Then
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@port_priority", If(commands(7), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Copies one VLAN, chosen by the id in commands(3), from vlan_details_temp into both
    ''' vstp_details_temp and vstp_interfacedet_temp for the current device.
    ''' </summary>
    Private Sub insertvlandet_tovstptable()
        Dim command_vlan_det As OleDbCommand
        Dim reader_vlan_det As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_ref As Integer
        ' The device number comes from the first dev_names row whose name matches system_device
        ' under LIKE, and it scopes the VLAN lookup that follows.
        command_vlan_det = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", con)
        command_vlan_det.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        reader = command_vlan_det.ExecuteReader()
        reader.Read()
        dev_ref = reader.Item(0)
        reader.Close()
        cmd = New OleDbCommand("select vlan_id,vlan_name from vlan_details_temp where dev_ref=? and vlan_id=?", con)
        cmd.Parameters.AddWithValue("@dev_ref", dev_ref)
        cmd.Parameters.AddWithValue("@vlan_id", If(commands(3), ""))
        reader = cmd.ExecuteReader()
        ' This reader stays open through both inserts because its id and name columns supply their
        ' parameter values; it is closed only after the second insert.
        reader.Read()
        command_vlan_det = New OleDbCommand("insert into vstp_details_temp(dev_num,dev_name,vlan_id,vlan_name) values(?,?,?,?)", con)
        command_vlan_det.Parameters.AddWithValue("@dev_num", dev_ref)
        command_vlan_det.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        command_vlan_det.Parameters.AddWithValue("@vlan_id", reader.Item(0))
        command_vlan_det.Parameters.AddWithValue("@vlan_name", reader.Item(1))
        command_vlan_det.ExecuteNonQuery()
        command_vlan_det = New OleDbCommand("insert into vstp_interfacedet_temp(dev_num,dev_name,vlan_id,vlan_name) values(?,?,?,?)", con)
        command_vlan_det.Parameters.AddWithValue("@dev_num", dev_ref)
        command_vlan_det.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        command_vlan_det.Parameters.AddWithValue("@vlan_id", reader.Item(0))
        command_vlan_det.Parameters.AddWithValue("@vlan_name", reader.Item(1))
        command_vlan_det.ExecuteNonQuery()
        reader.Close()
    End Sub
    ''' <summary>
    ''' Returns the interface addresses of the named device, skipping any stored as "UA". Element 0
    ''' is always an empty string and real addresses start at index 1; for rows A, UA and B the
    ''' result is {"", A, B}, and a device with no interfaces gives {""}.
    ''' </summary>
    Public Function find_host_ips(ByVal hostname As String) As String()
        Dim hostipadds(0) As String
        Dim ipindex As Integer
        Dim cmd_bgp As OleDbCommand
        Dim reader_bgp As OleDbDataReader
        Dim hostipaddres() As String
        hostipadds(0) = ""
        ipindex = 1
        cmd_bgp = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
        cmd_bgp.Parameters.AddWithValue("@dev_name", If(hostname, ""))
        reader_bgp = cmd_bgp.ExecuteReader()
        Do While reader_bgp.Read
            If reader_bgp(1) <> "UA" Then
                ' The array grows by one slot for each kept address, and ipindex always points at
                ' the next free slot.
                ReDim Preserve hostipadds(ipindex)
                hostipadds(ipindex) = reader_bgp(1)
                ipindex = ipindex + 1
            End If
        Loop
        reader_bgp.Close()
        hostipaddres = hostipadds
        Return hostipaddres
    End Function
    ''' <summary>
    ''' Stores an interface address on the current device's VLAN row whose vlan_id matches
    ''' commands(3). Nothing else is written unless commands(6) is "address".
    ''' </summary>
    Private Sub updatevlan_dettable()
        Dim command_vlan_det As OleDbCommand
        Dim reader_vlan_det As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_ref As Integer
        Dim txtsplit() As String
        command_vlan_det = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", con)
        command_vlan_det.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        reader_vlan_det = command_vlan_det.ExecuteReader()
        reader_vlan_det.Read()
        dev_ref = reader_vlan_det.Item(0)
        reader_vlan_det.Close()
        If (commands(6) = "address") Then
            ' Only the part before the first "/" is stored, so a value written as "addr/len" saves
            ' "addr" and drops the prefix length.
            txtsplit = Split(commands(7), "/")
            cmd = New OleDbCommand("update vlan_details_temp set logical_interface_number = ?, address=? where dev_ref=? and vlan_id=?", con)
            ' commands(3) supplies both the logical interface number being set and the vlan_id
            ' that picks the row, so the two always hold the same value.
            cmd.Parameters.AddWithValue("@logical_interface_number", If(commands(3), ""))
            cmd.Parameters.AddWithValue("@address", If(txtsplit(0), ""))
            cmd.Parameters.AddWithValue("@dev_ref", dev_ref)
            cmd.Parameters.AddWithValue("@vlan_id", If(commands(3), ""))
            cmd.ExecuteNonQuery()

        End If
    End Sub
    ''' <summary>
    ''' Reads jconfig_tmp.jcf under gstrpath line by line and writes the rebuilt text back into the
    ''' same file. Since ReadLine drops each line ending and CrLf is appended after every line, the
    ''' file ends with CRLF endings and a CRLF after its last line.
    ''' </summary>
    Private Sub procto_readwrite_totextfile()
        Dim valmatcmd As OleDbCommand, valrowmatdata As OleDbDataReader
        Dim readpath As String
        Dim readsamerec As String
        Dim writesamerec As String
        Dim line As String
        readpath = gstrpath & "\jconfig_tmp.jcf"
        readsamerec = ""
        Dim objreader As System.IO.StreamReader
        Dim objwriter As System.IO.StreamWriter
        If System.IO.File.Exists(readpath) Then
            objreader = New System.IO.StreamReader(readpath)
            Do While objreader.Peek() <> -1
                line = objreader.ReadLine()
                readsamerec = readsamerec & line & ControlChars.CrLf
            Loop
            objreader.Close()
        End If
        writesamerec = gstrpath & "\jconfig_buf.jcf"
        ' When the file does not exist, nothing is read and nothing is written or created.
        If System.IO.File.Exists(readpath) Then
            objwriter = New System.IO.StreamWriter(readpath)
            objwriter.Write(readsamerec)
            objwriter.Close()
        End If
    End Sub
    ''' <summary>
    ''' Matches the first-level keyword cmd_typed_split(1) as a prefix against commands1 rows for
    ''' the current mode and device, and descends to the second level when more tokens follow.
    ''' Returns False when zero or several rows match; otherwise it returns statementpathcheck,
    ''' which is set to False here only when the rename check fails.
    ''' </summary>
    Private Function check_commandinfirstlevel() As Boolean
        Dim cmd_frstlevel_cmd As String
        Dim OdbCmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim str_cond1 As String
        Dim cnt_cmd1Cnt As Integer
        Dim dr1, dr2 As OleDbDataReader
        Dim OdbCmd2 As OleDbCommand
        Dim endcmd As String
        Dim Path As String
        Dim cmdOle, OdbCmdst1 As OleDbCommand
        Dim OdbCmd3 As OleDbCommand
        Dim status As String
        Dim blnStatement As Boolean
        ' Single quotes are doubled and "%" is appended because the keyword goes straight into the
        ' SQL text as a prefix pattern; for example "ab'c" becomes "ab''c%".
        cmd_frstlevel_cmd = Replace(cmd_typed_split(CLng(1)), "'", "''") + "%"
        endcmd = "end_cmd"
        str_cond1 = "SELECT * From commands1 WHERE command like " + "'" + cmd_frstlevel_cmd + "'" + " and commandmode = " + "'" + mode + "'" + " and ref=" + dev_used_ind.ToString()
        OdbCmd1 = New OleDbCommand(str_cond1, con)
        dr = OdbCmd1.ExecuteReader()
        cnt_cmd1Cnt = 0
        ' The rows are only counted here: zero matches gives a syntax error, two or more give the
        ' ambiguous result, and only an exact single match proceeds.
        Do While dr.Read()
            cnt_cmd1Cnt = cnt_cmd1Cnt + 1
        Loop
        dr.Close()
        If cnt_cmd1Cnt = 0 Then
            cmd_status = "syntax error, expecting <Statement>."
        ElseIf cnt_cmd1Cnt >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf cnt_cmd1Cnt = 1 Then
            ' The same query is run again because the counting loop has already consumed the first
            ' reader.
            OdbCmdst1 = New OleDbCommand("SELECT * From commands1 WHERE command like " + "'" + cmd_frstlevel_cmd + "'" + " and commandmode = " + "'" + mode + "'" + " and ref=" + dev_used_ind.ToString(), con)
            dr = OdbCmdst1.ExecuteReader()
            dr.Read()

            cmd_status = ""
            commands(0) = dr.Item(3)
            cmd_smae_hier(0) = CBool(dr.Item("nextcmd_same_hierarchy"))
            blnLeafStmt(0) = CBool(dr.Item("leaf_stmt"))
            cmdindex(1) = dr.Item("cmd_index")
            ' routvbles is cleared before find_rout_vbles fills it, so values left over from an
            ' earlier command are not applied to this one.
            For intidx As Integer = 0 To UBound(routvbles)
                routvbles(intidx) = ""
            Next intidx
            find_rout_vbles(str_cond1)
            Path = ""
            ' rename and annotate are only checked against the existing configuration, and a
            ' failed check ends the parse at once. Every other verb changes the configuration
            ' through config_modify.
            If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                If Not config_rename_check(routvbles, Path, cmd_typed_split(1)) Then
                    statementpathcheck = False
                    dr.Close()
                    Return statementpathcheck
                End If
            Else
                config_modify(routvbles, Path, cmd_typed_split(1))
            End If
            ' UBound(cmd_typed_split) is the index of the last token, where token 0 is the verb
            ' and token 1 is this keyword. "verb key" gives 1, and "verb key x" gives 2 and
            ' descends.
            If dr.Item("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                ' Before descending, cmdindex(1) is taken from column 0 of the row, and the second
                ' level matches its rows against this value through their ref column.
                cmdindex(1) = dr.Item(0)
                cmd_status = "syntax error, expecting <Statement>."
                ' The default error is left in place for the second level to replace. That level
                ' is skipped only for "edit" on a leaf statement, so the error stands in that
                ' case.
                If dr.Item("leaf_stmt") = False Or (cmd_typed_split(0) <> "edit") Then
                    check_commandinsecondlevel()
                End If
            ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) >= CLng(2) Then
                cmd_status = "Command Not Found"
            ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = CLng(1) Then
                ' Entering a leaf statement with "edit" is rejected, since a leaf cannot become
                ' the current hierarchy.
                If (cmd_typed_split(0) = "edit") And dr.Item("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                Else
                    cmd_status = ""
                    For intidx As Integer = 0 To UBound(routvbles)
                        routvbles(intidx) = ""
                    Next intidx

                    find_rout_vbles(str_cond1)
                    Path = ""
                    If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                        If Not config_rename_check(routvbles, Path, cmd_typed_split(1)) Then
                            statementpathcheck = False
                            dr.Close()
                            Return statementpathcheck
                        End If
                    Else
                        config_modify(routvbles, Path, cmd_typed_split(1))
                    End If
                End If
            ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) <= 1 Then
                ' A keyword with a next level but no more tokens is incomplete unless commands2
                ' has an "end_cmd" row under this keyword, which marks it as complete on its own.
                cmd_status = "Incomplete Command"
                OdbCmd3 = New OleDbCommand("SELECT * From commands2 WHERE commands2.command like " + "'" + endcmd + "'" + " and ref in(SELECT commands1.cmd_index  From commands1 WHERE commands1.cmd_index like " + "'" & cmdindex(1) & "') ", con)
                dr1 = OdbCmd3.ExecuteReader()
                If dr1.HasRows Then
                    cmd_status = ""
                    For intidx As Integer = 0 To UBound(routvbles)
                        routvbles(intidx) = ""
                    Next intidx

                    find_rout_vbles(str_cond1)
                    Path = ""
                    If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                        ' An empty value is passed because no second-level token was typed.
                        If Not config_rename_check(routvbles, Path, "") Then
                            statementpathcheck = False
                            dr1.Close()
                            dr.Close()
                            Return statementpathcheck
                        End If
                    Else
                        config_modify(routvbles, Path, "")
                    End If
                ElseIf (cmd_typed_split(0) = "edit") And dr.Item("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                ElseIf dr.Item("nextcmd_same_hierarchy") = False And (cmd_typed_split(0) <> "set") Then
                    cmd_status = ""
                End If
                dr1.Close()
            End If
            dr.Close()
            Return statementpathcheck
        End If
        Return False
    End Function
    ''' <summary>
    ''' Matches cmd_typed_split(2) as a prefix against commands2 rows whose ref is cmdindex(1),
    ''' following the same count, re-query and branch pattern as the first level. A single match
    ''' records its command, flags and index in slot 1 of the shared arrays and in cmdindex(2).
    ''' </summary>
    Private Sub check_commandinsecondlevel()
        Dim OdbCmd2 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim cnt_cmd2 As Integer
        Dim Path As String
        Dim cmd_Path As String
        Dim curr_cmd As String
        Dim routerleafstmt As Boolean
        Dim leafstmt As Boolean
        Dim cmd_secndlevel As String
        Dim str_cond1 As String
        cmd_secndlevel = Replace(cmd_typed_split(CLng(2)), "'", "''") + "%"
        str_cond1 = "SELECT * From commands2 WHERE commands2.command like " + "'" + cmd_secndlevel + "'" + " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " + "'" & cmdindex(1) & "') "
        OdbCmd2 = New OleDbCommand(str_cond1, con)
        dr = OdbCmd2.ExecuteReader()
        cnt_cmd2 = 0
        Do While dr.Read()
            cnt_cmd2 = cnt_cmd2 + 1
        Loop
        dr.Close()
        If cnt_cmd2 = 0 Then
            ' When no keyword matches, the token is handed to checkfor_anglebracfor_seclevel,
            ' which sets the status itself.
            checkfor_anglebracfor_seclevel()
        ElseIf cnt_cmd2 >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf cnt_cmd2 = 1 Then
            OdbCmd2 = New OleDbCommand(str_cond1, con)
            dr = OdbCmd2.ExecuteReader()
            dr.Read()

            cmd_status = ""
            commands(1) = dr.Item("command")
            cmd_smae_hier(1) = CBool(dr.Item("nextcmd_same_hierarchy"))
            blnLeafStmt(1) = CBool(dr.Item("leaf_stmt"))
            cmdindex(2) = dr.Item("cmd_index")
            ' ChkForHieriarchy gets this level's same-hierarchy and leaf flags together with the
            ' level number 1.
            ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1)

            For intidx As Integer = 0 To UBound(routvbles)
                routvbles(intidx) = ""
            Next intidx

            find_rout_vbles(str_cond1)
            cmd_Path = ""
            If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                If Not config_rename_check(routvbles, cmd_Path, cmd_typed_split(2)) Then
                    statementpathcheck = False
                    dr.Close()
                    Exit Sub
                End If
            Else
                config_modify(routvbles, cmd_Path, cmd_typed_split(2))
            End If

            If dr.Item("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                cmdindex(2) = dr.Item("cmd_index")
                routerleafstmt = dr.Item("leaf_stmt")
                ' The leaf flag of this row tells the third level how to treat its own matches.
                check_commandinthirdlevel(routerleafstmt)
            ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) >= CLng(3) Then
                cmd_status = "Command Not Found"
            ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = CLng(2) Then
                If (cmd_typed_split(0) = "edit") And dr.Item("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                Else
                    cmd_status = ""
                    ' The recorded statement path depends on the first-level flags. When that
                    ' keyword is not a leaf and continues in the same hierarchy, the path has both
                    ' keywords, so "A" then "B" give "A B". When it is not a leaf but does not
                    ' continue, the path is "A" alone. A leaf first level adds no statement.
                    If ((cmd_smae_hier(0) = True) And (blnLeafStmt(0) = False)) Then
                        curr_cmd = ""
                        Path = commands(0) + " " + commands(1)
                        AddStatement(curr_cmd, Path)
                    ElseIf ((cmd_smae_hier(0) = False) And (blnLeafStmt(0) = False)) Then
                        curr_cmd = ""
                        Path = commands(0)
                        AddStatement(curr_cmd, Path)
                    End If
                    For intidx As Integer = 0 To UBound(routvbles)
                        routvbles(intidx) = ""
                    Next intidx

                    find_rout_vbles(str_cond1)
                    cmd_Path = ""
                    If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                        If Not config_rename_check(routvbles, cmd_Path, cmd_typed_split(2)) Then
                            statementpathcheck = False
                            dr.Close()
                            Exit Sub
                        End If
                    Else
                        config_modify(routvbles, cmd_Path, cmd_typed_split(2))
                    End If
                End If
            ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) = CLng(2) Then
                leafstmt = dr.Item("leaf_stmt")
                Dim nxtcmdher As Boolean
                nxtcmdher = dr.Item("nextcmd_same_hierarchy")
                checkfor_endcommandin_thirdlevel(leafstmt, nxtcmdher)
            End If
            dr.Close()
        End If
    End Sub
    ''' <summary>
    ''' Decides whether the two typed keywords form a complete statement. It looks in commands3 for
    ''' an "end_cmd" row under cmdindex(2), whose own ref must be cmdindex(1). The status starts as
    ''' "Incomplete Command" and is cleared when such a row exists, or when the fallback rules below
    ''' accept the statement.
    ''' </summary>
    Private Sub checkfor_endcommandin_thirdlevel(ByVal leafstmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim OdbCmd4 As OleDbCommand
        Dim dr3 As OleDbDataReader
        Dim endcmd As String
        Dim str_cond As String
        Dim curr_cmd As String
        Dim Path As String
        Dim cmd_Path As String
        endcmd = "end_cmd"
        cmd_status = "Incomplete Command"
        ' The nested subqueries tie the end marker to this exact first and second keyword pair, so
        ' a marker under the same second-level index belonging to another first-level keyword does
        ' not count.
        str_cond = "SELECT * From commands3 WHERE commands3.command like " + "'" + endcmd + "'" + " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like " + "'" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " + "'" & cmdindex(1) & "')) "
        OdbCmd4 = New OleDbCommand(str_cond, con)
        dr3 = OdbCmd4.ExecuteReader()
        If dr3.HasRows Then
            cmd_status = ""
            ' Statements are recorded with the same path rule used by check_commandinsecondlevel,
            ' based on the first level's flags.
            If ((cmd_smae_hier(0) = True) And (blnLeafStmt(0) = False)) Then
                curr_cmd = ""
                Path = commands(0) + " " + commands(1)
                AddStatement(curr_cmd, Path)
            ElseIf ((cmd_smae_hier(0) = False) And (blnLeafStmt(0) = False)) Then
                curr_cmd = ""
                Path = commands(0)
                AddStatement(curr_cmd, Path)
            End If
            For intidx As Integer = 0 To UBound(routvbles)
                routvbles(intidx) = ""
            Next intidx

            find_rout_vbles(str_cond)
            cmd_Path = ""
            If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                ' An empty value is passed because no third-level token was typed.
                If Not config_rename_check(routvbles, cmd_Path, "") Then
                    statementpathcheck = False
                    dr3.Close()
                    Exit Sub
                End If
            Else
                config_modify(routvbles, cmd_Path, "")
            End If
        Else

            ' Without an end marker, "edit" on a leaf statement is rejected. A keyword whose
            ' nextcmd_same_hierarchy flag is False is accepted for any verb except "set", and any
            ' other case keeps the incomplete status.
            If (cmd_typed_split(0) = "edit") And (leafstmt = True) Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf (nxtcmdher = False) And (cmd_typed_split(0) <> "set") Then
                cmd_status = ""
            End If

        End If
        dr3.Close()
    End Sub

End Class
