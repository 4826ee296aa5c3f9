' Walks a typed configuration command down a command tree stored in three OLE DB tables. The first
' word after the verb is matched against commands1 for the current mode and device, and the next
' word against the commands2 rows under that match; deeper words are handed on to
' check_commandinthirdlevel. At each level the code counts LIKE-prefix matches, runs the query
' again to read the single match, and stores its text, flags and cmd_index in the shared commands,
' cmd_smae_hier, blnLeafStmt and cmdindex arrays before calling the config routine for the verb.
' Results come back through the module-level cmd_status message and the statementpathcheck flag.
' cmdindex(1) must be filled by the first level before any second- or third-level query runs.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Module modsim

    ''' <summary>
    ''' Resolves cmd_typed_split(1) against commands1. Returns False when no row or several rows
    ''' match. Otherwise returns statementpathcheck, which is set False here only when
    ''' config_rename_check rejects the word, so any earlier value passes through unchanged.
    ''' </summary>
    Private Function check_commandinfirstlevel() As Boolean

        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader2 As OleDbDataReader

        Dim readerrow As Integer
        Dim SQL As String
        Dim findcmd As String
        Dim route_vb_string As String
        Dim code As String
        Dim i As Integer


        ' Quotes are doubled so the word can sit inside the SQL literal, and the trailing % turns
        ' the lookup into a prefix match. Typing "int" therefore matches each commands1 row in
        ' this mode and device whose command starts with "int".
        findcmd = Replace(cmd_typed_split(1), "'", "''") & "%"
        ' Marker row name in the child table meaning the parent command is complete without
        ' further words. It is used when nothing follows the first word.
        code = "end_cmd"
        'find command in first stratum
        SQL = "SELECT * From commands1 WHERE command like '" & findcmd & "' and commandmode = '" & Replace(mode, "'", "''") & "' and ref=" & dev_used_ind
        cmd = New OleDbCommand(SQL, Connection)
        reader = cmd.ExecuteReader()
        ' The reader is forward-only, so this pass only counts rows. The unique match is read
        ' later by executing the same query a second time.
        readerrow = 0

        While reader.Read
            readerrow = readerrow + 1
        End While

        reader.Close()

        If readerrow = 0 Then
            cmd_status = "syntax error, expecting <Statement>."
        ElseIf readerrow >= 2 Then
            cmd_status = "Ambigiuos Command"
        Else
            If readerrow = 1 Then
                cmd = New OleDbCommand("SELECT * From commands1 WHERE command like '" & findcmd & "' and commandmode = '" & Replace(mode, "'", "''") & "' and ref=" & dev_used_ind, Connection)
                reader = cmd.ExecuteReader()
                reader.Read()
                cmd_status = ""
                ' Column 3 is read by position as the command text. The flags are kept in slot 0
                ' so the second level can later decide how AddStatement names the path.
                commands(0) = reader.Item(3)
                cmd_smae_hier(0) = reader.Item("nextcmd_same_hierarchy")
                blnLeafStmt(0) = reader.Item("leaf_stmt")
                cmdindex(1) = reader.Item("cmd_index")

                'Finds the readonly variables
                For i = 0 To UBound(routvbles)
                    ' routvbles is blanked slot by slot before find_rout_vbles is given the same
                    ' query to refill it for the config calls.
                    routvbles(i) = ""
                Next
                find_rout_vbles(SQL)

                route_vb_string = ""



                ' rename and annotate are checked with config_rename_check and leave the function
                ' with statementpathcheck False if that check fails. Every other verb goes to
                ' config_modify with the matched word.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, route_vb_string, cmd_typed_split(1)) = False Then
                        statementpathcheck = False
                        reader.Close()
                        Return statementpathcheck
                    End If
                Else
                    config_modify(routvbles, route_vb_string, cmd_typed_split(1))
                End If


                ' UBound shows how many words follow the verb. For {"set","a","b"} UBound is 2, so
                ' a row with nextlevel True hands word "b" to the second level.
                If reader!nextlevel = True And UBound(cmd_typed_split) > 1 Then
                    cmdindex(1) = reader.Item(0)
                    ' This message stays in place when the second level is skipped, so edit on a
                    ' leaf row followed by extra words remains a syntax error.
                    cmd_status = "syntax error, expecting <Statement>."

                    If reader!leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
                        check_commandinsecondlevel()
                    End If


                ElseIf reader!nextlevel = False And UBound(cmd_typed_split) >= 2 Then
                    ' The row has no children, so no extra word after it can be resolved.
                    cmd_status = "Command Not Found"

                ElseIf reader!nextlevel = False And UBound(cmd_typed_split) = 1 Then

                    'for leaf statements
                    If cmd_typed_split(0) = "edit" And reader!leaf_stmt = True Then
                        ' edit cannot enter a leaf row as if it were a hierarchy.
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""

                        'Finds the readonly variables
                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(SQL)

                        route_vb_string = ""


                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, route_vb_string, cmd_typed_split(1)) = False Then
                                statementpathcheck = False
                                reader.Close()
                                Return statementpathcheck
                            End If
                        Else
                            config_modify(routvbles, route_vb_string, cmd_typed_split(1))
                        End If
                    End If

                ElseIf reader!nextlevel = True And UBound(cmd_typed_split) <= 1 Then
                    ' The row expects children but none were typed. It is accepted only if
                    ' commands2 holds an end_cmd row under it, or through the fallbacks below.
                    cmd_status = "Incomplete Command"

                    ' The subquery uses LIKE with no wildcard, so it selects the commands1 row
                    ' whose cmd_index text equals cmdindex(1). Only the end_cmd child of the
                    ' matched command is searched for.
                    cmd = New OleDbCommand("SELECT * From commands2 WHERE commands2.command like '" & code & "' and ref in" & _
                           "(SELECT commands1.cmd_index  From commands1 WHERE commands1.cmd_index like '" & CStr(cmdindex(1)) & "') ", Connection)
                    reader2 = cmd.ExecuteReader()


                    If (reader2.HasRows) Then
                        ' An end_cmd child makes the bare command complete. The config calls
                        ' receive an empty word because no second-level value was typed.
                        cmd_status = ""

                        'Finds the readonly variables
                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(SQL)

                        route_vb_string = ""


                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, route_vb_string, "") = False Then
                                statementpathcheck = False
                                reader2.Close()
                                reader.Close()
                                Return statementpathcheck
                            End If
                        Else
                            config_modify(routvbles, route_vb_string, "")
                        End If
                    Else    'case incase if<end command not found> and <leaf statement>
                        ' Without end_cmd, edit on a leaf is an error. A row whose
                        ' nextcmd_same_hierarchy is False is accepted for any verb except set. In
                        ' all other cases the status stays "Incomplete Command".
                        If cmd_typed_split(0) = "edit" And reader!leaf_stmt = True Then
                            cmd_status = "Synatx error,cannot move to that hiererchy"
                        ElseIf reader!nextcmd_same_hierarchy = False And cmd_typed_split(0) <> "set" Then
                            cmd_status = ""
                        End If
                    End If
                    ' The inner reader is closed before the outer reader that still holds the
                    ' first-level row.
                    reader2.Close()
                End If
                reader.Close()

            End If
            ' Reached for the single-match case, including after the second level has run and may
            ' have cleared statementpathcheck.
            Return statementpathcheck
        End If
        ' Reached when no row matched or the match was ambiguous.
        Return False

    End Function


    ''' <summary>
    ''' Resolves cmd_typed_split(2) among the commands2 children of cmdindex(1), repeating the
    ''' first-level flow one word deeper. It has two fallbacks: one for typed values that fit a
    ''' placeholder row, and one for the exact words rip and ospf.
    ''' </summary>
    Private Sub check_commandinsecondlevel()

        Dim sub_level_cmd2 As String
        Dim sub_level_cmd3 As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim readerrow As Integer
        Dim findcmd2 As String
        Dim route_vb_string As String
        Dim i As Integer
        Dim ref As String
        Dim cmdname_arr As String
        Dim LeafStmt As Boolean
        Dim Hiearchy As Boolean


        ' The raw word is kept for the exact rip/ospf comparison, while the escaped copy with % is
        ' used for the prefix query.
        findcmd2 = cmd_typed_split(2)
        sub_level_cmd2 = Replace(cmd_typed_split(2), "'", "''") & "%"
        sub_level_cmd3 = "SELECT * From commands2 WHERE commands2.command like '" & sub_level_cmd2 & "' and ref in" & _
                          "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "') "


        cmd = New OleDbCommand(sub_level_cmd3, Connection)
        reader = cmd.ExecuteReader()
        readerrow = 0

        While reader.Read
            readerrow = readerrow + 1
        End While

        reader.Close()


        If readerrow = 0 Then
            ' No keyword starts with the word, so it is tried as a value for one of the
            ' placeholder children.
            checkfor_anglebracfor_seclevel()

        ElseIf readerrow >= 2 Then
            'Just included incase of ambigious command for rout 
            If findcmd2 = "rip" Or findcmd2 = "ospf" Then
                condcheckfor_ambiguscommand_seclevel()
            Else
                cmd_status = "Ambigiuos Command"
            End If

        ElseIf readerrow = 1 Then
            cmd = New OleDbCommand(sub_level_cmd3, Connection)
            reader = cmd.ExecuteReader()
            reader.Read()
            cmd_status = ""

            ' Fields are read by name here, and cmdindex(2) is stored for the commands3 queries of
            ' deeper levels.
            commands(1) = reader.Item("command")
            cmd_smae_hier(1) = reader.Item("nextcmd_same_hierarchy")
            blnLeafStmt(1) = reader.Item("leaf_stmt")
            cmdindex(2) = reader.Item("cmd_index")

            ' The level index 1 passed here is the same slot just filled in cmd_smae_hier and
            ' blnLeafStmt.
            ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1)

            'Finds the readonly variables
            For i = 0 To UBound(routvbles)
                routvbles(i) = ""
            Next
            find_rout_vbles(sub_level_cmd3)

            route_vb_string = ""

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, route_vb_string, cmd_typed_split(2)) = False Then
                    statementpathcheck = False
                    reader.Close()
                    Return
                End If
            Else
                config_modify(routvbles, route_vb_string, cmd_typed_split(2))
            End If


            ' UBound above 2 means a third word follows, so the row must have children for the
            ' path to continue.
            If reader!nextlevel = True And UBound(cmd_typed_split) > 2 Then
                cmdindex(2) = reader.Item("cmd_index")
                LeafStmt = reader.Item("leaf_stmt")
                check_commandinthirdlevel(LeafStmt)

            ElseIf reader!nextlevel = False And UBound(cmd_typed_split) >= 3 Then
                cmd_status = "Command Not Found"

            ElseIf reader!nextlevel = False And UBound(cmd_typed_split) = 2 Then
                If cmd_typed_split(0) = "edit" And reader!leaf_stmt = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"

                Else
                    cmd_status = ""
                    ' AddStatement is named from the first-level flags. For a non-leaf row sharing
                    ' its hierarchy, commands(0) "a" and commands(1) "b" give "a b". For a
                    ' non-leaf row opening a new hierarchy, only "a" is stored. A leaf first-level
                    ' row records nothing.
                    If cmd_smae_hier(0) = True And blnLeafStmt(0) = False Then      'storing commands and arguments for same hierarchy stmts
                        ref = ""
                        cmdname_arr = commands(0) & " " & commands(1)
                        AddStatement(ref, cmdname_arr)
                    ElseIf cmd_smae_hier(0) = False And blnLeafStmt(0) = False Then  'storing commands and arguments for different hierarchy stmts
                        ref = ""
                        cmdname_arr = commands(0)
                        AddStatement(ref, cmdname_arr)
                    End If

                    'Finds the readonly variables
                    For i = 0 To UBound(routvbles)
                        routvbles(i) = ""
                    Next
                    find_rout_vbles(sub_level_cmd3)
                    route_vb_string = ""

                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        ' Unlike the earlier check, a rename failure here only clears
                        ' statementpathcheck, and the sub still closes the reader and ends
                        ' normally.
                        If config_rename_check(routvbles, route_vb_string, cmd_typed_split(2)) = False Then
                            statementpathcheck = False
                        End If
                    Else
                        config_modify(routvbles, route_vb_string, cmd_typed_split(2))
                    End If
                End If

            ElseIf reader!nextlevel = True And UBound(cmd_typed_split) = 2 Then

                LeafStmt = reader.Item("leaf_stmt")
                Hiearchy = reader.Item("nextcmd_same_hierarchy")

                ' Two words naming a row that expects children: the end_cmd lookup decides between
                ' complete and incomplete, using this row's leaf and same-hierarchy flags.
                checkfor_endcommandin_thirdlevel(LeafStmt, Hiearchy)

            End If
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Resolves an ambiguous rip or ospf second word by choosing the commands2 row under
    ''' cmdindex(1) whose command equals the word. It then runs the same storing, config and
    ''' branching steps as the single-match path of check_commandinsecondlevel.
    ''' </summary>
    Private Sub condcheckfor_ambiguscommand_seclevel()
        Dim SecLvlNode As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim ref As String
        Dim cmdname_arr As String
        Dim LeafStmt As Boolean
        Dim blnChkHier As Boolean
        Dim i As Integer
        Dim route_vb_string As String


        SecLvlNode = Replace(cmd_typed_split(2), "'", "''")

        ' With no % in the pattern, only the exact command name matches, so rows that merely begin
        ' with the same letters are excluded.
        Dim ThirdLvlCmd As String = "SELECT * From commands2 WHERE commands2.command = '" & SecLvlNode & "' and ref in" & _
            "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "') "

        cmd = New OleDbCommand(ThirdLvlCmd, Connection)
        reader = cmd.ExecuteReader()
        ' The row is read directly, because the caller comes here only after the prefix query
        ' found two or more rows for this word.
        reader.Read()
        cmd_status = ""

        commands(1) = reader.Item("command")
        cmd_smae_hier(1) = reader.Item("nextcmd_same_hierarchy")
        blnLeafStmt(1) = reader.Item("leaf_stmt")
        cmdindex(2) = reader.Item("cmd_index")

        ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1)

        'Finds the readonly variables
        For i = 0 To UBound(routvbles)
            routvbles(i) = ""
        Next
        find_rout_vbles(ThirdLvlCmd)

        route_vb_string = ""

        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
            If config_rename_check(routvbles, route_vb_string, cmd_typed_split(2)) = False Then
                statementpathcheck = False
                reader.Close()
                Return
            End If
        Else
            config_modify(routvbles, route_vb_string, cmd_typed_split(2))
        End If

        ' The branches below follow the same word-count thresholds as the second level: more than
        ' two words continue deeper, and exactly two end here.
        If reader!nextlevel = True And UBound(cmd_typed_split) > 2 Then
            cmdindex(2) = reader.Item("cmd_index")
            LeafStmt = reader.Item("leaf_stmt")
            check_commandinthirdlevel(LeafStmt)

        ElseIf reader!nextlevel = False And UBound(cmd_typed_split) >= 3 Then
            cmd_status = "Command Not Found"

        ElseIf reader!nextlevel = False And UBound(cmd_typed_split) = 2 Then
            If cmd_typed_split(0) = "edit" And reader!leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"

            Else
                cmd_status = ""
                If cmd_smae_hier(0) = True And blnLeafStmt(0) = False Then      'storing commands and arguments for same hierarchy stmts
                    ref = ""
                    cmdname_arr = commands(0) & " " & commands(1)
                    AddStatement(ref, cmdname_arr)
                ElseIf cmd_smae_hier(0) = False And blnLeafStmt(0) = False Then     'storing commands and arguments for different hierarchy stmts
                    ref = ""
                    cmdname_arr = commands(0)
                    AddStatement(ref, cmdname_arr)
                End If

                'Finds the readonly variables
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(ThirdLvlCmd)
                route_vb_string = ""

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, route_vb_string, cmd_typed_split(2)) = False Then
                        statementpathcheck = False
                    End If
                Else
                    config_modify(routvbles, route_vb_string, cmd_typed_split(2))
                End If
            End If

        ElseIf reader!nextlevel = True And UBound(cmd_typed_split) = 2 Then 'check in third level

            LeafStmt = reader.Item("leaf_stmt")
            blnChkHier = reader.Item("nextcmd_same_hierarchy")
            checkfor_endcommandin_thirdlevel(LeafStmt, blnChkHier)

        End If
        reader.Close()

    End Sub

    ''' <summary>
    ''' Decides whether two typed words naming a row with children form a complete command. The
    ''' status starts as "Incomplete Command" and is cleared when commands3 holds an end_cmd row
    ''' under cmdindex(2), itself under cmdindex(1). The parameters are the second-level row's leaf
    ''' and same-hierarchy flags, read by the caller.
    ''' </summary>
    Private Sub checkfor_endcommandin_thirdlevel(ByVal leafstmt As Boolean, ByVal nxtcmdher As Boolean)

        Dim SQL_thirdlvl As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        Dim code As String
        Dim route_vb_string As String
        Dim ref As String
        Dim cmdname_arr As String
        Dim i As Integer

        code = "end_cmd"
        cmd_status = "Incomplete Command"

        'below query used to check if end command exist
        SQL_thirdlvl = "SELECT * From commands3 WHERE commands3.command like '" & code & "' and ref in" & _
              "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in" & _
               "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "')) "


        cmd = New OleDbCommand(SQL_thirdlvl, Connection)
        reader = cmd.ExecuteReader()


        If (reader.HasRows) Then
            cmd_status = ""
            ' When the command is complete, the path is recorded from the first-level flags in the
            ' same way as in the second level. The config call then gets an empty word because
            ' nothing follows.
            If cmd_smae_hier(0) = True And blnLeafStmt(0) = False Then      'storing commands and arguments for same hierarchy stmts
                ref = ""
                cmdname_arr = commands(0) & " " & commands(1)
                AddStatement(ref, cmdname_arr)
            ElseIf cmd_smae_hier(0) = False And blnLeafStmt(0) = False Then     'storing commands and arguments for different hierarchy stmts
                ref = ""
                cmdname_arr = commands(0)
                AddStatement(ref, cmdname_arr)
            End If
            'Finds the readonly variables
            For i = 0 To UBound(routvbles)
                routvbles(i) = ""
            Next
            find_rout_vbles(SQL_thirdlvl)

            route_vb_string = ""


            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, route_vb_string, "") = False Then
                    statementpathcheck = False
                End If

            Else

                config_modify(routvbles, route_vb_string, "")

            End If

        ElseIf cmd_typed_split(0) = "edit" And leafstmt = True Then  'case incase if<end command not found> and <leaf statement>

            cmd_status = "Synatx error,cannot move to that hiererchy"
        ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
            cmd_status = ""
        End If
        reader.Close()

    End Sub


    ''' <summary>
    ''' Used when no commands2 keyword starts with the second word. It scans the placeholder
    ''' children of cmdindex(1), meaning rows whose command begins with "&lt;", and takes the first
    ''' one whose pattern identfier_syntax_validate accepts for the typed value. If none validates,
    ''' cmd_status keeps the identifier syntax error set below.
    ''' </summary>
    Private Sub checkfor_anglebracfor_seclevel()
        Dim SecLvlNode As String
        Dim reader As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim reader3 As OleDbDataReader
        Dim cmd3 As OleDbCommand
        Dim LeafStmt As Boolean
        Dim i As Integer
        Dim str_angbrac As String
        Dim code As String
        Dim route_vb_string As String

        Dim cmdname As String
        Dim cmdvalue As String
        Dim validt As Boolean

        str_angbrac = "<%"
        code = "end_cmd"
        ' Built from the first-level word, not the second, because the end_cmd query below finds
        ' the parent commands1 row by command name.
        SecLvlNode = Replace(cmd_typed_split(1), "'", "''") & "%"
        cmd_status = "syntax error, expecting <identifier>."

        Dim sub_level_cmd3 As String = "SELECT * From commands2 WHERE command like '" & str_angbrac & "' and ref in" & _
                                       "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & CStr(cmdindex(1)) & "') "

        cmd = New OleDbCommand(sub_level_cmd3, Connection)
        reader = cmd.ExecuteReader()

        ' Each accepted row leaves the loop, either through one of the exits or after the
        ' third-level call. Rejected rows let the scan continue to the next placeholder.
        While (reader.Read)

            cmdname = reader.Item("command")
            cmdvalue = cmd_typed_split(2)

            validt = identfier_syntax_validate(cmdname, cmdvalue)

            If (validt) Then

                ' The typed value, not the placeholder text, is stored as commands(1). cmdindex(2)
                ' is set only in the branches that look up children.
                commands(1) = cmd_typed_split(2)
                cmd_smae_hier(1) = reader.Item("nextcmd_same_hierarchy")
                blnLeafStmt(1) = reader.Item("leaf_stmt")

                ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1)

                'Finds the readonly variables
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(sub_level_cmd3)

                route_vb_string = ""

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, route_vb_string, cmd_typed_split(2)) = False Then
                        statementpathcheck = False
                        reader.Close()
                        Return
                    End If

                Else
                    config_modify(routvbles, route_vb_string, cmd_typed_split(2))
                End If

                ' UBound of 2 or less means the value is the last word, so a row expecting
                ' children must have an end_cmd child to be complete.
                If reader!nextlevel = True And UBound(cmd_typed_split) <= 2 Then


                    cmd_status = "Incomplete Command"
                    cmdindex(2) = reader.Item("cmd_index")

                    'below query used to check if end command exist
                    Dim SQL_thirdlvl As String = "SELECT * From commands3 WHERE commands3.command like '" & code & "' and ref in" & _
                                               "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & CStr(cmdindex(2)) & "' and ref in" & _
                                               "(select commands1.cmd_index from commands1 where commands1.command like '" & SecLvlNode & "' )) "

                    cmd3 = New OleDbCommand(SQL_thirdlvl, Connection)
                    reader3 = cmd3.ExecuteReader()


                    If (reader3.HasRows) Then
                        cmd_status = ""
                        'Finds the readonly variables
                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(SQL_thirdlvl)

                        route_vb_string = ""

                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, route_vb_string, "") = False Then
                                statementpathcheck = False
                                reader3.Close()
                                reader.Close()
                                Return
                            End If
                        Else
                            config_modify(routvbles, route_vb_string, "")
                        End If

                    Else

                        ' These are the same fallbacks as the first level, applied to the
                        ' placeholder row's flags.
                        If cmd_typed_split(0) = "edit" And reader!leaf_stmt = True Then 'case incase if<end command not found> and <leaf statement>

                            cmd_status = "Synatx error,cannot move to that hiererchy"

                        ElseIf reader!nextcmd_same_hierarchy = False And cmd_typed_split(0) <> "set" Then
                            cmd_status = ""

                        End If

                    End If

                    reader3.Close()
                    Exit While

                ElseIf reader!nextlevel = False And UBound(cmd_typed_split) >= 3 Then
                    ' Extra words after a value row that has no children leave the identifier
                    ' syntax error message in place.
                    Exit While

                ElseIf reader!nextlevel = False And UBound(cmd_typed_split) = 2 Then
                    cmd_status = ""
                    Exit While
                ElseIf reader!nextlevel = True And UBound(cmd_typed_split) > 2 Then
                    cmd_status = ""
                End If


                ' Only the case of a row with children followed by more words reaches this point,
                ' because every other accepted branch has already left the loop.
                If reader!nextlevel = True Then
                    cmdindex(2) = reader.Item("cmd_index")
                    LeafStmt = reader.Item("leaf_stmt")
                    check_commandinthirdlevel(LeafStmt)
                    Exit While
                End If


            End If

        End While

        reader.Close()

    End Sub

End Module
