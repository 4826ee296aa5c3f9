' Resolves the fifth and sixth words of a typed command against the commands5 and commands6
' tables. Each row in those tables points through its ref column to a parent cmd_index one level
' up, so every query nests sub-selects back to commands1 using the cmdindex values saved by
' earlier levels. A word is first matched as a prefix; if nothing matches, rows whose command
' starts with '<' are tried through identfier_syntax_validate. A matched row fills the module's
' per-level arrays, refreshes the route variables and passes a statement path to
' config_rename_check or config_modify, then either descends a level, checks for an end_cmd row
' when the words run out, or sets cmd_status. Results are reported only through shared state:
' cmd_status, statementpathcheck and the level arrays.
Imports System.Data.OleDb
Partial Module modsim

    'Searches the 5th Level of commands for a match
    'The Commands table maintains a list of commands at every level
    Private Sub check_commandinfifthlevel(ByVal leaf_stmt As Boolean)
        'Creating a String for the Command for SQL Display
        Dim command As String = Replace(cmd_typed_split(5), "'", "''") & "%"
        ' cmd_typed_split(0) is the verb and cmd_typed_split(5) is the fifth word. The pattern
        ' above doubles single quotes so the word stays inside the SQL literal, and appends % so
        ' an abbreviation matches every level-5 command it begins (typing o'x gives o''x%).
        Dim cmdcheck As Integer = 0
        Dim sql As String
        Dim reader_Interface As OleDbDataReader
        ' The status starts pessimistic; each branch below replaces it with the actual outcome.
        cmd_status = "Command Not Found"
        ' The word is looked up unless the previous level is a leaf and the verb is edit, because
        ' edit cannot move below a leaf; that case falls to the Else at the end.
        If Not leaf_stmt Or Not cmd_typed_split(0) = "edit" Then

            ' Only level-5 rows under the level-4 row chosen earlier are accepted, and that row
            ' must in turn hang under cmdindex(3), cmdindex(2) and cmdindex(1), so the same word
            ' under a different parent is not found. For example, if two commands here start with
            ' int, typing int returns two rows.
            sql = "SELECT * From commands5 WHERE commands5.command like '" & command _
            & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) _
            & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & _
            "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
               cmdindex(1) & "')))) "
            'Executing an ADO.NET command for finding the command in the 5th level

            Dim Command_Interface1 As OleDbCommand = New OleDbCommand(sql, Connection)
            ' The first reader only counts rows; with exactly one match the same query is run
            ' again below to read its columns.
            reader_Interface = Command_Interface1.ExecuteReader()
            'cmdcheck-if there is no match for input command with DB command cmdcheck=0
            'If there are more than  1 match cmdcheck is >1
            While reader_Interface.Read
                cmdcheck = cmdcheck + 1
            End While
            reader_Interface.Close()
            ' With no prefix match the status assumes a placeholder was expected, and the
            ' angle-bracket check may clear it or leave it as is.
            If cmdcheck = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_fifthlevel()
            ElseIf cmdcheck >= 2 Then
                'if there is an ambigous command
                cmd_status = "Ambigiuos Command"
            ElseIf cmdcheck = 1 Then

                'OleDB COnnection overflow exception Was occured here only When previously opened instance for reader_Interface.Close() was commented
                Dim Command_Interface5th As OleDbCommand = New OleDbCommand(sql, Connection)

                ' Reopens the identical query because the counting reader is already closed; Read
                ' positions it on the single matching row.
                reader_Interface = Command_Interface5th.ExecuteReader()
                reader_Interface.Read()

                cmd_status = ""
                'gets the remaining values for that command
                commands(4) = reader_Interface.Item("command")
                cmd_smae_hier(4) = reader_Interface.Item("nextcmd_same_hierarchy")
                blnLeafStmt(4) = reader_Interface.Item("leaf_stmt")
                cmdindex(5) = reader_Interface.Item("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)
                'Code for finding the variables of the hierarchy and check the validity
                Dim v As Integer
                ' routvbles is blanked before find_rout_vbles fills it from this level's query, so
                ' values from an earlier level or command cannot carry over.
                For v = 0 To UBound(routvbles)
                    routvbles(v) = ""
                Next
                find_rout_vbles(sql)
                ' The path holds words 1 to 3 and takes word 4 as well when level 3 has a
                ' same-hierarchy follower (cmd_smae_hier(2)) or level 4 is not a leaf. For set a b
                ' c d x this gives 'a b c d' or 'a b c', with x as the value passed on.
                Dim stmtpath As String = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
                If cmd_smae_hier(2) Or Not blnLeafStmt(3) Then
                    stmtpath = stmtpath & " " & cmd_typed_split(4)
                End If

                ' rename and annotate only validate the path; a failed check sets
                ' statementpathcheck to False and returns at once with cmd_status already empty.
                ' Every other verb writes through config_modify.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If Not config_rename_check(routvbles, stmtpath, cmd_typed_split(5)) Then
                        statementpathcheck = False
                        reader_Interface.Close()
                        Exit Sub
                    End If

                Else
                    config_modify(routvbles, stmtpath, cmd_typed_split(5))
                End If

                ' The row's nextlevel flag and the word count choose the outcome.
                ' UBound(cmd_typed_split) is the index of the last word, so 5 means this word was
                ' the last and anything above 5 means more words follow.
                If reader_Interface.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    'a Match found if match is found for command in 4th level, Then searches in 5th level cmdcheck is incremented
                    cmdindex(5) = reader_Interface.Item("cmd_index")
                    leaf_stmt = reader_Interface.Item("leaf_stmt")
                    ' Closed before descending so the sixth-level queries can open their own
                    ' readers on the shared Connection while this one is no longer in use.
                    reader_Interface.Close()

                    check_commandinsixthlevel(leaf_stmt)
                ElseIf reader_Interface.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then
                    ' A command with no deeper level cannot take a sixth word.
                    cmd_status = "Command Not Found"

                ElseIf reader_Interface.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    ' This was the last word and the command has no deeper level. edit cannot
                    ' enter a leaf; any other verb is complete, and the hierarchy, route variables
                    ' and path are worked out again before the config call.
                    If cmd_typed_split(0) = "edit" And reader_Interface.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else

                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)
                        For v = 0 To UBound(routvbles)
                            routvbles(v) = ""
                        Next
                        find_rout_vbles(sql)
                        stmtpath = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)

                        If cmd_smae_hier(2) Or Not blnLeafStmt(3) Then
                            stmtpath = stmtpath & " " & cmd_typed_split(4)
                        End If

                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If Not config_rename_check(routvbles, stmtpath, cmd_typed_split(5)) Then
                                statementpathcheck = False
                            Else

                            End If

                        Else
                            config_modify(routvbles, stmtpath, cmd_typed_split(5))
                        End If

                    End If


                ElseIf reader_Interface.Item("nextlevel") = True And UBound(cmd_typed_split) = 5 Then
                    ' The command has deeper levels but no words remain. It stays Incomplete
                    ' unless the sixth level holds an end_cmd row under cmdindex(5), which was set
                    ' from this row above.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = reader_Interface.Item("leaf_stmt")
                    Dim nxtcmdher As Boolean = reader_Interface.Item("nextcmd_same_hierarchy")
                    ' Closed before the end_cmd query opens another reader on the same Connection.
                    reader_Interface.Close()

                    checkfor_endcommandin_sixthlevel(leaf_stmt, nxtcmdher)
                End If
                ' Closes the reader in the branches that did not already close it before calling
                ' deeper.
                reader_Interface.Close()


            End If
        Else
            ' Reached when the previous level is a leaf and the verb is edit.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub

    ''' <summary>
    ''' Fallback when the fifth word matched no command by prefix. Rows whose command begins with
    ''' '&lt;' stand for user-supplied values, and each one is tried in order with
    ''' identfier_syntax_validate against the typed word; an accepted row drives the same path,
    ''' config and nextlevel steps as a direct match. If no row accepts the word, cmd_status keeps
    ''' the syntax-error text set by the caller.
    ''' </summary>
    Private Sub checkfor_anglebracfor_fifthlevel()
        ' '<%' selects every placeholder entry under the current level-4 command.
        Dim cmd_check As String = "<%"
        Dim command_inifixthlevel, cmd_check5 As String
        Dim reader_Interface As OleDbDataReader
        Dim leaf_stmt_6, nxtcmdher_6 As Boolean
        Dim sql_5th As String = "SELECT * From commands5 WHERE commands5.command like '" & cmd_check _
                & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) _
                & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & _
                "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                   cmdindex(1) & "')))) "

        Dim Command_Interfaceexec_fifthlev As OleDbCommand = New OleDbCommand(sql_5th, Connection)
        reader_Interface = Command_Interfaceexec_fifthlev.ExecuteReader()

        'gets the value of command from DB
        While reader_Interface.Read
            command_inifixthlevel = reader_Interface.Item("command")
            cmd_check5 = cmd_typed_split(5)
            If identfier_syntax_validate(command_inifixthlevel, cmd_check5) Then
                ' commands(4) keeps the user's word rather than the placeholder text read from the
                ' table.
                commands(4) = cmd_typed_split(5)

                cmd_smae_hier(4) = reader_Interface.Item("nextcmd_same_hierarchy")
                blnLeafStmt(4) = reader_Interface.Item("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)
                'Code for finding the variables of the hierarchy and check the validity
                Dim v As Integer
                For v = 0 To UBound(routvbles)
                    routvbles(v) = ""
                Next
                ' The route variables come from the placeholder query, which can return several
                ' rows, not only the row accepted here.
                find_rout_vbles(sql_5th)
                Dim stmtpath As String = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)

                If cmd_smae_hier(2) Or Not blnLeafStmt(3) Then
                    stmtpath = stmtpath & " " & cmd_typed_split(4)
                End If

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If Not config_rename_check(routvbles, stmtpath, cmd_typed_split(5)) Then
                        statementpathcheck = False
                        reader_Interface.Close()
                        Exit Sub
                    End If

                Else
                    config_modify(routvbles, stmtpath, cmd_typed_split(5))
                End If

                ' Here the index of the last word can only be 5, so this branch means the words
                ' ran out on a command with deeper levels. The status becomes Incomplete until the
                ' end_cmd check at level 6 decides, and the loop then ends.
                If reader_Interface.Item("nextlevel") = True And UBound(cmd_typed_split) <= 5 Then
                    cmd_status = "Incomplete Command"
                    'a Match found if match is found for command in 4th level, Then searches in 5th level cmdcheck is incremented
                    cmdindex(5) = reader_Interface.Item("cmd_index")
                    leaf_stmt_6 = reader_Interface.Item("leaf_stmt")
                    nxtcmdher_6 = reader_Interface.Item("nextcmd_same_hierarchy")

                    checkfor_endcommandin_sixthlevel(leaf_stmt_6, nxtcmdher_6)

                    Exit While
                ElseIf reader_Interface.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then

                    ' A placeholder with no deeper level but more words following keeps the
                    ' caller's syntax-error status.
                    Exit While
                ElseIf reader_Interface.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    ' A leaf placeholder on the last word makes the command complete.
                    cmd_status = ""

                    Exit While
                ElseIf reader_Interface.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then

                    ' More words follow a placeholder that has deeper levels. The status is
                    ' cleared, the block below descends, and check_commandinsixthlevel then sets
                    ' its own status. This branch does not leave the loop, so later placeholder
                    ' rows are still read.
                    cmd_status = ""
                End If
                'gets the value of nextlevel if has any more levels exist
                If reader_Interface.Item("nextlevel") = True Then
                    cmdindex(5) = reader_Interface.Item("cmd_index")
                    leaf_stmt_6 = reader_Interface.Item("leaf_stmt")
                    check_commandinsixthlevel(leaf_stmt_6)
                End If

            End If
        End While
        ' Reached after the loop ends or is left, including when no placeholder accepted the word.
        reader_Interface.Close()
    End Sub

    ''' <summary>
    ''' Called when the fifth word is the last one but its command has a deeper level. An end_cmd
    ''' row among the level-6 children of cmdindex(5) marks that the command may stop here.
    ''' </summary>
    Private Sub checkfor_endcommandin_sixthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim cmd_end As String = "end_cmd"
        'Next level has the end command at 6th level
        Dim sql As String = "SELECT * From commands6 WHERE commands6.command like '" & cmd_end _
                & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) _
                & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) _
             & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) _
             & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                   cmdindex(1) & "'))))) "

        Dim Command As OleDbCommand = New OleDbCommand(sql, Connection)
        Dim dataReader As OleDbDataReader
        dataReader = Command.ExecuteReader()
        ' With an end_cmd row the command is complete: the route variables come from the end_cmd
        ' query, and the configuration gets an empty value because no further word exists.
        If dataReader.HasRows Then
            cmd_status = ""
            Dim v As Integer
            For v = 0 To UBound(routvbles)
                routvbles(v) = ""
            Next
            find_rout_vbles(sql)
            ' Same path rule as for a fifth-level match: words 1 to 3, plus word 4 when
            ' cmd_smae_hier(2) is set or level 4 is not a leaf.
            Dim stmtpath As String = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
            If cmd_smae_hier(2) Or Not blnLeafStmt(3) Then
                stmtpath = stmtpath & " " & cmd_typed_split(4)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If Not config_rename_check(routvbles, stmtpath, "") Then
                    statementpathcheck = False
                Else

                End If
            Else
                config_modify(routvbles, stmtpath, "")
            End If

        Else
            ' Without end_cmd, edit on a leaf is refused. A command with no same-hierarchy
            ' follower is accepted for verbs other than set. Otherwise the caller's Incomplete
            ' Command status stays, so set on such a command remains incomplete.
            If cmd_typed_split(0) = "edit" And leaf_stmt Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And Not cmd_typed_split(0) = "set" Then
                cmd_status = ""
            End If
        End If
        ' Closed in both outcomes once the row check and config work are done.
        dataReader.Close()

    End Sub
    'For 5 level commands -Checks for the command and validates through end_cmd command
    Private Sub checkfor_endcommandin_fifthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        ' Same end_cmd test one level up: it looks for end_cmd among the level-5 children of
        ' cmdindex(4). The path is words 1 to 2, plus word 3 when cmd_smae_hier(1) is set or level
        ' 3 is not a leaf.
        Dim cmd_end As String = "end_cmd"
        Dim sql As String = "SELECT * From commands5 WHERE commands5.command like '" & cmd_end _
                & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) _
             & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) _
             & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                   cmdindex(1) & "')))) "

        Dim Command As OleDbCommand = New OleDbCommand(sql, Connection)
        Dim dataReader As OleDbDataReader
        dataReader = Command.ExecuteReader()
        ' With a match the command is complete and the configuration gets an empty value, as in
        ' the sixth-level version.
        If dataReader.HasRows Then
            cmd_status = ""
            Dim v As Integer
            For v = 0 To UBound(routvbles)
                routvbles(v) = ""
            Next
            find_rout_vbles(sql)
            Dim stmtpath As String = cmd_typed_split(1) & " " & cmd_typed_split(2)
            If cmd_smae_hier(1) Or Not blnLeafStmt(2) Then
                stmtpath = stmtpath & " " & cmd_typed_split(3)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If Not config_rename_check(routvbles, stmtpath, "") Then
                    statementpathcheck = False
                Else

                End If
            Else
                config_modify(routvbles, stmtpath, "")
            End If

        Else
            ' The outcomes without end_cmd match checkfor_endcommandin_sixthlevel: edit on a leaf
            ' is refused, a non-set verb with no same-hierarchy follower is accepted, and
            ' otherwise the caller's status is kept.
            If cmd_typed_split(0) = "edit" And leaf_stmt Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And Not cmd_typed_split(0) = "set" Then
                cmd_status = ""
            End If
        End If
        dataReader.Close()
    End Sub
    'To 6 level Commands
    Private Sub check_commandinsixthlevel(ByVal leaf_stmt As Boolean)

        ' Level-6 counterpart of check_commandinfifthlevel: the sixth word becomes a quote-doubled
        ' prefix pattern, and leaf_stmt is the flag of the fifth-level row that led here.
        Dim command As String = Replace(cmd_typed_split(6), "'", "''") & "%"
        Dim cmdcheck As Integer = 0
        cmd_status = "Command Not Found"
        'checks the condition that if leaf statement or not and checking the first word in the array whether it is a edit statement or not

        If Not leaf_stmt Or Not cmd_typed_split(0) = "edit" Then

            ' Adds commands5 to the chain, so the row's ref must equal cmdindex(5), the key stored
            ' when the fifth word matched.
            Dim sql As String = "SELECT * From commands6 WHERE commands6.command like '" & command _
                & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) _
         & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) _
         & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) _
         & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
               cmdindex(1) & "'))))) "

            Dim Command5_Interface As OleDbCommand = New OleDbCommand(sql, Connection)
            Dim reader_Interface As OleDbDataReader
            reader_Interface = Command5_Interface.ExecuteReader()
            'If the command does not match at DB for 6th level cmdcheck=0
            'If more than >1, The command in input is Ambiguous
            'If the command matches and is =1 then its a correct command
            While reader_Interface.Read
                ' Zero rows sends the word to the placeholder fallback, two or more make it
                ' ambiguous, and exactly one is read again below.
                cmdcheck = cmdcheck + 1
            End While
            reader_Interface.Close()
            If cmdcheck = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                ' The placeholder check at level 6 may clear or keep this syntax-error status.
                checkfor_anglebracfor_sixthlevel()

            ElseIf cmdcheck >= 2 Then
                'If the command is ambiguous
                cmd_status = "Ambigiuos Command"
            ElseIf cmdcheck = 1 Then
                'If command is found in DB


                Dim Command_Interface6th_level As OleDbCommand = New OleDbCommand(sql, Connection)
                ' Second run of the same query to read the single row, since the counting reader
                ' was closed.
                reader_Interface = Command_Interface6th_level.ExecuteReader()
                reader_Interface.Read()
                cmd_status = ""
                'if there are any other remaning values of command in DB
                commands(5) = reader_Interface.Item("command")
                ' A level-6 match fills slot 5 of commands, cmd_smae_hier and blnLeafStmt and slot
                ' 6 of cmdindex, the parent key for a seventh-level query.
                cmd_smae_hier(5) = reader_Interface.Item("nextcmd_same_hierarchy")
                blnLeafStmt(5) = reader_Interface.Item("leaf_stmt")
                cmdindex(6) = reader_Interface.Item("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)
                'Code for finding the variables of the hierarchy and check the validity
                Dim v As Integer
                For v = 0 To UBound(routvbles)
                    routvbles(v) = ""
                Next
                find_rout_vbles(sql)
                ' The path spans words 1 to 4 and adds word 5 when level 4 has a same-hierarchy
                ' follower (cmd_smae_hier(3)) or level 5 is not a leaf; the sixth word is the
                ' value.
                Dim stmtpath As String = cmd_typed_split(1) & " " & cmd_typed_split(2) _
                    & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)
                If cmd_smae_hier(3) Or Not blnLeafStmt(4) Then
                    stmtpath = stmtpath & " " & cmd_typed_split(5)

                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If Not config_rename_check(routvbles, stmtpath, cmd_typed_split(6)) Then
                        statementpathcheck = False
                        reader_Interface.Close()
                        Exit Sub
                    End If

                Else
                    config_modify(routvbles, stmtpath, cmd_typed_split(6))

                End If
                'Checking if there are any other levels left for that command in DB and pass is another level available
                'Same as above....
                If reader_Interface.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    ' More words follow a command with deeper levels, so the reader is closed and
                    ' the seventh word is resolved by check_commandinseventhlevel.
                    cmdindex(6) = reader_Interface.Item("cmd_index")

                    leaf_stmt = reader_Interface.Item("leaf_stmt")
                    reader_Interface.Close()
                    check_commandinseventhlevel(leaf_stmt)

                ElseIf reader_Interface.Item("nextlevel") = False And UBound(cmd_typed_split) >= 7 Then
                    ' A command with no deeper level cannot take a seventh word.
                    cmd_status = "Command Not Found"
                ElseIf reader_Interface.Item("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    ' This was the last word on a leaf: edit is refused, and other verbs repeat
                    ' the hierarchy, route-variable and config steps.
                    If cmd_typed_split(0) = "edit" And reader_Interface.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"

                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)
                        For v = 0 To UBound(routvbles)
                            routvbles(v) = ""
                        Next
                        find_rout_vbles(sql)
                        stmtpath = cmd_typed_split(1) & " " & cmd_typed_split(2) _
                        & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)

                        If cmd_smae_hier(3) Or Not blnLeafStmt(4) Then
                            stmtpath = stmtpath & " " & cmd_typed_split(5)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If Not config_rename_check(routvbles, stmtpath, cmd_typed_split(6)) Then
                                statementpathcheck = False
                            Else

                            End If
                        Else
                            config_modify(routvbles, stmtpath, cmd_typed_split(6))
                        End If
                    End If
                ElseIf reader_Interface.Item("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    'if there are other remaining levels
                    cmd_status = "Incomplete Command"
                    ' The sixth word is the last but deeper levels exist; the result then rests on
                    ' checkfor_endcommandin_seventhlevel, called with this row's leaf and
                    ' same-hierarchy flags.
                    Dim nxtcmdher_five As Boolean
                    leaf_stmt = reader_Interface.Item("leaf_stmt")
                    nxtcmdher_five = reader_Interface.Item("nextcmd_same_hierarchy")

                    reader_Interface.Close()
                    checkfor_endcommandin_seventhlevel(leaf_stmt, nxtcmdher_five)

                End If
                ' Closes the reader in the branches that did not close it earlier.
                reader_Interface.Close()

            End If
        Else
            ' Reached when the fifth-level command is a leaf and the verb is edit.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub

    ''' <summary>
    ''' Placeholder fallback for the sixth word, mirroring checkfor_anglebracfor_fifthlevel under
    ''' cmdindex(5). If no '&lt;' row accepts the word, cmd_status keeps the caller's syntax-error
    ''' text.
    ''' </summary>
    Private Sub checkfor_anglebracfor_sixthlevel()
        Dim cmd_check As String = "<%"
        Dim command_inifith, cmd_check6 As String

        Dim sql As String = "SELECT * From commands6 WHERE commands6.command like '" & cmd_check _
                    & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) _
             & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) _
             & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) _
             & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                   cmdindex(1) & "'))))) "
        Dim Command_Interface As OleDbCommand = New OleDbCommand(sql, Connection)
        Dim reader_Interface As OleDbDataReader
        reader_Interface = Command_Interface.ExecuteReader()

        While reader_Interface.Read
            command_inifith = reader_Interface.Item("command")
            cmd_check6 = cmd_typed_split(6)
            If identfier_syntax_validate(command_inifith, cmd_check6) Then
                ' Stores the typed value, not the placeholder text, as the level-6 command.
                commands(5) = cmd_typed_split(6)
                cmd_smae_hier(5) = reader_Interface.Item("nextcmd_same_hierarchy")
                blnLeafStmt(5) = reader_Interface.Item("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)
                'Code for finding the varibles of the hierarchy and check the validity
                Dim v As Integer
                For v = 0 To UBound(routvbles)
                    routvbles(v) = ""
                Next
                find_rout_vbles(sql)
                Dim stmtpath As String = cmd_typed_split(1) & " " & cmd_typed_split(2) _
                    & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)
                If cmd_smae_hier(3) Or Not blnLeafStmt(4) Then
                    stmtpath = stmtpath & " " & cmd_typed_split(5)

                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If Not config_rename_check(routvbles, stmtpath, cmd_typed_split(6)) Then
                        statementpathcheck = False
                        reader_Interface.Close()
                        Exit Sub
                    Else
                    End If

                Else
                    config_modify(routvbles, stmtpath, cmd_typed_split(6))
                End If
                Dim leaf_stmt_six As Boolean
                ' Every branch but the last leaves the loop. The last one, with more words after a
                ' command that has deeper levels, clears the status and descends in the block
                ' below while the loop continues.
                If reader_Interface.Item("nextlevel") = True And UBound(cmd_typed_split) <= 6 Then
                    cmd_status = "Incomplete Command"

                    cmdindex(6) = reader_Interface.Item("cmd_index")
                    leaf_stmt_six = reader_Interface.Item("leaf_stmt")
                    Dim nxtcmdher_six As Boolean
                    nxtcmdher_six = reader_Interface.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_seventhlevel(leaf_stmt_six, nxtcmdher_six)
                    Exit While
                ElseIf reader_Interface.Item("nextlevel") = False And UBound(cmd_typed_split) >= 7 Then
                    Exit While
                ElseIf reader_Interface.Item("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    cmd_status = ""
                    Exit While
                ElseIf reader_Interface.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then

                    cmd_status = ""
                End If
                ' Only the last branch above arrives here with nextlevel True; cmdindex(6) is set
                ' so the seventh-level query filters on this row.
                If reader_Interface.Item("nextlevel") = True Then
                    cmdindex(6) = reader_Interface.Item("cmd_index")
                    leaf_stmt_six = reader_Interface.Item("leaf_stmt")
                    check_commandinseventhlevel(leaf_stmt_six)

                End If
            End If
        End While
        ' Reached after the loop ends or is left, whether or not any placeholder accepted the
        ' word.
        reader_Interface.Close()

    End Sub


End Module
