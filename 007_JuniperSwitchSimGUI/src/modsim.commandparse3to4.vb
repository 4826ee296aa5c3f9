' Resolves the fourth and fifth words of a typed configuration command, at indexes 3 and 4 of
' cmd_typed_split, against the commands3 and commands4 tables over an OLE DB connection. Each
' query keeps only rows whose ref chain leads back to the rows already chosen in cmdindex for the
' levels above. A prefix matching exactly one row is accepted, two or more give an ambiguity
' status, and none falls back to placeholder rows whose command starts with "<". An accepted word
' fills that level's slots in commands, cmd_smae_hier, blnLeafStmt and cmdindex, refills routvbles
' through find_rout_vbles, and is applied through config_rename_check or config_modify. Control
' then descends to the next level, or to an end_cmd check when the typed words run out, with
' cmd_status carrying the outcome back.
Imports System.Data.OleDb
Partial Module modsim

    ''' <summary>
    ''' leaf_stmt is the leaf flag of the row matched one level up. cmd_status starts as "Command
    ''' Not Found" and is replaced by whichever branch below runs.
    ''' </summary>
    Private Sub check_commandinthirdlevel(ByVal leaf_stmt As Boolean)
        cmd_status = "Command Not Found"
        ' Doubling single quotes lets the typed word sit inside the SQL literal, and the trailing
        ' "%" turns LIKE into a prefix match, so typing "ad" finds every stored command beginning
        ' with "ad".
        Dim val As String = Replace(cmd_typed_split(3), "'", "''")
        Dim vallike As String = val & "%"
        ' The nested IN subqueries limit commands3 to children of row cmdindex(2), whose own
        ' parent must be row cmdindex(1), so the same word can mean different rows under different
        ' parents.
        Dim sqlquery As String = "SELECT * From commands3 WHERE commands3.command like '" & vallike & "' and ref in" & _
                                                   "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & _
                                                    "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
        Dim pathcon As String
        ' Lookup is refused only for an edit whose previous word was a leaf statement; every other
        ' verb proceeds.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            Dim com3 As OleDbCommand = New OleDbCommand(sqlquery, Connection)
            Dim dr3 As OleDbDataReader = com3.ExecuteReader()
            ' Rows are first counted on a reader that is then closed, because an OleDbDataReader
            ' only moves forward; the single-match case re-executes the same query to read its row
            ' from the start.
            Dim count As Integer = 0
            Do While dr3.Read()
                count = count + 1
            Loop
            dr3.Close()
            ' No prefix match: the status is set here first, and the placeholder search replaces
            ' it only when a placeholder accepts the word.
            If count = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                'check for identifier <%  
                checkfor_anglebracfor_thirdlevel()
            ElseIf count >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf count = 1 Then
                cmd_status = ""
                ' Re-runs the identical query, so the one row read here is the row just counted.
                com3 = New OleDbCommand(sqlquery, Connection)
                dr3 = com3.ExecuteReader()
                dr3.Read()
                ' The stored full command text is kept, not the typed abbreviation. Word index 3
                ' fills slot 2 of commands, cmd_smae_hier and blnLeafStmt and slot 3 of cmdindex.
                commands(2) = dr3.Item("command")
                cmd_smae_hier(2) = dr3.Item("nextcmd_same_hierarchy")
                blnLeafStmt(2) = dr3.Item("leaf_stmt")
                cmdindex(3) = dr3.Item("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                ' routvbles is emptied before find_rout_vbles refills it from this level's query,
                ' so no value from an earlier level survives.
                For i = 0 To UBound(routvbles, 1)
                    routvbles(i) = ""
                Next
                find_rout_vbles(sqlquery)
                ' Path given to the config routines. Word 1 is always included and word 2 only
                ' when cmd_smae_hier(0) is True or blnLeafStmt(1) is False. For "set a b c",
                ' pathcon is "a b" in those cases and just "a" otherwise.
                pathcon = cmd_typed_split(1)
                If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                    pathcon = pathcon & " " & cmd_typed_split(2)
                End If
                ' For rename and annotate the change is only checked. A failed check clears
                ' statementpathcheck and leaves at once, closing the reader itself and skipping
                ' all deeper levels.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, pathcon, cmd_typed_split(3)) = False Then
                        statementpathcheck = False
                        dr3.Close()
                        Exit Sub
                    Else
                    End If
                Else
                    config_modify(routvbles, pathcon, cmd_typed_split(3))
                End If


                ' Choice by the row's nextlevel flag and UBound(cmd_typed_split): UBound 3 means
                ' this word is the last one, and larger means more words follow. With five words
                ' (UBound 4), nextlevel True descends; nextlevel False ends in "Command Not Found"
                ' because the extra word has no table to match.
                If dr3.Item("nextlevel") = True And UBound(cmd_typed_split, 1) > 3 Then
                    cmdindex(3) = dr3.Item("cmd_index")
                    leaf_stmt = dr3.Item("leaf_stmt")
                    check_commandinfourthlevel(leaf_stmt)
                ElseIf dr3.Item("nextlevel") = False And UBound(cmd_typed_split, 1) >= 4 Then
                    cmd_status = "Command Not Found"

                ElseIf dr3.Item("nextlevel") = False And UBound(cmd_typed_split, 1) = 3 Then
                    If cmd_typed_split(0) = "edit" And dr3.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ' The hierarchy is checked again only for these two flag combinations of
                        ' the levels above; other combinations skip it.
                        If cmd_smae_hier(1) = True And blnLeafStmt(1) = False Then
                            ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                        ElseIf cmd_smae_hier(1) = False And cmd_smae_hier(0) = False And blnLeafStmt(1) = False Then
                            ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                        End If
                        For i = 0 To UBound(routvbles, 1)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(sqlquery)
                        pathcon = cmd_typed_split(1)
                        If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                            pathcon = pathcon & " " & cmd_typed_split(2)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, pathcon, cmd_typed_split(3)) = False Then
                                statementpathcheck = False
                                dr3.Close()
                                Exit Sub
                            Else
                            End If
                        Else
                            config_modify(routvbles, pathcon, cmd_typed_split(3))
                        End If

                    End If

                ElseIf dr3.Item("nextlevel") = True And UBound(cmd_typed_split, 1) = 3 Then
                    cmd_status = "Incomplete Command"
                    Dim leafstmt = dr3.Item("leaf_stmt")
                    Dim nxtcmdher = dr3.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fourthlevel(leafstmt, nxtcmdher)
                End If
                ' Every branch that reaches here shares this close; the early exits close the
                ' reader before leaving.
                dr3.Close()
            End If
        Else
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Placeholder fallback for word index 3. Rows under the same parents whose command starts with
    ''' "&lt;" are tried in order, and identfier_syntax_validate decides whether the typed word
    ''' fits. Because the stored text is only a pattern, commands(2) receives the typed word itself.
    ''' </summary>
    Private Sub checkfor_anglebracfor_thirdlevel()
        Dim cm As String
        Dim typedincmd As String
        Dim val As String = "<%"
        ' "<%" as a LIKE pattern selects every command beginning with "<".
        Dim sqlquery As String = "SELECT * From commands3 WHERE commands3.command like '" & val & "' and ref in" & _
                                                   "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & _
                                                    "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "

        Dim com33 As OleDbCommand = New OleDbCommand(sqlquery, Connection)
        Dim dr33 As OleDbDataReader = com33.ExecuteReader()
        Dim pathanglecon As String
        Do While dr33.Read()
            cm = dr33.Item("command")
            typedincmd = cmd_typed_split(3)
            ' Rows the validator rejects are skipped. If none accepts, cmd_status keeps the
            ' caller's "syntax error, expecting <identifier>.".
            If identfier_syntax_validate(cm, typedincmd) = True Then
                commands(2) = cmd_typed_split(3)
                cmd_smae_hier(2) = dr33.Item("nextcmd_same_hierarchy")
                blnLeafStmt(2) = dr33.Item("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                For i = 0 To UBound(routvbles, 1)
                    routvbles(i) = ""
                Next
                find_rout_vbles(sqlquery)
                pathanglecon = cmd_typed_split(1)
                If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                    pathanglecon = pathanglecon & " " & cmd_typed_split(2)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, pathanglecon, cmd_typed_split(3)) = False Then
                        statementpathcheck = False
                        dr33.Close()
                        Exit Sub
                    Else
                    End If
                Else
                    config_modify(routvbles, pathanglecon, cmd_typed_split(3))
                End If

                ' The first matching placeholder ends the search.
                If dr33.Item("nextlevel") = True And UBound(cmd_typed_split, 1) <= 3 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(3) = dr33.Item("cmd_index")
                    Dim leafstmt = dr33.Item("leaf_stmt")
                    Dim nxtcmdher = dr33.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fourthlevel(leafstmt, nxtcmdher)
                    GoTo pp
                ElseIf dr33.Item("nextlevel") = False And UBound(cmd_typed_split, 1) >= 4 Then
                    GoTo pp
                ElseIf dr33.Item("nextlevel") = False And UBound(cmd_typed_split, 1) = 3 Then
                    cmd_status = ""
                    GoTo pp

                ElseIf dr33.Item("nextlevel") = True And UBound(cmd_typed_split, 1) > 3 Then
                    cmd_status = ""
                End If
                ' Reached only with nextlevel True and more words typed, because the other three
                ' cases jump to pp first.
                If dr33.Item("nextlevel") = True Then
                    cmdindex(3) = dr33.Item("cmd_index")
                    Dim leafstmt = dr33.Item("leaf_stmt")
                    check_commandinfourthlevel(leafstmt)
                    GoTo pp
                End If
            End If
        Loop
' Single exit point, so the reader is closed however the loop ends, except on the failed rename
' check, which closes it itself.
pp:
        dr33.Close()
    End Sub
    ''' <summary>
    ''' Runs when the typed command ends at a row that has a deeper level. It looks for an end_cmd
    ''' child in commands4 under cmdindex(3). If one exists, the command may legally stop here:
    ''' status is cleared and the configuration is applied with an empty value. leafstmt and
    ''' nxtcmdher are the flags of the row just matched.
    ''' </summary>
    Private Sub checkfor_endcommandin_fourthlevel(ByVal leafstmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim val As String = "end_cmd"
        Dim sqlquery As String = "SELECT * From commands4 WHERE commands4.command like '" & val & "' and ref in" & _
                                                  "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" & _
                                                   "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & _
                                                    "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "

        Dim com4 As OleDbCommand = New OleDbCommand(sqlquery, Connection)
        Dim dr4 As OleDbDataReader = com4.ExecuteReader()
        Dim pathcon As String
        ' Only the existence of a row matters, so the reader is closed at once; find_rout_vbles
        ' receives the query text rather than the reader.
        If dr4.HasRows Then
            dr4.Close()
            cmd_status = ""
            For i = 0 To UBound(routvbles, 1)
                routvbles(i) = ""
            Next
            find_rout_vbles(sqlquery)
            pathcon = cmd_typed_split(1)
            If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                pathcon = pathcon & " " & cmd_typed_split(2)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, pathcon, cmd_typed_split(3)) = False Then
                    statementpathcheck = False
                    Exit Sub
                Else
                End If
            Else
                ' No further word was typed, so an empty value is passed; the rename/annotate
                ' check above still passes the word at index 3.
                config_modify(routvbles, pathcon, "")
            End If
            Exit Sub
        Else
            dr4.Close()
            ' No end_cmd child: an edit on a leaf is rejected. Otherwise the status is cleared
            ' only when nxtcmdher is False and the verb is not "set", so a "set" keeps the
            ' caller's "Incomplete Command".
            If cmd_typed_split(0) = "edit" And leafstmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same scheme one level deeper: word index 4 is matched against commands4 under the chain
    ''' cmdindex(3), cmdindex(2), cmdindex(1). Results go to slot 3 of commands, cmd_smae_hier and
    ''' blnLeafStmt and to cmdindex(4), and the next step is check_commandinfifthlevel.
    ''' </summary>
    Private Sub check_commandinfourthlevel(ByVal leaf_stmt As Boolean)
        Dim val As String = Replace(cmd_typed_split(4), "'", "''") 'cmd_toValidate
        Dim vallike As String = val & "%"
        cmd_status = "Command Not Found"
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            Dim sqlquery As String = "SELECT * From commands4 WHERE commands4.command like '" & vallike & "' and ref in" & _
                                                     "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" & _
                                                     "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & _
                                                      "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "

            Dim com4 As OleDbCommand = New OleDbCommand(sqlquery, Connection)
            Dim dr4 As OleDbDataReader = com4.ExecuteReader()

            Dim count As Integer = 0
            Do While dr4.Read()
                count = count + 1
            Loop
            dr4.Close()
            If count = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_fourthlevel()
            ElseIf count >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf count = 1 Then

                com4 = New OleDbCommand(sqlquery, Connection)
                dr4 = com4.ExecuteReader()
                dr4.Read()
                Dim pathstmt As String
                cmd_status = ""
                commands(3) = dr4.Item("command")
                cmd_smae_hier(3) = dr4.Item("nextcmd_same_hierarchy")
                blnLeafStmt(3) = dr4.Item("leaf_stmt")
                cmdindex(4) = dr4.Item("cmd_index")

                ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)
                For i = 0 To UBound(routvbles, 1)
                    routvbles(i) = ""
                Next
                find_rout_vbles(sqlquery)
                ' Words 1 and 2 always start the path here. Word 3 is added when cmd_smae_hier(1)
                ' is True or blnLeafStmt(2) is False, the same test as level three shifted up by
                ' one slot.
                pathstmt = cmd_typed_split(1) & " " & cmd_typed_split(2)
                If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                    pathstmt = pathstmt & " " & cmd_typed_split(3)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, pathstmt, cmd_typed_split(4)) = False Then
                        statementpathcheck = False
                        dr4.Close()
                        Exit Sub
                    Else
                    End If
                Else
                    config_modify(routvbles, pathstmt, cmd_typed_split(4))
                End If

                ' Here UBound 4 marks the word at index 4 as the last, and anything larger means
                ' words remain for the fifth level.
                If dr4.Item("nextlevel") = True And UBound(cmd_typed_split, 1) > 4 Then
                    cmdindex(4) = dr4.Item("cmd_index")
                    leaf_stmt = dr4.Item("leaf_stmt")
                    check_commandinfifthlevel(leaf_stmt)

                ElseIf dr4.Item("nextlevel") = False And UBound(cmd_typed_split, 1) >= 5 Then
                    cmd_status = "Command Not Found"
                ElseIf dr4.Item("nextlevel") = False And UBound(cmd_typed_split, 1) = 4 Then
                    If cmd_typed_split(0) = "edit" And dr4.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ' Unlike the third level, the hierarchy recheck here runs without any flag
                        ' condition.
                        ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)
                        For i = 0 To UBound(routvbles, 1)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(sqlquery)
                        pathstmt = cmd_typed_split(1) & " " & cmd_typed_split(2)
                        If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                            pathstmt = pathstmt & " " & cmd_typed_split(3)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, pathstmt, cmd_typed_split(4)) = False Then
                                statementpathcheck = False
                                dr4.Close()
                                Exit Sub
                            Else
                            End If
                        Else
                            config_modify(routvbles, pathstmt, cmd_typed_split(4))
                        End If

                    End If

                ElseIf dr4.Item("nextlevel") = True And UBound(cmd_typed_split, 1) = 4 Then
                    ' Ending on a row that expects more words: incomplete unless
                    ' checkfor_endcommandin_fifthlevel finds an end_cmd row and clears the status.
                    cmd_status = "Incomplete Command"
                    Dim leafstmt = dr4.Item("leaf_stmt")
                    Dim nxtcmdher = dr4.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fifthlevel(leafstmt, nxtcmdher)

                End If
                dr4.Close()
            End If
        Else
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Placeholder fallback for word index 4, mirroring the third-level version but leaving with
    ''' Exit Do. When a validated row has nextlevel True and more words are typed,
    ''' check_commandinfifthlevel runs and the loop goes on to the next row. Any later placeholder
    ''' that also validates is then processed as well.
    ''' </summary>
    Private Sub checkfor_anglebracfor_fourthlevel()
        Dim cmd As String
        Dim typedstmt As String
        Dim val As String = "<%"
        Dim sqlquery As String = "SELECT * From commands4 WHERE commands4.command like '" & val & "' and ref in" & _
                                                   "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" & _
                                                    "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & _
                                                     "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "

        Dim com44 As OleDbCommand = New OleDbCommand(sqlquery, Connection)
        Dim dr44 As OleDbDataReader = com44.ExecuteReader()
        Dim pathangcon As String
        Dim leafstmt As Boolean
        Do While dr44.Read()
            cmd = dr44.Item("command")
            typedstmt = cmd_typed_split(4)
            If identfier_syntax_validate(cmd, typedstmt) = True Then
                commands(3) = cmd_typed_split(4)
                cmd_smae_hier(3) = dr44.Item("nextcmd_same_hierarchy")
                blnLeafStmt(3) = dr44.Item("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)
                For i = 0 To UBound(routvbles, 1)
                    routvbles(i) = ""
                Next
                find_rout_vbles(sqlquery)
                pathangcon = cmd_typed_split(1) & " " & cmd_typed_split(2)
                If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                    pathangcon = pathangcon & " " & cmd_typed_split(3)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, pathangcon, cmd_typed_split(4)) = False Then
                        statementpathcheck = False
                        dr44.Close()
                        Exit Sub
                    Else
                    End If
                Else
                    config_modify(routvbles, pathangcon, cmd_typed_split(4))
                End If

                ' Last typed word with a deeper level: cmdindex(4) is set before the end_cmd
                ' lookup, because that query filters commands5 through it.
                If dr44.Item("nextlevel") = True And UBound(cmd_typed_split, 1) <= 4 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(4) = dr44.Item("cmd_index")
                    leafstmt = dr44.Item("leaf_stmt")
                    Dim nxtcmdher = dr44.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fifthlevel(leafstmt, nxtcmdher)
                    Exit Do
                ElseIf dr44.Item("nextlevel") = False And UBound(cmd_typed_split, 1) >= 5 Then
                    Exit Do
                ElseIf dr44.Item("nextlevel") = False And UBound(cmd_typed_split, 1) = 4 Then
                    cmd_status = ""
                    Exit Do
                ElseIf dr44.Item("nextlevel") = True And UBound(cmd_typed_split, 1) > 4 Then
                    cmd_status = ""
                End If
                If dr44.Item("nextlevel") = True Then
                    cmdindex(4) = dr44.Item("cmd_index")
                    leafstmt = dr44.Item("leaf_stmt")
                    check_commandinfifthlevel(leafstmt)
                End If
            End If
        Loop
        ' Closes the reader after the rows run out or after Exit Do; the failed rename path has
        ' already closed it.
        dr44.Close()
    End Sub


End Module
