' Parses levels six to eight of a typed command against a command tree stored in tables commands1
' to commands8, where each row's ref points to its parent's cmd_index. Typed tokens sit in
' cmd_typed_split with the verb at index 0, and each matched level's row index is kept in
' cmdindex, so every query nests IN subqueries down the whole path to pin one branch. A token is
' matched either by keyword prefix or, failing that, as a value against a placeholder row whose
' command starts with "<". After a match the level's entries in commands, cmd_smae_hier and
' blnLeafStmt are filled and the route rebuilt. The change is then applied through
' config_rename_check or config_modify, and control moves to the next level or to an end_cmd
' probe. Outcomes are reported through cmd_status and statementpathcheck.
Imports System.IO.Directory
Imports System.Data.OleDb


Partial Public Class frmswitchsim
    Inherits Form

    ''' <summary>
    ''' Matches typed token 6 as a value against level-six placeholder rows, applies it to the
    ''' configuration, then either probes for an end_cmd at level seven or descends into token 7.
    ''' </summary>
    Private Sub checkfor_anglebracfor_sixthlevel()
        Dim angle_command As String = "<%"
        Dim datbasevalue As String
        Dim typedvalue As String
        Dim command5 As OleDbCommand
        Dim datareader As OleDbDataReader
        ' The LIKE '<%' pattern selects only child rows whose command begins with "<", meaning a
        ' user-supplied value. The nested IN clauses restrict them to the branch already fixed by
        ' cmdindex(1) to cmdindex(5).
        Dim strsql5 As String = "SELECT * From commands6 WHERE commands6.command like '" & angle_command & "'" & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
                         " like " & "'" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & _
                         " From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "'" & "))))) "
        command5 = New OleDbCommand(strsql5, con)

        Dim rout_cmd As String
        datareader = command5.ExecuteReader()
        Do While datareader.Read
            datbasevalue = datareader("command")
            typedvalue = cmd_typed_split(6)

            ' identfier_syntax_validate decides whether the typed text fits the placeholder's
            ' form. Rows that fail are skipped and the loop tries the next placeholder.
            If identfier_syntax_validate(datbasevalue, typedvalue) = True Then
                ' Level arrays are stored one slot below the token index, so token 6 fills slot 5
                ' of commands, cmd_smae_hier and blnLeafStmt.
                commands(5) = cmd_typed_split(6)
                cmd_smae_hier(5) = datareader("nextcmd_same_hierarchy")
                blnLeafStmt(5) = datareader("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)

                Dim blnLeafStatement As Boolean
                ' Every slot is blanked before find_rout_vbles refills it from the same query, so
                ' no value from an earlier call is left behind.
                For count = 0 To UBound(routvbles)
                    routvbles(count) = ""
                Next
                Call find_rout_vbles(strsql5)
                ' Tokens 1 to 4 always form the route, and token 5 is added only when level 3
                ' continues on the same hierarchy or level 4 is not a leaf. For example,
                ' {"set","a","b","c","d","e","v"} gives "a b c d" or "a b c d e".
                rout_cmd = (cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4))
                If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                    rout_cmd = rout_cmd & " " & (cmd_typed_split(5))
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    ' For rename or annotate the change is only checked. A failed check clears
                    ' statementpathcheck and leaves the loop with the reader closed.
                    If config_rename_check(routvbles, rout_cmd, cmd_typed_split(6)) = False Then
                        statementpathcheck = False
                        datareader.Close()
                        Exit Sub
                    End If

                Else
                    config_modify(routvbles, rout_cmd, cmd_typed_split(6))

                End If


                ' With nextlevel True and no token after index 6, the command is incomplete unless
                ' a level-seven end_cmd closes it. The probe may then clear or replace the status.
                If datareader("nextlevel") = True And UBound(cmd_typed_split) <= 6 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(6) = datareader("cmd_index")
                    blnLeafStatement = datareader("leaf_stmt")
                    Dim nxtcmdher As Boolean = datareader("nextcmd_same_hierarchy")
                    Call checkfor_endcommandin_seventhlevel(blnLeafStatement, nxtcmdher)
                    Exit Do

                ElseIf datareader("nextlevel") = False And UBound(cmd_typed_split) >= 7 Then
                    Exit Do
                ElseIf datareader("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    cmd_status = ""
                    Exit Do
                ElseIf datareader("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmd_status = ""
                End If

                ' This is reached with nextlevel True only when token 7 exists, because the case
                ' without it has already left the loop. The matched row's cmd_index becomes the
                ' parent for the level-seven search.
                If datareader("nextlevel") = True Then
                    cmdindex(6) = datareader("cmd_index")
                    blnLeafStatement = datareader("leaf_stmt")

                    Call check_commandinseventhlevel(blnLeafStatement)

                End If

            End If

        Loop
        datareader.Close()

    End Sub
    ''' <summary>
    ''' Runs when a level-six match needs more input. It asks whether the level-seven children
    ''' include an end_cmd row, which lets the path end here.
    ''' </summary>
    Private Sub checkfor_endcommandin_seventhlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim scnd_command As String = "end_cmd"
        Dim command1 As OleDbCommand
        Dim rout_cmd As String
        Dim strsql1 As String = "SELECT * From commands7 WHERE commands7.command like '" & scnd_command & "'" & " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
                         " like " & "'" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & _
                         " From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "'" & ")))))) "

        command1 = New OleDbCommand(strsql1, con)
        Dim endreader As OleDbDataReader = command1.ExecuteReader()
        ' Only the presence of a row matters. The reader is closed before find_rout_vbles runs its
        ' own query.
        Dim blnEndFound As Boolean = endreader.HasRows
        endreader.Close()
        If blnEndFound = True Then
            ' A found terminator makes the command complete, so the value applied to the
            ' configuration is an empty string.
            cmd_status = ""
            For y = 0 To UBound(routvbles)
                routvbles(y) = ""
            Next
            Call find_rout_vbles(strsql1)
            rout_cmd = (cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4))
            If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                rout_cmd = rout_cmd & " " & (cmd_typed_split(5))
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then

                If config_rename_check(routvbles, rout_cmd, "") = False Then
                    statementpathcheck = False
                    Exit Sub
                End If

            Else
                config_modify(routvbles, rout_cmd, "")
                Exit Sub
            End If

        Else
            ' With no terminator, edit on a leaf is rejected. Without a following sibling, any
            ' verb other than set clears the status. Otherwise the caller's "Incomplete Command"
            ' remains.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"

            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If

        End If

    End Sub

    ''' <summary>
    ''' Resolves token 7 as a keyword among the level-seven children of cmdindex(6), counting prefix
    ''' matches to tell found, ambiguous and unknown apart.
    ''' </summary>
    Private Sub check_commandinseventhlevel(ByVal leaf_stmt As Boolean)
        ' Single quotes are doubled so the token can sit inside the SQL literal, and % makes the
        ' LIKE a prefix match. For example, "ge" becomes "ge%".
        Dim typedvalue As String = Replace(cmd_typed_split(7), "'", "''") & "%"
        Dim scnd_command As OleDbDataReader
        Dim cmd_type6 As OleDbCommand

        Dim counter7 As Integer = 0
        Dim rout_cmd As String
        Dim strsql6 As String = "SELECT * From commands7 WHERE commands7.command like '" & typedvalue & "'" & " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
                         " like " & "'" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & _
                         " From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "'" & ")))))) "
        ' This default stands only on the leaf/edit path, because each branch below replaces it.
        cmd_status = "Command Not Found"

        ' Edit cannot descend into a leaf statement, so no lookup is made.
        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
        Else
            cmd_type6 = New OleDbCommand(strsql6, con)
            scnd_command = cmd_type6.ExecuteReader()
            Do While scnd_command.Read
                counter7 = counter7 + 1
            Loop
            scnd_command.Close()

            ' No keyword starts with the token, so it is retried as a value against placeholder
            ' rows. That search may overwrite the identifier error.
            If counter7 = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                Call checkfor_anglebracfor_seventhlevel()
                Exit Sub
            ElseIf counter7 >= 2 Then
                cmd_status = "Ambigiuos Command"
                Exit Sub
            ElseIf counter7 = 1 Then
                cmd_status = ""
                ' The counting pass consumed the first reader, so the query is run again to read
                ' the one matching row.
                cmd_type6 = New OleDbCommand(strsql6, con)
                scnd_command = cmd_type6.ExecuteReader()
                scnd_command.Read()
                ' The full keyword from the table is stored, not the typed prefix, so an
                ' abbreviation is expanded.
                commands(6) = scnd_command("command")
                cmd_smae_hier(6) = scnd_command("nextcmd_same_hierarchy")
                blnLeafStmt(6) = scnd_command("leaf_stmt")
                cmdindex(7) = scnd_command("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)

                For count = 0 To UBound(routvbles)
                    routvbles(count) = ""
                Next

                Call find_rout_vbles(strsql6)
                ' At this depth tokens 1 to 5 form the route, and token 6 is added when level 4
                ' continues on the same hierarchy or level 5 is not a leaf.
                rout_cmd = (cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5))
                If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                    rout_cmd = rout_cmd & " " & (cmd_typed_split(6))
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, rout_cmd, cmd_typed_split(7)) = False Then
                        statementpathcheck = False
                        scnd_command.Close()
                        Exit Sub
                    End If

                Else
                    config_modify(routvbles, rout_cmd, cmd_typed_split(7))

                End If

                ' Further tokens under a non-leaf keyword go to the eighth level, with cmdindex(7)
                ' as their parent.
                If scnd_command("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = scnd_command("cmd_index")
                    Dim leaf_stat As Boolean = scnd_command("leaf_stmt")
                    Call check_commandineigthlevel(leaf_stat)


                ElseIf scnd_command("nextlevel") = False And UBound(cmd_typed_split) >= 8 Then
                    ' The keyword ends its branch but more tokens follow, so the extra input is
                    ' unknown.
                    cmd_status = "Command Not Found"


                ElseIf scnd_command("nextlevel") = False And UBound(cmd_typed_split) = 7 Then

                    ' On an exact-length leaf, edit is refused. Other verbs recompute the route
                    ' and apply token 7 once more before returning.
                    If cmd_typed_split(0) = "edit" And scnd_command("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"


                    Else
                        cmd_status = ""
                        Call ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                        For count = 0 To UBound(routvbles)
                            routvbles(count) = ""
                        Next

                        Call find_rout_vbles(strsql6)
                        rout_cmd = (cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5))
                        If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                            rout_cmd = rout_cmd & " " & (cmd_typed_split(6))
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, rout_cmd, cmd_typed_split(7)) = False Then
                                statementpathcheck = False
                                scnd_command.Close()
                                Exit Sub
                            End If

                        Else
                            config_modify(routvbles, rout_cmd, cmd_typed_split(7))
                            scnd_command.Close()
                            Exit Sub
                        End If

                    End If
                ElseIf scnd_command("nextlevel") = True And UBound(cmd_typed_split) = 7 Then
                    ' The keyword needs more input. The level-eight end_cmd probe decides whether
                    ' it may stand alone.
                    cmd_status = "Incomplete Command"
                    Dim blnLeafState As Boolean = scnd_command("leaf_stmt")
                    Dim nxtcmdher As Boolean = scnd_command("nextcmd_same_hierarchy")
                    Call checkfor_endcommandin_eighthlevel(blnLeafState, nxtcmdher)
                    scnd_command.Close()
                    Exit Sub

                End If
                scnd_command.Close()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Level-seven version of the placeholder search: matches token 7 as a value under cmdindex(6)
    ''' and continues to level eight or its end_cmd probe.
    ''' </summary>
    Private Sub checkfor_anglebracfor_seventhlevel()
        Dim angle_command As String = "<%"
        Dim datbasevalue As String
        Dim typedvalue As String

        Dim command6 As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim rout_cmd As String
        Dim strsql6 As String = "SELECT * From commands7 WHERE commands7.command like '" & angle_command & "'" & " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
                         " like " & "'" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & _
                         " From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "'" & ")))))) "
        command6 = New OleDbCommand(strsql6, con)

        datareader = command6.ExecuteReader()
        Do While datareader.Read
            datbasevalue = datareader("command")
            typedvalue = cmd_typed_split(7)

            If identfier_syntax_validate(datbasevalue, typedvalue) = True Then
                commands(6) = cmd_typed_split(7)
                cmd_smae_hier(6) = datareader("nextcmd_same_hierarchy")
                blnLeafStmt(6) = datareader("leaf_stmt")
                Call ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                For count = 0 To UBound(routvbles)
                    routvbles(count) = ""
                Next

                Call find_rout_vbles(strsql6)
                rout_cmd = (cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5))
                If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                    rout_cmd = rout_cmd & " " & (cmd_typed_split(6))
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, rout_cmd, cmd_typed_split(7)) = False Then
                        statementpathcheck = False
                        datareader.Close()
                        Exit Sub
                    End If

                Else
                    config_modify(routvbles, rout_cmd, cmd_typed_split(7))

                End If


                ' Same length rules as level six, shifted by one: nextlevel with no token 8 means
                ' incomplete pending the end_cmd check.
                If datareader("nextlevel") = True And UBound(cmd_typed_split) <= 7 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(7) = datareader("cmd_index")
                    Dim blnLeaf_Stmt As Boolean = datareader("leaf_stmt")
                    Dim nxtcmdher As Boolean = datareader("nextcmd_same_hierarchy")
                    Call checkfor_endcommandin_eighthlevel(blnLeaf_Stmt, nxtcmdher)
                    Exit Do
                ElseIf datareader("nextlevel") = False And UBound(cmd_typed_split) >= 8 Then
                    Exit Do
                ElseIf datareader("nextlevel") = False And UBound(cmd_typed_split) = 7 Then
                    cmd_status = ""
                    Exit Do
                ElseIf datareader("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmd_status = ""
                End If

                ' Only reached when token 8 exists. It hands the matched row's cmd_index to the
                ' eighth-level keyword search.
                If datareader("nextlevel") = True Then
                    cmdindex(7) = datareader("cmd_index")
                    Dim leaf_stmt As Boolean = datareader("leaf_stmt")


                    Call check_commandineigthlevel(leaf_stmt)
                End If

            End If

        Loop
        datareader.Close()


    End Sub

    ''' <summary>
    ''' Level-eight counterpart of the end_cmd probe. It checks whether the children of cmdindex(7)
    ''' include a terminator that completes the command.
    ''' </summary>
    Private Sub checkfor_endcommandin_eighthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim scnd_command As String = "end_cmd"
        Dim command1 As OleDbCommand
        Dim rout_cmd As String
        Dim strsql1 As String = "SELECT * From commands8 WHERE commands8.command like '" & scnd_command & "'" & " and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like " & "'" & cmdindex(7) & "'" & " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
                         " like " & "'" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & _
                         " From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "'" & "))))))) "

        command1 = New OleDbCommand(strsql1, con)
        Dim endreader As OleDbDataReader = command1.ExecuteReader()
        Dim blnEndFound As Boolean = endreader.HasRows
        endreader.Close()
        If blnEndFound = True Then
            cmd_status = ""
            For y = 0 To UBound(routvbles)
                routvbles(y) = ""
            Next

            Call find_rout_vbles(strsql1)
            ' The route is built as at level seven, not extended with token 6 or 7. The empty
            ' value below marks a command closed by its terminator.
            rout_cmd = (cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5))
            If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                rout_cmd = rout_cmd & " " & (cmd_typed_split(6))
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, rout_cmd, "") = False Then
                    statementpathcheck = False
                    Exit Sub
                End If

            Else
                config_modify(routvbles, rout_cmd, "")
                Exit Sub
            End If

        Else
            ' Without a terminator the same status rules as level seven apply. Edit on a leaf is
            ' rejected, and a non-set verb with no sibling clears the status.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"


            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If

    End Sub


End Class
