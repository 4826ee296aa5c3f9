' Resolves the tenth and eleventh words of a typed configuration command, and end markers at
' levels nine to eleven, against the tables commands1 to commands11, where each row's ref points
' at the cmd_index of its parent row. Every lookup nests one subquery per earlier level, so a row
' is accepted only beneath the exact chain of indices already stored in cmdindex. A matched
' keyword or placeholder row records its text, same-hierarchy flag and leaf flag in the per-level
' arrays and refreshes routvbles through find_rout_vbles. It then either checks a rename/annotate
' path or applies the change through config_modify. Results go out through the shared cmd_status
' and statementpathcheck. The tenth-level placeholder handler chains into the eleventh-level
' keyword lookup, which falls back to the eleventh-level placeholder handler when no keyword
' matches.
Imports System.Data.OleDb

Partial Module modsim

    ''' <summary>
    ''' Looks up the eleventh typed word among the level-11 keywords under the recorded path. Word n
    ''' of cmd_typed_split (word 0 is the verb) maps to table commands n and to cmdindex(n), while
    ''' commands, cmd_smae_hier and blnLeafStmt use slot n-1, so this level writes slot 10.
    ''' </summary>
    Private Sub check_commandineleventhlevel(ByVal leaf_stmt As Boolean)
        ' Single quotes are doubled so the word cannot close the SQL string literal. The trailing
        ' % makes the LIKE a prefix match, so a typed "int" matches any keyword beginning with
        ' those letters.
        Dim command_inputed As String = Replace(cmd_typed_split(11), "'", "''") & "%"
        Dim statement As String
        Dim cp As Integer
        cmd_status = "Command Not Found"
        ' Only the combination of an edit verb and a leaf parent is refused; any other verb, or a
        ' non-leaf parent, may continue to this level.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Each nested IN clause ties a level's ref to the cmd_index chosen at the level above,
            ' so only children of the path cmdindex(1) to cmdindex(10) are considered.
            statement = "SELECT * From commands11 WHERE commands11.command like '" & command_inputed & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) "
            Dim cmd As OleDbCommand
            Dim cmdrd As OleDbDataReader
            cmd = New OleDbCommand(statement, Connection)
            cmdrd = cmd.ExecuteReader
            ' Rows are only counted here; the number of prefix matches decides between no match,
            ' ambiguity and a unique keyword.
            While cmdrd.Read()
                cp = cp + 1
            End While
            cmdrd.Close()
            ' With no keyword match the word may still be a value for a placeholder, so the
            ' placeholder rows at this level are tried. The syntax error stays unless one of them
            ' accepts the word.
            If cp = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_eleventhlevel()

            ElseIf cp >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf cp = 1 Then
                cmd_status = ""
                ' The first reader was consumed and closed while counting, so the same query is
                ' run again to read the single matching row.
                cmd = New OleDbCommand(statement, Connection)
                cmdrd = cmd.ExecuteReader
                cmdrd.Read()
                ' The stored text is the full keyword from the table, not the possibly abbreviated
                ' typed word.
                commands(10) = cmdrd("command")
                cmd_smae_hier(10) = cmdrd("nextcmd_same_hierarchy")
                blnLeafStmt(10) = cmdrd("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(10), blnLeafStmt(10), 10)

                For a = 0 To UBound(routvbles)
                    routvbles(a) = ""
                Next
                find_rout_vbles(statement)
                ' The configuration path is built from words 1 to 9. Word 10 is added only when
                ' level 9 continues at the same hierarchy or level 10 is not a leaf; a leaf at
                ' level 10 under a level 9 without a same-hierarchy follower gives a nine-word
                ' path.
                Dim formatted As String = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8) & " " & cmd_typed_split(9)

                If cmd_smae_hier(8) = True Or blnLeafStmt(9) = False Then
                    formatted = formatted & " " & cmd_typed_split(10)
                End If
                ' rename and annotate only validate the path, and a failed check clears
                ' statementpathcheck. Other verbs pass the path with word 11 as the value to
                ' config_modify.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, formatted, cmd_typed_split(11)) = False Then
                        statementpathcheck = False

                    Else
                    End If
                Else
                    config_modify(routvbles, formatted, cmd_typed_split(11))
                End If
            End If
        Else
            ' Reached when edit tries to enter below a leaf statement; no lookup is made.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Checks whether commands11 holds an end_cmd marker under cmdindex(1) to cmdindex(10), meaning
    ''' the command may legally stop after word 10.
    ''' </summary>
    Private Sub checkfor_endcommandin_eleventhlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        ' No wildcard is appended, so the LIKE matches the marker text exactly.
        Dim command_inputed As String = "end_cmd"
        Dim statement As String = "SELECT * From commands11 WHERE commands11.command like '" & command_inputed & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) "
        Dim cmd As OleDbCommand = New OleDbCommand(statement, Connection)
        Dim cmdrd As OleDbDataReader = cmd.ExecuteReader
        ' Only the existence of a marker row matters; no column is read from it.
        If cmdrd.HasRows = True Then
            cmd_status = ""
            For a = 0 To UBound(routvbles)
                routvbles(a) = ""
            Next
            find_rout_vbles(statement)
            ' The path here is words 1 to 8, with word 9 added when level 8 continues at the same
            ' hierarchy or level 9 is not a leaf, and an empty value is passed on.
            Dim formatted As String = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8)
            If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                formatted = formatted & " " & cmd_typed_split(9)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, formatted, "") = False Then
                    statementpathcheck = False
                Else
                End If
            Else
                config_modify(routvbles, formatted, "")
            End If
        Else
            ' Without a marker, edit on a leaf is refused. When the level has no same-hierarchy
            ' follower and the verb is not set, the status is cleared. Otherwise cmd_status keeps
            ' whatever the caller set.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If

        End If
    End Sub
    ''' <summary>
    ''' Tries the tenth typed word against the level-10 placeholder rows. For each placeholder that
    ''' accepts it, the word is recorded and the configuration applied, and the code decides whether
    ''' parsing stops here or continues at level 11.
    ''' </summary>
    Private Sub checkfor_anglebracfor_tenthlevel()
        ' The pattern selects every row whose command text starts with <, that is, the value
        ' placeholders rather than keywords.
        Dim command_inputed As String = "<%"
        Dim command As String

        Dim cmd_split As String
        Dim formatted As String
        ' The nesting stops at commands9 because level-10 rows hang from the path cmdindex(1) to
        ' cmdindex(9).
        Dim stmt As String = "SELECT * From commands10 WHERE commands10.command like '" & command_inputed & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "
        Dim cmd As OleDbCommand = New OleDbCommand(stmt, Connection)
        Dim cmdrd As OleDbDataReader = cmd.ExecuteReader

        While cmdrd.Read()
            command = cmdrd("command")
            cmd_split = cmd_typed_split(10)

            ' identfier_syntax_validate judges the typed word against the placeholder text. Rows
            ' that reject it are skipped, and the loop moves on to the next placeholder.
            If identfier_syntax_validate(command, cmd_split) = True Then
                ' Unlike the keyword lookup, the typed value itself is stored, since the
                ' placeholder text is not what was entered.
                commands(9) = cmd_typed_split(10)
                cmd_smae_hier(9) = cmdrd("nextcmd_same_hierarchy")
                blnLeafStmt(9) = cmdrd("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)
                For a = 0 To UBound(routvbles)
                    routvbles(a) = ""
                Next
                find_rout_vbles(stmt)
                ' Path of words 1 to 8, plus word 9 when level 8 continues at the same hierarchy
                ' or level 9 is not a leaf; word 10 is passed separately as the value.
                formatted = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8)
                If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                    formatted = formatted & " " & cmd_typed_split(9)
                End If
                ' A failed rename/annotate check leaves at once with statementpathcheck cleared,
                ' skipping the status logic below.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, formatted, cmd_typed_split(10)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    End If

                Else
                    config_modify(routvbles, formatted, cmd_typed_split(10))

                End If
                ' nextlevel says whether the placeholder can be followed by more words, and
                ' UBound(cmd_typed_split) is the number of words after the verb. For example,
                ' UBound 10 means the verb plus ten words, so the command ends on this value.
                If cmdrd("nextlevel") = True And UBound(cmd_typed_split) <= 10 Then
                    ' A placeholder that expects more words but is typed last is incomplete. Edit
                    ' on a leaf is refused instead, and a row with no same-hierarchy follower is
                    ' accepted as complete unless the verb is set.
                    cmd_status = "Incomplete Command"
                    If cmd_typed_split(0) = "edit" And cmdrd("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    ElseIf cmdrd("nextcmd_same_hierarchy") = False And cmd_typed_split(0) <> "set" Then
                        cmd_status = ""
                        Exit While
                    End If

                ElseIf cmdrd("nextlevel") = False And UBound(cmd_typed_split) >= 11 Then
                    cmd_status = "Command Not Found"
                    Exit While
                ElseIf cmdrd("nextlevel") = False And UBound(cmd_typed_split) = 10 Then
                    If cmd_typed_split(0) = "edit" And cmdrd("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                    End If
                    Exit While
                ElseIf cmdrd("nextlevel") = True And UBound(cmd_typed_split) > 10 Then
                    cmd_status = ""
                End If
                ' A row with a next level records its cmd_index as the level-10 link used by the
                ' nested queries at level 11. It hands its leaf flag to
                ' check_commandineleventhlevel.
                If cmdrd("nextlevel") = True Then
                    cmdindex(10) = cmdrd("cmd_index")
                    Dim leaf_stmt As Boolean = cmdrd("leaf_stmt")
                    check_commandineleventhlevel(leaf_stmt)
                End If
            End If
        End While
        cmdrd.Close()
    End Sub
    ''' <summary>
    ''' Same placeholder handling one level deeper, for word 11 beneath cmdindex(1) to cmdindex(10).
    ''' It is reached when no level-11 keyword matches, and it has no twelfth level to descend into.
    ''' </summary>
    Private Sub checkfor_anglebracfor_eleventhlevel()
        Dim command_inputed As String = "<%"
        Dim command As String

        Dim cmd_split As String
        Dim formatted As String
        Dim stmt As String = "SELECT * From commands11 WHERE commands11.command like '" & command_inputed & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) "
        Dim cmd As OleDbCommand = New OleDbCommand(stmt, Connection)
        Dim cmdrd As OleDbDataReader = cmd.ExecuteReader

        While cmdrd.Read()
            command = cmdrd("command")
            cmd_split = cmd_typed_split(11)

            If identfier_syntax_validate(command, cmd_split) = True Then
                ' Slot 10 holds level 11, following the n-1 layout of the per-level arrays.
                commands(10) = cmd_typed_split(11)
                cmd_smae_hier(10) = cmdrd("nextcmd_same_hierarchy")
                blnLeafStmt(10) = cmdrd("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(10), blnLeafStmt(10), 10)
                For a = 0 To UBound(routvbles)
                    routvbles(a) = ""
                Next
                find_rout_vbles(stmt)
                ' Path of words 1 to 9, plus word 10 under the level-9 same-hierarchy or level-10
                ' non-leaf rule; word 11 is the value.
                formatted = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8) & " " & cmd_typed_split(9)
                If cmd_smae_hier(8) = True Or blnLeafStmt(9) = False Then
                    formatted = formatted & " " & cmd_typed_split(10)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, formatted, cmd_typed_split(11)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, formatted, cmd_typed_split(11))
                End If
                ' Here UBound 11 means the command ends on this value, and UBound 12 or more with
                ' a terminal placeholder gives Command Not Found.
                If cmdrd("nextlevel") = True And UBound(cmd_typed_split) <= 11 Then
                    cmd_status = "Incomplete Command"
                    If cmd_typed_split(0) = "edit" And cmdrd("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    ElseIf cmdrd("nextcmd_same_hierarchy") = False And cmd_typed_split(0) <> "set" Then
                        cmd_status = ""
                        Exit While
                    End If

                ElseIf cmdrd("nextlevel") = False And UBound(cmd_typed_split) >= 12 Then
                    cmd_status = "Command Not Found"
                    Exit While
                ElseIf cmdrd("nextlevel") = False And UBound(cmd_typed_split) = 11 Then
                    If cmd_typed_split(0) = "edit" And cmdrd("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                    End If
                    Exit While
                ElseIf cmdrd("nextlevel") = True And UBound(cmd_typed_split) > 10 Then
                    cmd_status = ""
                End If
            End If
        End While
        cmdrd.Close()
    End Sub

    ''' <summary>
    ''' End-marker check for level 10. A commands10 end_cmd row under cmdindex(1) to cmdindex(9)
    ''' means the command may stop after word 9.
    ''' </summary>
    Private Sub checkfor_endcommandin_tenthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim command_inputed As String = "end_cmd"
        Dim statement As String = "SELECT * From commands10 WHERE commands10.command like '" & command_inputed & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "
        Dim cmd As OleDbCommand = New OleDbCommand(statement, Connection)
        Dim cmdrd As OleDbDataReader = cmd.ExecuteReader
        If cmdrd.HasRows = True Then
            cmd_status = ""
            For a = 0 To UBound(routvbles)
                routvbles(a) = ""
            Next
            find_rout_vbles(statement)
            ' Path of words 1 to 7, plus word 8 when level 7 continues at the same hierarchy or
            ' level 8 is not a leaf.
            Dim formatted As String = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
            If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                formatted = formatted & " " & cmd_typed_split(8)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, formatted, "") = False Then
                    statementpathcheck = False
                Else
                End If
            Else
                config_modify(routvbles, formatted, "")
            End If
        Else
            ' Same fallback as at level 11: edit on a leaf is refused, a level without a
            ' same-hierarchy follower clears the status unless the verb is set, and otherwise the
            ' caller's status stands.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If

        End If
    End Sub
    ''' <summary>
    ''' End-marker check for level 9. A commands9 end_cmd row under cmdindex(1) to cmdindex(8) means
    ''' the command may stop after word 8.
    ''' </summary>
    Private Sub checkfor_endcommandin_ninethlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim command_inputed As String = "end_cmd"
        ' The first subquery names cmd_index without a table prefix; it resolves to commands8, the
        ' only table in that subquery.
        Dim statement As String = "SELECT * From commands9 WHERE commands9.command like '" & command_inputed & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in (SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "' ))))))))"
        Dim cmd As OleDbCommand = New OleDbCommand(statement, Connection)
        Dim cmdrd As OleDbDataReader = cmd.ExecuteReader
        If cmdrd.HasRows = True Then
            cmd_status = ""
            For a = 0 To UBound(routvbles)
                routvbles(a) = ""
            Next
            find_rout_vbles(statement)
            ' Path of words 1 to 6, plus word 7 when level 6 continues at the same hierarchy or
            ' level 7 is not a leaf.
            Dim formatted As String = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
            If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                formatted = formatted & " " & cmd_typed_split(7)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, formatted, "") = False Then
                    statementpathcheck = False
                Else
                End If
            Else
                config_modify(routvbles, formatted, "")
            End If
        Else
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If

        End If
    End Sub

End Module
