' Resolves the eighth, ninth and tenth words of a typed configuration command against per-level
' command tables, using the shared OleDb Connection, and hands off to the next level as it goes.
' Each level first looks for rows whose command text starts with the typed word. If none match, it
' falls back to placeholder rows (command text starting with '<') that identfier_syntax_validate
' must accept; more than one prefix match is reported as ambiguous. An accepted word is recorded
' in the module arrays commands, cmdindex, cmd_smae_hier and blnLeafStmt, then applied through
' config_modify, or checked through config_rename_check for rename and annotate. Every query
' filters on the cmd_index chain cmdindex(1) up to the previous level, so earlier levels must fill
' those slots first; the outcome is left in cmd_status.
Imports System.Data.OleDb

Partial Module modsim

    ''' <summary>
    ''' Tries to accept typed token 8 as the value of a placeholder row at level 8. When no row
    ''' validates, cmd_status and the configuration are left as the caller had them.
    ''' </summary>
    Private Sub checkfor_anglebracfor_eighthlevel()
        Dim tempcommand As String
        ' The pattern '<%' selects every level-8 row whose command text begins with '<', which is
        ' how placeholder rows are told apart from keywords.
        tempcommand = "<%"

        ' The nested IN subqueries keep only children of the level-7 row cmdindex(7), whose
        ' ancestors must in turn match cmdindex(6) down to cmdindex(1), so all seven slots must
        ' already hold the path chosen so far.
        Dim SQL As String = "SELECT * From commands8 WHERE commands8.command like '" & tempcommand & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))"
        Dim cmd As New OleDbCommand(SQL, Connection)
        Dim dr As OleDbDataReader = cmd.ExecuteReader


        ' Rows are tried in reader order, and the first one that validates decides the result
        ' through one of the Exit While branches below.
        While dr.Read

            Dim db_cmd As String
            Dim inputcmd As String

            db_cmd = dr("command")

            inputcmd = cmd_typed_split(8)
            ' An inet6 address value may span two tokens, so when tokens 6 and 7 are "inet6
            ' address" and a token 9 exists, tokens 8 and 9 are joined with a space and validated
            ' together.
            If (cmd_typed_split(6) = "inet6" And cmd_typed_split(7) = "address" And UBound(cmd_typed_split) >= 9) Then
                inputcmd = cmd_typed_split(8) & " " & cmd_typed_split(9)

            End If
            If identfier_syntax_validate(db_cmd, inputcmd) = True Then
                ' Slot 7 holds the level-8 word; that is token 8 as typed, since the placeholder
                ' row has no fixed text to store.
                commands(7) = cmd_typed_split(8)
                cmd_smae_hier(7) = dr("nextcmd_same_hierarchy")
                blnLeafStmt(7) = dr("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)


                ' routvbles is cleared so that find_rout_vbles, which receives the same query
                ' text, fills it from an empty state.
                For i1 = 0 To UBound(routvbles)
                    routvbles(i1) = ""
                Next
                find_rout_vbles(SQL)


                Dim outstring As String

                ' The configuration path is built from tokens 1 to 6, and token 8 is passed
                ' separately as the value.
                outstring = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
                ' Token 7 joins the path when the level-7 row (slot 6) is not a leaf statement or
                ' the level-6 row (slot 5) has its same-hierarchy flag set; otherwise token 7 is
                ' treated as the statement that takes the value.
                If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                    outstring = outstring & " " & cmd_typed_split(7)
                End If
                ' For rename and annotate, a failed check sets statementpathcheck False and
                ' returns early, after closing the reader and without changing cmd_status.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, outstring, cmd_typed_split(8)) = False Then
                        statementpathcheck = False
                        dr.Close()
                        Exit Sub
                    End If
                Else

                    config_modify(routvbles, outstring, cmd_typed_split(8))
                End If

                ' UBound of 8 means token 8 was the last word typed. A row that expects a further
                ' level then gives an incomplete command, and its cmd_index is saved so the
                ' ninth-level end check can look up its children.
                If dr("nextlevel") = True And UBound(cmd_typed_split) <= 8 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(8) = dr("cmd_index")

                    Dim leaf_stmt As Boolean
                    leaf_stmt = dr("leaf_stmt")
                    Dim same_hier As Boolean
                    same_hier = dr("nextcmd_same_hierarchy")
                    checkfor_endcommandin_ninethlevel(leaf_stmt, same_hier)
                    Exit While

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) >= 9 Then
                    ' No deeper level exists but more words were typed; only an inet6 value
                    ' followed by EUI-64 clears the status, and otherwise the caller's status
                    ' stays.
                    If cmd_typed_split(6) = "inet6" And UCase(cmd_typed_split(9)) = "EUI-64" Then
                        cmd_status = ""
                    End If


                    Exit While

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) = 8 Then
                    ' Exactly eight words after the verb and no deeper level means the command is
                    ' complete.
                    cmd_status = ""

                    Exit While
                ElseIf dr("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                    ' More words follow and the row has children; the status is cleared here and
                    ' the If below descends to level 9.
                    cmd_status = ""

                End If


                ' Only reached with nextlevel True and more than eight tokens, because the other
                ' nextlevel case has already left the loop.
                If dr("nextlevel") = True Then
                    cmdindex(8) = dr("cmd_index")
                    Dim leaf_stmt As Boolean
                    leaf_stmt = dr("leaf_stmt")
                    check_commandinninethlevel(leaf_stmt)
                    Exit While
                End If
            End If
        End While
        ' The reader is closed on every path out of the loop; the early rename exit closes it
        ' itself.
        dr.Close()
    End Sub
    ''' <summary>
    ''' Matches token 9 against the children of cmdindex(8). leaf_stmt describes the level-8 row and
    ''' is used to stop edit from entering a leaf statement.
    ''' </summary>
    Private Sub check_commandinninethlevel(ByVal leaf_stmt As Boolean)
        Dim ltempcommand As String

        ' Quotes are doubled for the SQL literal and '%' is appended so a prefix matches, e.g.
        ' "it's" becomes "it''s%", and an abbreviated word matches the full command.
        ltempcommand = Replace(cmd_typed_split(9), "'", "''") & "%"


        ' This default stays if the method returns through the rename check or finds nothing
        ' further to report.
        cmd_status = "Command Not Found"
        Dim SQL As String
        ' The lookup runs when the level-8 row is not a leaf or the verb is not edit; edit onto a
        ' leaf statement goes straight to the error at the end.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            SQL = "SELECT * From commands9 WHERE commands9.command like '" & ltempcommand & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
            Dim cmd As New OleDbCommand(SQL, Connection)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            Dim out As Integer
            out = 0
            ' The matches are only counted in this first pass, so that zero, one and several
            ' matches can be told apart before any row is used.
            While dr.Read()
                out = out + 1
            End While
            dr.Close()

            ' With no keyword match, placeholder rows are tried next. The status is set first so
            ' it remains if none of them validates.
            If out = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_ninethlevel()
            ElseIf out >= 2 Then
                ' Two or more rows share the typed prefix, e.g. typing only the first letters
                ' common to two commands, so nothing is applied.
                cmd_status = "Ambigiuos Command"
            ElseIf out = 1 Then
                cmd_status = ""
                ' The first reader was used up by counting, so the query is run again to read the
                ' single row.
                cmd = New OleDbCommand(SQL, Connection)
                dr = cmd.ExecuteReader
                dr.Read()

                ' The stored word is the database text, so an abbreviation typed by the user is
                ' recorded in full.
                commands(8) = dr("command")
                cmd_smae_hier(8) = dr("nextcmd_same_hierarchy")
                blnLeafStmt(8) = dr("leaf_stmt")
                cmdindex(9) = dr("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)


                For i1 = 0 To UBound(routvbles)
                    routvbles(i1) = ""
                Next
                find_rout_vbles(SQL)

                Dim outstring As String

                ' For level 9 the path uses tokens 1 to 7, plus token 8 under the same leaf and
                ' same-hierarchy rule used one level up, with token 9 as the value.
                outstring = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                    outstring = outstring & " " & cmd_typed_split(8)
                End If

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, outstring, cmd_typed_split(9)) = False Then
                        statementpathcheck = False
                        dr.Close()
                        Exit Sub
                    End If
                Else

                    config_modify(routvbles, outstring, cmd_typed_split(9))
                End If

                ' A deeper level exists and more words follow, so matching continues at level 10.
                If dr("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    cmdindex(9) = dr("cmd_index")
                    leaf_stmt = dr("leaf_stmt")

                    check_commandintenthlevel(leaf_stmt)

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) >= 10 Then

                    ' Extra words follow a row that has no children.
                    cmd_status = "Command Not Found"

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) = 9 Then
                    ' edit may only move into a hierarchy, so ending edit on a leaf statement is
                    ' refused.
                    If cmd_typed_split(0) = "edit" And dr("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ' This repeats the hierarchy check and the configuration update with the
                        ' same path and value that were applied above.
                        ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)

                        For i1 = 0 To UBound(routvbles)
                            routvbles(i1) = ""
                        Next
                        find_rout_vbles(SQL)

                        outstring = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                        If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                            outstring = outstring & " " & cmd_typed_split(8)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, outstring, cmd_typed_split(9)) = False Then
                                statementpathcheck = False

                            Else

                            End If
                        Else
                            config_modify(routvbles, outstring, cmd_typed_split(9))
                        End If
                    End If

                ElseIf dr("nextlevel") = True And UBound(cmd_typed_split) = 9 Then

                    ' The row expects more words but none were typed; the tenth-level end check
                    ' receives this row's flags.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = dr("leaf_stmt")
                    Dim same_hier As Boolean
                    same_hier = dr("nextcmd_same_hierarchy")
                    checkfor_endcommandin_tenthlevel(leaf_stmt, same_hier)

                End If
                ' The reader from the single-row pass is closed on every path except the early
                ' rename return, which closes it itself.
                dr.Close()
            End If
        Else
            ' Reached when edit is typed below a leaf statement; no query is run.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If



    End Sub
    ''' <summary>
    ''' Placeholder fallback for level 9. It mirrors the level-8 version without the inet6 token
    ''' joining, validating token 9 against rows under cmdindex(8).
    ''' </summary>
    Private Sub checkfor_anglebracfor_ninethlevel()
        Dim tempcommand As String
        tempcommand = "<%"

        ' The pattern '<%' picks the placeholder rows among the children of cmdindex(8), with the
        ' same chain back to cmdindex(1).
        Dim SQL As String = "SELECT * From commands9 WHERE commands9.command like '" & tempcommand & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
        Dim cmd As New OleDbCommand(SQL, Connection)

        Dim dr As OleDbDataReader = cmd.ExecuteReader

        While dr.Read

            Dim db_cmd As String
            Dim inputcmd As String

            db_cmd = dr("command")

            inputcmd = cmd_typed_split(9)
            If identfier_syntax_validate(db_cmd, inputcmd) = True Then
                ' The typed token 9 is stored in slot 8, since a placeholder has no fixed word.
                commands(8) = cmd_typed_split(9)
                cmd_smae_hier(8) = dr("nextcmd_same_hierarchy")
                blnLeafStmt(8) = dr("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)

                For i1 = 0 To UBound(routvbles)
                    routvbles(i1) = ""

                Next
                find_rout_vbles(SQL)


                Dim outstring As String

                ' The path is tokens 1 to 7, plus token 8 when the level-8 row is not a leaf or
                ' the level-7 row's same-hierarchy flag is set.
                outstring = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                    outstring = outstring & " " & cmd_typed_split(8)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, outstring, cmd_typed_split(9)) = False Then
                        statementpathcheck = False
                        dr.Close()
                        Exit Sub
                    End If
                Else

                    config_modify(routvbles, outstring, cmd_typed_split(9))
                End If

                ' Token 9 was the last word and a deeper level exists, so the command is
                ' incomplete; cmdindex(9) is set for the tenth-level end check.
                If dr("nextlevel") = True And UBound(cmd_typed_split) <= 9 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(9) = dr("cmd_index")
                    Dim leaf_stmt As Boolean
                    leaf_stmt = dr("leaf_stmt")
                    Dim same_hier As Boolean
                    same_hier = dr("nextcmd_same_hierarchy")
                    checkfor_endcommandin_tenthlevel(leaf_stmt, same_hier)
                    Exit While

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) >= 10 Then

                    ' Extra words follow a row with no children; cmd_status keeps the value set
                    ' before this method was called.
                    Exit While

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) = 9 Then
                    cmd_status = ""

                    Exit While
                ElseIf dr("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    cmd_status = ""

                End If


                ' Only reached with nextlevel True and more than nine tokens, which descends to
                ' level 10.
                If dr("nextlevel") = True Then
                    cmdindex(9) = dr("cmd_index")
                    Dim leaf_stmt As Boolean
                    leaf_stmt = dr("leaf_stmt")
                    check_commandintenthlevel(leaf_stmt)
                    Exit While

                End If
            End If
        End While
        dr.Close()


    End Sub
    ''' <summary>
    ''' Level-10 counterpart of check_commandinninethlevel: it counts the prefix matches for token
    ''' 10 under cmdindex(9), then applies the single match or falls back to placeholders.
    ''' </summary>
    Private Sub check_commandintenthlevel(ByVal leaf_stmt As Boolean)

        Dim ltempcommand As String

        Dim out As Integer
        ' For example, a typed "ab" becomes the pattern "ab%"; single quotes are doubled for the
        ' SQL literal.
        ltempcommand = Replace(cmd_typed_split(10), "'", "''") & "%"


        cmd_status = "Command Not Found"
        Dim SQL As String

        ' The same rule as at level 9 applies: edit may not descend below a leaf statement.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' The IN chain now reaches from cmdindex(9) back to cmdindex(1).
            SQL = "SELECT * From commands10 WHERE commands10.command like '" & ltempcommand & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "
            Dim cmd As New OleDbCommand(SQL, Connection)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            out = 0
            While dr.Read()
                out = out + 1
            End While
            dr.Close()

            If out = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                ' The status is set before the placeholder attempt so it survives when no
                ' placeholder validates.
                checkfor_anglebracfor_tenthlevel()

            ElseIf out >= 2 Then
                cmd_status = "Ambigiuos Command"

            ElseIf out = 1 Then
                cmd_status = ""
                ' The query is run again because counting consumed the first reader.
                cmd = New OleDbCommand(SQL, Connection)
                dr = cmd.ExecuteReader
                dr.Read()

                commands(9) = dr("command")
                cmd_smae_hier(9) = dr("nextcmd_same_hierarchy")
                blnLeafStmt(9) = dr("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)
                For i1 = 0 To UBound(routvbles)
                    routvbles(i1) = ""
                Next
                find_rout_vbles(SQL)

                Dim outstring1 As String

                ' The path is tokens 1 to 8, plus token 9 under the leaf and same-hierarchy rule,
                ' with token 10 as the value.
                outstring1 = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8)
                If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                    outstring1 = outstring1 & " " & cmd_typed_split(9)
                End If

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, outstring1, cmd_typed_split(10)) = False Then

                        statementpathcheck = False
                        dr.Close()
                        Exit Sub
                    End If
                Else

                    config_modify(routvbles, outstring1, cmd_typed_split(10))
                End If


                ' UBound above 10 means words remain after token 10, so matching continues at
                ' level 11.
                If dr("nextlevel") = True And UBound(cmd_typed_split) > 10 Then
                    cmdindex(10) = dr("cmd_index")
                    leaf_stmt = dr("leaf_stmt")
                    check_commandineleventhlevel(leaf_stmt)

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) >= 11 Then
                    ' The row has no children but more words were typed.
                    cmd_status = "Command Not Found"

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) = 10 Then
                    ' Ending edit on a leaf statement is refused. Otherwise the hierarchy check
                    ' and configuration update are run again with the same inputs.
                    If cmd_typed_split(0) = "edit" And dr("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)

                        For i1 = 0 To UBound(routvbles)
                            routvbles(i1) = ""
                        Next
                        find_rout_vbles(SQL)

                        outstring1 = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8)
                        If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                            outstring1 = outstring1 & " " & cmd_typed_split(9)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, outstring1, cmd_typed_split(10)) = False Then
                                statementpathcheck = False

                            Else

                            End If
                        Else
                            config_modify(routvbles, outstring1, cmd_typed_split(10))
                        End If
                    End If

                ElseIf dr("nextlevel") = True And UBound(cmd_typed_split) = 10 Then

                    ' The row needs further words; the eleventh-level end check receives its leaf
                    ' and same-hierarchy flags.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = dr("leaf_stmt")
                    Dim same_hier As Boolean
                    same_hier = dr("nextcmd_same_hierarchy")
                    checkfor_endcommandin_eleventhlevel(leaf_stmt, same_hier)

                End If
                dr.Close()
            End If
        Else
            ' edit below a leaf statement is rejected without a query.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If


    End Sub
End Module
