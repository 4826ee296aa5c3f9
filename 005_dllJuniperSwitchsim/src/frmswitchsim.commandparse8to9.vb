Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    Private Sub check_commandineigthlevel(ByVal leaf_stmt As Boolean)
        'this function is called to check if the commands in the eigth level command typed by the user are valid commands in the eigth level
        Dim cmd8 As String
        ' The typed word has its single quotes doubled so it stays inside the SQL literal, and "%"
        ' is appended so it matches as a prefix. For example, "des" becomes "des%" and matches
        ' every level-8 command starting with "des"; "it's" becomes "it''s%".
        cmd8 = Replace(cmd_typed_split(8), "'", "''") & "%"
        Dim rec_cmd8 As OleDbDataReader
        Dim cnt_comnd8 As Integer
        cnt_comnd8 = 0
        cmd_status = "Command Not Found"
        'the command8 typed in cmd_typed_split(8) is looked for in the database using sql query
        If (leaf_stmt = False Or cmd_typed_split(0) <> "edit") Then
            Dim strsql_cmd8 As String
            ' The nested IN chain keeps only level-8 rows whose parents are the rows already
            ' matched at levels 1 to 7 (cmdindex(1) to cmdindex(7)). The same word under another
            ' branch is not counted. The indexes carry no wildcard, so each LIKE on them compares
            ' whole values.
            strsql_cmd8 = "SELECT * From commands8 WHERE commands8.command like '" & cmd8 & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
            Dim cmdcmd8 As New OleDbCommand(strsql_cmd8, con)
            rec_cmd8 = cmdcmd8.ExecuteReader
            ' Rows are only counted here. No matches means unknown, two or more means ambiguous
            ' prefix, exactly one means accepted.
            Do While rec_cmd8.Read
                cnt_comnd8 = cnt_comnd8 + 1
            Loop
            ' The reader must be closed before another command runs on the same OleDb connection,
            ' as happens in every branch below.
            rec_cmd8.Close()
            If (cnt_comnd8) = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                'after the command typed is not found in the eigth level the function is called to check if the type statement is a <string>
                checkfor_anglebracfor_eighthlevel()
            ElseIf (cnt_comnd8 >= 2) Then
                cmd_status = "Ambigiuos Command"
            ElseIf (cnt_comnd8 = 1) Then
                'if the command typed by the user is a valid command the flag cmd_status is made empty
                Dim cmdcmd8_v As New OleDbCommand(strsql_cmd8, con)
                rec_cmd8 = cmdcmd8_v.ExecuteReader
                Try
                rec_cmd8.Read()
                cmd_status = ""
                'the stored invalid command is removed from the array and the valid command typed by the user is stored in its place
                commands(7) = rec_cmd8("command")
                'the flag values of next statement is same hierarchy, leaf statement and index of the command is stored for the typed command
                cmd_smae_hier(7) = rec_cmd8("nextcmd_same_hierarchy")
                blnLeafStmt(7) = rec_cmd8("leaf_stmt")
                cmdindex(8) = rec_cmd8("cmd_index")
                'the commands to be shown after the command typed is found are checked for from the ninth level by calling the function
                ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                'to modify the present configuration as rout variables
                Dim m As Integer
                ' routvbles is emptied before find_rout_vbles fills it, so no value from an
                ' earlier command is carried into config_modify.
                m = UBound(routvbles)
                For v = 0 To m
                    routvbles(v) = ""
                Next
                find_rout_vbles(strsql_cmd8)
                Dim command_modified As String
                ' The configuration path is words 1 to 6. Word 0 is the verb and is left out. Word
                ' 7 is added only when cmd_smae_hier(5) is true or blnLeafStmt(6) is false. Word 8
                ' is passed separately as the value, e.g. "a b c d e f" plus " g", with "h" as the
                ' value.
                command_modified = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
                If (cmd_smae_hier(5) = True Or blnLeafStmt(6) = False) Then command_modified = command_modified & " " & cmd_typed_split(7)
                ' rename and annotate only check the existing configuration instead of modifying
                ' it. On failure statementpathcheck is cleared and the level checks below are
                ' skipped.
                If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                    Dim res_reg_rename As Boolean
                    'the rename checking function is called to check if the rename variables are the correct ones
                    res_reg_rename = config_rename_check(routvbles, command_modified, cmd_typed_split(8))
                    If (res_reg_rename = False) Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    'the present configuration command is modified and stored as rout variables
                    config_modify(routvbles, command_modified, cmd_typed_split(8))
                End If
                ' UBound > 8 means at least ten words (indices 0 to 9), so a ninth-level word
                ' exists and is checked against this row's children.
                If (rec_cmd8("nextlevel") = True And UBound(cmd_typed_split) > 8) Then
                    cmdindex(8) = rec_cmd8("cmd_index")
                    leaf_stmt = rec_cmd8("leaf_stmt")
                    'if the typed command is at ninth level the function is called to check if the command typed by the user in the ninth level is valid
                    check_commandinninethlevel(leaf_stmt)
                ElseIf (rec_cmd8("nextlevel") = False And UBound(cmd_typed_split) >= 9) Then
                    'the command is wrong if there are more commands in the type statement input after the command typed is found
                    cmd_status = "Command Not Found"
                ElseIf (rec_cmd8("nextlevel") = False And UBound(cmd_typed_split) = 8) Then
                    'if are no more command in the type statement after the command is found hierarchies after the typed command are checked for 
                    'and displayed as much as possible
                    If (cmd_typed_split(0) = "edit" And rec_cmd8("leaf_stmt") = True) Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                        Exit Sub
                    End If
                    cmd_status = ""
                    'COMMANDS AFTER THE TYPED COMMAND ARE FOUND BY CALLING THE CHKFORHI ER FUNCTION
                    ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                    Dim p As Integer
                    p = UBound(routvbles)
                    For v = 0 To p
                        routvbles(v) = ""
                    Next
                    find_rout_vbles(strsql_cmd8)
                    command_modified = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
                    If (cmd_smae_hier(5) = True Or blnLeafStmt(6) = False) Then command_modified = command_modified & " " & cmd_typed_split(7)
                    If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                        Dim res_reg_rename As Boolean
                        res_reg_rename = config_rename_check(routvbles, command_modified, cmd_typed_split(8))
                        If (res_reg_rename = False) Then
                            statementpathcheck = False
                            Exit Sub
                        End If
                    Else
                        config_modify(routvbles, command_modified, cmd_typed_split(8))
                        Exit Sub
                    End If
                ElseIf (rec_cmd8("nextlevel") = True And UBound(cmd_typed_split) <= 8) Then
                    cmd_status = "Incomplete Command"
                    leaf_stmt = rec_cmd8("leaf_stmt")
                    Dim ns_same_hier As Boolean
                    ns_same_hier = rec_cmd8("nextcmd_same_hierarchy")
                    'if the command typed is an incomplete command the hierarchies from the ninth level are called and displayed as much as possible
                    checkfor_endcommandin_ninethlevel(leaf_stmt, ns_same_hier)
                End If
                Finally
                    rec_cmd8.Close()
                End Try
            End If
        Else
            ' Reached when the verb is edit and the previous level is a leaf statement. edit
            ' cannot descend below a leaf.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Tries each level-8 placeholder row (a command starting with "&lt;") under the current path
    ''' against the typed word. Runs only after no literal command matched, so cmd_status still
    ''' reads "syntax error, expecting &lt;identifier&gt;." when no placeholder accepts it.
    ''' </summary>
    Private Sub checkfor_anglebracfor_eighthlevel()
        'this function is called to check if the type command is a <string> form of command in the eighth level
        Dim anglebrac8 As String
        ' "<%" matches every command text starting with "<", i.e. the placeholder forms such as
        ' <string>, not a literal keyword.
        anglebrac8 = "<%"
        Dim strsql_angle As String
        Dim cmd, strcmd8 As String 'variable used to store command from the eigth level
        Dim recangle8 As OleDbDataReader 'database reader
        strsql_angle = "SELECT * From commands8 WHERE commands8.command like '" & anglebrac8 & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))"
        Dim anglebrac8_read As New OleDbCommand(strsql_angle, con)
        recangle8 = anglebrac8_read.ExecuteReader
        While recangle8.Read  'is called to check if command found in database is a <string>
            cmd = recangle8("command")
            strcmd8 = cmd_typed_split(8)
            Dim val_syntax As Boolean
            val_syntax = identfier_syntax_validate(cmd, strcmd8) ' function is called to check if the typed string and <string> found in database are a <string> form of command
            If (val_syntax = True) Then
                ' identifier syntax is valid if command found in database is a <string> and the typed string is an identifier
                commands(7) = cmd_typed_split(8)
                cmd_smae_hier(7) = recangle8("nextcmd_same_hierarchy")
                blnLeafStmt(7) = recangle8("leaf_stmt")
                'the remaining commands after the command typed it looked for by calling the ChkForHieriarchy
                ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                Dim m As Integer
                m = UBound(routvbles)
                For v = 0 To m
                    routvbles(v) = ""
                Next
                find_rout_vbles(strsql_angle)
                Dim command_modified As String
                command_modified = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
                If (cmd_smae_hier(5) = True Or blnLeafStmt(6) = False) Then command_modified = command_modified & " " & cmd_typed_split(7)
                If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                    Dim res_reg_rename As Boolean
                    res_reg_rename = config_rename_check(routvbles, command_modified, cmd_typed_split(8))
                    If (res_reg_rename = False) Then
                        statementpathcheck = False
                        recangle8.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, command_modified, cmd_typed_split(8))
                End If
                ' Each branch that ends the input leaves the loop with Exit While, so later
                ' placeholder rows are not tried once a result is set.
                If (recangle8("nextlevel") = True And UBound(cmd_typed_split) <= 8) Then
                    'if the typed string is an incomplete command the hierarchies after the typed command is shown until hierarhy ends
                    cmd_status = "Incomplete Command"
                    cmdindex(8) = recangle8("cmd_index")
                    Dim lef_stmt_8 As Boolean
                    lef_stmt_8 = recangle8("leaf_stmt")
                    Dim nsh8 As Boolean
                    nsh8 = recangle8("nextcmd_same_hierarchy")
                    Call checkfor_endcommandin_ninethlevel(lef_stmt_8, nsh8)
                    Exit While
                ElseIf (recangle8("nextlevel") = False And UBound(cmd_typed_split) >= 9) Then
                    Exit While
                ElseIf (recangle8("nextlevel") = False And UBound(cmd_typed_split) = 8) Then
                    cmd_status = ""
                    Exit While
                ElseIf (recangle8("nextlevel") = True And UBound(cmd_typed_split) > 8) Then
                    cmd_status = ""
                End If
                ' Only reached when the row has a next level and more words follow, because the
                ' other cases left the loop above. cmdindex(8) must be set before the level-9
                ' check, since its query filters on it.
                If (recangle8("nextlevel") = True) Then
                    'if typed command has more commands in the type statement the function is called to check if the commands in the ninth level is valid
                    cmdindex(8) = recangle8("cmd_index")
                    Dim lef_stmt_8 As Boolean
                    lef_stmt_8 = recangle8("leaf_stmt")
                    Call check_commandinninethlevel(lef_stmt_8)
                    Exit While
                End If
            End If
        End While
        ' The reader is closed after the loop ends, whether by Exit While or by running out of
        ' rows.
        recangle8.Close()
    End Sub
    ''' <summary>
    ''' Same checks as the eighth level, one level deeper: prefix lookup of word 9 under the path
    ''' cmdindex(1) to cmdindex(8), then unknown, ambiguous or accepted by row count.
    ''' </summary>
    Private Sub check_commandinninethlevel(ByVal leaf_stmt As Boolean)
        'this function is called to check if the command typed in the ninth level is valid
        Dim cmd9 As String
        ' Quotes are doubled for the SQL literal and "%" gives prefix matching, as for level 8.
        cmd9 = Replace(cmd_typed_split(9), "'", "''") & "%"
        cmd_status = "Command Not Found"
        Dim rec_cmd9 As OleDbDataReader
        Dim strsql_cmd9 As String
        Dim cnt_comnd9 As Integer
        cnt_comnd9 = 0
        ' edit cannot descend below a leaf statement. Every other verb may continue.
        If (leaf_stmt = False Or cmd_typed_split(0) <> "edit") Then
            strsql_cmd9 = "SELECT * From commands9 WHERE commands9.command like '" & cmd9 & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
            Dim cmdcmd9 As New OleDbCommand(strsql_cmd9, con)
            rec_cmd9 = cmdcmd9.ExecuteReader
            Do While rec_cmd9.Read
                cnt_comnd9 = cnt_comnd9 + 1
            Loop
            ' The reader is closed before the query is executed again on the same connection.
            rec_cmd9.Close()
            If (cnt_comnd9 = 0) Then
                cmd_status = "syntax error, expecting <identifier>."
                'if command typed is not found then the function is called to check if the command typed in the cmd_typed_split9 is <string> form
                checkfor_anglebracfor_ninethlevel()
            ElseIf (cnt_comnd9 >= 2) Then
                cmd_status = "Ambigiuos Command"
            ElseIf (cnt_comnd9 = 1) Then
                'if the command typed is valid the command is removed from the array and the command typed by the user is stored in its place
                cmd_status = ""
                Dim cmdcmd9_re As New OleDbCommand(strsql_cmd9, con)
                rec_cmd9 = cmdcmd9_re.ExecuteReader
                Try
                rec_cmd9.Read()
                commands(8) = rec_cmd9("command")
                cmd_smae_hier(8) = rec_cmd9("nextcmd_same_hierarchy")
                blnLeafStmt(8) = rec_cmd9("leaf_stmt")
                ' cmdindex(9) is the parent filter a tenth-level check would use.
                cmdindex(9) = rec_cmd9("cmd_index")
                'the commands after the typed command is found by calling the Chkrfh
                ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)
                Dim m As Integer
                m = UBound(routvbles)
                For v = 0 To m
                    routvbles(v) = ""
                Next
                find_rout_vbles(strsql_cmd9)
                Dim command_modified As String
                ' At this depth the path is words 1 to 7. Word 8 is added only when
                ' cmd_smae_hier(6) is true or blnLeafStmt(7) is false, and word 9 is the value.
                command_modified = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                If (cmd_smae_hier(6) = True Or blnLeafStmt(7) = False) Then command_modified = command_modified & " " & cmd_typed_split(8)
                If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                    Dim res_reg_rename As Boolean
                    res_reg_rename = config_rename_check(routvbles, command_modified, cmd_typed_split(9))
                    If (res_reg_rename = False) Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, command_modified, cmd_typed_split(9))
                End If
                ' UBound > 9 means an eleventh word (index 10) follows this command.
                If (rec_cmd9("nextlevel") = True And UBound(cmd_typed_split) > 9) Then
                    cmdindex(9) = rec_cmd9("cmd_index")
                    leaf_stmt = rec_cmd9("leaf_stmt")
                    check_commandintenthlevel(leaf_stmt)
                ElseIf (rec_cmd9("nextlevel") = False And UBound(cmd_typed_split) >= 10) Then
                    cmd_status = "Command Not Found"
                ElseIf (rec_cmd9("nextlevel") = False And UBound(cmd_typed_split) = 9) Then
                    ' edit may not move into a leaf statement.
                    If (cmd_typed_split(0) = "edit" And rec_cmd9("leaf_stmt") = True) Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                        Exit Sub
                    End If
                    cmd_status = ""
                    'the remaing commands after the input typed statement tree is shwon so many times by calling the ChkForHieriarchy function
                    ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)
                    Dim p As Integer
                    p = UBound(routvbles)
                    For v = 0 To p
                        routvbles(v) = ""
                    Next
                    find_rout_vbles(strsql_cmd9)
                    command_modified = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                    If (cmd_smae_hier(6) = True Or blnLeafStmt(7) = False) Then command_modified = command_modified & " " & cmd_typed_split(8)
                    If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                        Dim res_reg_rename As Boolean
                        res_reg_rename = config_rename_check(routvbles, command_modified, cmd_typed_split(9))
                        If (res_reg_rename = False) Then
                            statementpathcheck = False
                            Exit Sub
                        End If
                    Else
                        config_modify(routvbles, command_modified, cmd_typed_split(9))
                        Exit Sub
                    End If
                ElseIf (rec_cmd9("nextlevel") = True And UBound(cmd_typed_split) = 9) Then
                    'if the command typed is an incomplete command the hierarchy ends are displayed as much as possible
                    cmd_status = "Incomplete Command"
                    leaf_stmt = rec_cmd9("leaf_stmt")
                    Dim ns_same_hier As Boolean
                    ns_same_hier = rec_cmd9("nextcmd_same_hierarchy")
                    checkfor_endcommandin_tenthlevel(leaf_stmt, ns_same_hier)
                End If
                Finally
                    rec_cmd9.Close()
                End Try
            End If
        Else
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Tries each level-9 placeholder row under the current path against word 9. A match stores the
    ''' typed identifier and continues as a literal match would. With no match, the caller's "syntax
    ''' error, expecting &lt;identifier&gt;." stays.
    ''' </summary>
    Private Sub checkfor_anglebracfor_ninethlevel()
        'this function is called to check if the type command is a <string> form of command in the ninth level
        Dim anglebrac9 As String
        anglebrac9 = "<%"
        Dim strsql_angle As String
        Dim cmd, strcmd9 As String 'variable used to store command from the ninth level
        Dim recangle9 As OleDbDataReader 'reader
        ' The parent chain here runs through cmdindex(8), so cmdindex(8) must already hold the
        ' level-8 row before this is called.
        strsql_angle = "SELECT * From commands9 WHERE commands9.command like '" & anglebrac9 & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
        Dim anglebrac9_read As New OleDbCommand(strsql_angle, con)
        recangle9 = anglebrac9_read.ExecuteReader
        While recangle9.Read  'is called to check if command found in database is a <string>
            cmd = recangle9("command")
            strcmd9 = cmd_typed_split(9)
            Dim val_syntax As Boolean
            val_syntax = identfier_syntax_validate(cmd, strcmd9) ' function is called to check if the typed string and <string> found in database are a <string> form of command
            If (val_syntax = True) Then
                ' identifier syntax is valid if command found in database is a <string> and the typed string is an identifier
                commands(8) = cmd_typed_split(9)
                cmd_smae_hier(8) = recangle9("nextcmd_same_hierarchy")
                blnLeafStmt(8) = recangle9("leaf_stmt")
                'the remaining commands after the command typed it looked for by calling the ChkForHieriarchy
                ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)
                Dim m As Integer
                m = UBound(routvbles)
                For v = 0 To m
                    routvbles(v) = ""
                Next
                find_rout_vbles(strsql_angle)
                Dim command_modified As String
                command_modified = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                If (cmd_smae_hier(6) = True Or blnLeafStmt(7) = False) Then command_modified = command_modified & " " & cmd_typed_split(8)
                If (cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate") Then
                    Dim res_reg_rename As Boolean
                    res_reg_rename = config_rename_check(routvbles, command_modified, cmd_typed_split(9))
                    If (res_reg_rename = False) Then
                        statementpathcheck = False
                        recangle9.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, command_modified, cmd_typed_split(9))
                End If
                ' The input ends at word 9 while the tree expects more, so the status is
                ' incomplete and the tenth-level options are listed.
                If (recangle9("nextlevel") = True And UBound(cmd_typed_split) <= 9) Then
                    cmd_status = "Incomplete Command"
                    cmdindex(9) = recangle9("cmd_index")
                    Dim lef_stmt_9 As Boolean
                    lef_stmt_9 = recangle9("leaf_stmt")
                    Dim nsh9 As Boolean
                    nsh9 = recangle9("nextcmd_same_hierarchy")
                    Call checkfor_endcommandin_tenthlevel(lef_stmt_9, nsh9)
                    Exit While
                ElseIf (recangle9("nextlevel") = False And UBound(cmd_typed_split) >= 10) Then
                    Exit While
                ElseIf (recangle9("nextlevel") = False And UBound(cmd_typed_split) = 9) Then
                    cmd_status = ""
                    Exit While
                ElseIf (recangle9("nextlevel") = True And UBound(cmd_typed_split) > 9) Then
                    cmd_status = ""
                End If
                ' Only reached when more words follow, so the tenth-level check runs with this row
                ' as parent (cmdindex(9)).
                If (recangle9("nextlevel") = True) Then
                    cmdindex(9) = recangle9("cmd_index")
                    Dim lef_stmt_9 As Boolean
                    lef_stmt_9 = recangle9("leaf_stmt")
                    Call check_commandintenthlevel(lef_stmt_9)
                    Exit While
                End If
            End If
        End While
        ' The reader is closed after the loop so the connection is free for the next command.
        recangle9.Close()
    End Sub
End Class
