' Resolves the seventh and eighth words of a typed configuration command against the commands7 and
' commands8 tables. Each row in those tables points through ref to its parent's cmd_index, so a
' match must sit under the exact chain already chosen in cmdindex(1) up to the previous level. A
' word is first matched as a prefix; if nothing matches, angle-bracket placeholder rows are
' checked by identfier_syntax_validate, and an unfinished command is tested for an end_cmd row one
' level down. Each match records its flags in the shared commands, cmd_smae_hier, blnLeafStmt and
' cmdindex arrays, then hands the path and word to config_modify or config_rename_check before
' descending or setting cmd_status, where an empty string means accepted.
Imports System.Data.OleDb


Partial Module modsim

    ''' <summary>
    ''' Decides whether a command whose last matched row still has a deeper level may stop there, by
    ''' looking for an end_cmd row in commands7 under the chain cmdindex(1) to cmdindex(6);
    ''' leaf_stmt and nxtcmdher only matter when no such row exists.
    ''' </summary>
    Private Sub checkfor_endcommandin_seventhlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        'checks for the syntax end_cmd in the command database 
        Dim dbcmdtype As String = "end_cmd"
        Dim finalCommandToStore As String
        ' The nested IN subqueries walk from commands1 up to commands6, so a commands7 row
        ' qualifies only if its ref is the level-six index whose own ref chain matches every
        ' earlier cmdindex value.
        Dim sqlcmd4 As String = "SELECT * From commands7 WHERE commands7.command like '" & dbcmdtype & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
        Dim cmdexecute4 As OleDbCommand = New OleDbCommand(sqlcmd4, Connection)
        Dim dbr4 As OleDbDataReader = cmdexecute4.ExecuteReader()
        ' Only the presence of a row matters, so the reader is closed without reading;
        ' find_rout_vbles is given the SQL text rather than the reader.
        If dbr4.HasRows Then
            dbr4.Close()
            ' An end_cmd row makes the command complete, so any status the caller set, such as
            ' Incomplete Command, is cleared.
            cmd_status = ""
            ' routvbles is emptied before find_rout_vbles runs so values left from an earlier
            ' match can't carry into this one.
            For n = 0 To UBound(routvbles) Step 1
                routvbles(n) = ""
            Next
            find_rout_vbles(sqlcmd4)
            ' The flag arrays are indexed one below the level, so cmd_smae_hier(3) and
            ' blnLeafStmt(4) belong to the level-four and level-five rows; word five joins the
            ' path when either says more follows, and no value word is passed, hence the empty
            ' third argument.
            finalCommandToStore = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)
            If cmd_smae_hier(3) Or Not blnLeafStmt(4) Then

                finalCommandToStore = finalCommandToStore & " " & cmd_typed_split(5)
            End If

            ' rename and annotate only run config_rename_check and leave without config_modify; a
            ' failed check clears statementpathcheck.
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If Not config_rename_check(routvbles, finalCommandToStore, "") Then
                    statementpathcheck = False
                    Exit Sub
                Else
                    Exit Sub
                End If
            Else
                config_modify(routvbles, finalCommandToStore, "")
            End If
        Else
            ' Without an end_cmd row, edit into a leaf row is refused, and a row with no
            ' same-hierarchy follower is accepted for every verb except set; otherwise cmd_status
            ' keeps what the caller set.
            dbr4.Close()
            If cmd_typed_split(0) = "edit" And leaf_stmt Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
                Exit Sub
            ElseIf Not nxtcmdher And Not cmd_typed_split(0) = "set" Then
                cmd_status = ""
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches word seven against the level-seven children of the chain in cmdindex(1) to
    ''' cmdindex(6); leaf_stmt is the level-six row's leaf flag. cmd_status starts as Command Not
    ''' Found and is replaced by each outcome below.
    ''' </summary>
    Private Sub check_commandinseventhlevel(ByVal leaf_stmt As Boolean)
        'Command With Identifierin Seventh Level
        Dim finalstmt As String
        ' Quotes are doubled so the word stays inside the SQL string literal, and the trailing %
        ' makes it a prefix match, so an abbreviation is accepted when only one row starts with
        ' those letters; if two rows do, the count below is 2 and the command is ambiguous.
        Dim dbcmd7 As String = Replace(cmd_typed_split(7), "'", "''") & "%"

        Dim NoOfCmd7 As Integer = 0
        Dim sqlcmd7 As String = "SELECT * From commands7 WHERE commands7.command like '" & dbcmd7 & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "

        cmd_status = "Command Not Found"

        ' The guard is false only when the verb is edit and the parent row is a leaf, because edit
        ' can't enter a leaf statement.
        If Not leaf_stmt Or Not cmd_typed_split(0) = "edit" Then
            Dim cmdexecute7 As OleDbCommand = New OleDbCommand(sqlcmd7, Connection)
            Dim dbr7 As OleDbDataReader = cmdexecute7.ExecuteReader
            ' This loop only counts and uses up the forward-only reader, which is why the
            ' single-match case runs the same query again.
            While dbr7.Read
                NoOfCmd7 = NoOfCmd7 + 1
            End While
            dbr7.Close()
            ' No prefix match means the word may be a free value, so placeholder rows are tried;
            ' the error status stays if none accepts it.
            If NoOfCmd7 = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_seventhlevel()

            ElseIf NoOfCmd7 >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf NoOfCmd7 = 1 Then
                cmd_status = ""
                cmdexecute7 = New OleDbCommand(sqlcmd7, Connection)
                dbr7 = cmdexecute7.ExecuteReader
                Try
                dbr7.Read()
                ' Level-seven data goes into slot 6 of commands, cmd_smae_hier and blnLeafStmt but
                ' slot 7 of cmdindex, which the eighth-level queries read as their parent index.
                commands(6) = dbr7("command")
                cmd_smae_hier(6) = dbr7("nextcmd_same_hierarchy")
                blnLeafStmt(6) = dbr7("leaf_stmt")
                cmdindex(7) = dbr7("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                For nskf = 0 To UBound(routvbles) Step 1
                    routvbles(nskf) = ""
                Next
                find_rout_vbles(sqlcmd7)
                ' The path is words one to five, with word six added when the level-five row has a
                ' same-hierarchy follower or the level-six row is not a leaf; word seven goes
                ' separately as the value.
                finalstmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)
                If cmd_smae_hier(4) Or Not blnLeafStmt(5) Then
                    finalstmt = finalstmt & " " & cmd_typed_split(6)

                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If Not config_rename_check(routvbles, finalstmt, cmd_typed_split(7)) Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, finalstmt, cmd_typed_split(7))
                End If
                ' UBound(cmd_typed_split) is the index of the last typed word: for set a b c d e f
                ' g h the verb is at 0 and h at 8, so UBound 8 means an eighth word still waits to
                ' be matched.
                If dbr7("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = dbr7("cmd_index")
                    leaf_stmt = dbr7("leaf_stmt")
                    ' The reader is closed before descending so it isn't held open during the
                    ' deeper queries; the Finally closes it again, which has no further effect.
                    dbr7.Close()
                    check_commandineigthlevel(leaf_stmt)
                ElseIf dbr7("nextlevel") = False And UBound(cmd_typed_split) >= 8 Then

                    cmd_status = "Command Not Found"
                ElseIf dbr7("nextlevel") = False And UBound(cmd_typed_split) = 7 Then
                    If cmd_typed_split(0) = "edit" And dbr7("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else

                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                        For nskf = 0 To UBound(routvbles) Step 1
                            routvbles(nskf) = ""
                        Next
                        find_rout_vbles(sqlcmd7)
                        finalstmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)
                        If cmd_smae_hier(4) Or Not blnLeafStmt(5) Then
                            finalstmt = finalstmt & " " & cmd_typed_split(6)

                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If Not config_rename_check(routvbles, finalstmt, cmd_typed_split(7)) Then
                                statementpathcheck = False
                                Exit Sub
                            Else
                                Exit Sub
                            End If
                        Else
                            config_modify(routvbles, finalstmt, cmd_typed_split(7))
                        End If
                    End If
                ElseIf dbr7("nextlevel") = True And UBound(cmd_typed_split) = 7 Then
                    cmd_status = "Incomplete Command"
                    ' Both flags are read before Close because the reader's columns can't be read
                    ' afterwards.
                    leaf_stmt = dbr7("leaf_stmt")
                    Dim nxtcmdher As Boolean = dbr7("nextcmd_same_hierarchy")
                    dbr7.Close()
                    checkfor_endcommandin_eighthlevel(leaf_stmt, nxtcmdher)

                End If
                Finally
                    dbr7.Close()
                End Try
            End If
        Else
            ' Reached only for edit when the parent row is a leaf.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If

    End Sub

    ''' <summary>
    ''' Tries word seven against the level-seven placeholder rows, whose command starts with &lt;,
    ''' under the chain cmdindex(1) to cmdindex(6). identfier_syntax_validate decides whether the
    ''' typed word fits a placeholder; when none fits, the caller's syntax error status stays.
    ''' </summary>
    Private Sub checkfor_anglebracfor_seventhlevel()
        Dim dbcmd7 As String = "<%"
        Dim ifleafstmt7 As Boolean
        Dim userinput As String
        Dim dbcmd As String
        Dim sqlcmd7 As String = "SELECT * From commands7 WHERE commands7.command like '" & dbcmd7 & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
        Dim cmdexecute7 As OleDbCommand = New OleDbCommand(sqlcmd7, Connection)
        Dim dbr7 As OleDbDataReader = cmdexecute7.ExecuteReader
        Dim finalstmt As String

        Try
        While dbr7.Read
            dbcmd = dbr7("command")
            userinput = cmd_typed_split(7)
            If identfier_syntax_validate(dbcmd, userinput) Then
                ' Unlike a keyword match, the typed word itself is recorded, not the placeholder
                ' text from the table.
                commands(6) = cmd_typed_split(7)

                cmd_smae_hier(6) = dbr7("nextcmd_same_hierarchy")
                blnLeafStmt(6) = dbr7("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                For nskf = 0 To UBound(routvbles) Step 1
                    routvbles(nskf) = ""
                Next
                find_rout_vbles(sqlcmd7)
                finalstmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)
                If cmd_smae_hier(4) Or Not blnLeafStmt(5) Then
                    finalstmt = finalstmt & " " & cmd_typed_split(6)

                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If Not config_rename_check(routvbles, finalstmt, cmd_typed_split(7)) Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, finalstmt, cmd_typed_split(7))
                End If
                ' cmdindex(7) is set only in the branches that go deeper, since only the
                ' eighth-level queries read it.
                If dbr7("nextlevel") = True And UBound(cmd_typed_split) <= 7 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(7) = dbr7("cmd_index")
                    ifleafstmt7 = dbr7("leaf_stmt")
                    Dim nxtcmdher As Boolean = dbr7("nextcmd_same_hierarchy")
                    checkfor_endcommandin_eighthlevel(ifleafstmt7, nxtcmdher)


                    Exit Sub
                ElseIf dbr7("nextlevel") = False And UBound(cmd_typed_split) >= 8 Then

                    Exit Sub
                ElseIf dbr7("nextlevel") = False And UBound(cmd_typed_split) = 7 Then
                    cmd_status = ""
                    Exit Sub
                ElseIf dbr7("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmd_status = ""
                End If
                If dbr7("nextlevel") = True Then
                    cmdindex(7) = dbr7("cmd_index")
                    ifleafstmt7 = dbr7("leaf_stmt")
                    check_commandineigthlevel(ifleafstmt7)
                End If


            End If
        End While
        Finally
            dbr7.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The same end_cmd test one level deeper, in commands8 under the chain cmdindex(1) to
    ''' cmdindex(7), so cmdindex(7) must already hold the level-seven match.
    ''' </summary>
    Private Sub checkfor_endcommandin_eighthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        'checks for the syntax end_cmd in the command database 
        Dim dbcmdtype As String = "end_cmd"
        Dim finalCommandToStore As String
        Dim cmdexecute4 As OleDbCommand
        Dim dbr4 As OleDbDataReader
        Dim sqlcmd4 As String = "SELECT * From commands8 WHERE commands8.command like '" & dbcmdtype & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
        cmdexecute4 = New OleDbCommand(sqlcmd4, Connection)
        dbr4 = cmdexecute4.ExecuteReader()
        If dbr4.HasRows Then
            dbr4.Close()
            cmd_status = ""
            For n = 0 To UBound(routvbles) Step 1
                routvbles(n) = ""
            Next
            find_rout_vbles(sqlcmd4)
            ' The path is words one to five plus word six on the same flag rule as the level-seven
            ' matches, with no value word.
            finalCommandToStore = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)
            If cmd_smae_hier(4) Or Not blnLeafStmt(5) Then
                finalCommandToStore = finalCommandToStore & " " & cmd_typed_split(6)

            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If Not config_rename_check(routvbles, finalCommandToStore, "") Then
                    statementpathcheck = False
                    Exit Sub
                Else
                    Exit Sub
                End If
            Else
                config_modify(routvbles, finalCommandToStore, "")
            End If


        Else
            ' Same fallback as at level seven: edit into a leaf is refused, a row without a
            ' same-hierarchy follower is accepted except under set, and otherwise the caller's
            ' Incomplete Command remains.
            dbr4.Close()
            If cmd_typed_split(0) = "edit" And leaf_stmt Then
                cmd_status = "Synatx error,cannot move to that hiererchy"

                Exit Sub
            ElseIf Not nxtcmdher And Not cmd_typed_split(0) = "set" Then
                cmd_status = ""
                Exit Sub

            End If
        End If
    End Sub

    ''' <summary>
    ''' Level-eight counterpart of the seventh-level match: it checks word eight under the chain
    ''' cmdindex(1) to cmdindex(7), stores the row in slot 7 of the flag arrays and slot 8 of
    ''' cmdindex, and hands on to the ninth level or its end_cmd check.
    ''' </summary>
    Private Sub check_commandineigthlevel(ByVal leaf_stmt As Boolean)
        'command with identifier in eigth level
        Dim finalstmt As String

        ' The same quote doubling and prefix wildcard as at level seven.
        Dim dbcmd8 As String = Replace(cmd_typed_split(8), "'", "''") & "%"
        Dim cmdexecute8 As OleDbCommand
        Dim dbr8 As OleDbDataReader
        Dim NoOfCmd8 As Integer = 0

        cmd_status = "Command Not Found"
        If Not leaf_stmt Or Not cmd_typed_split(0) = "edit" Then
            Dim sqlcmd8 As String = "SELECT * From commands8 WHERE commands8.command like '" & dbcmd8 & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
            cmdexecute8 = New OleDbCommand(sqlcmd8, Connection)
            dbr8 = cmdexecute8.ExecuteReader
            While dbr8.Read()


                NoOfCmd8 = NoOfCmd8 + 1
            End While
            dbr8.Close()
            ' The outcomes mirror level seven: zero tries the level-eight placeholders, two or
            ' more is ambiguous, and one is read again with a fresh reader.
            If NoOfCmd8 = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_eighthlevel()
            ElseIf NoOfCmd8 >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf NoOfCmd8 = 1 Then
                cmdexecute8 = New OleDbCommand(sqlcmd8, Connection)
                dbr8 = cmdexecute8.ExecuteReader
                Try
                dbr8.Read()

                cmd_status = ""
                commands(7) = dbr8("command")

                cmd_smae_hier(7) = dbr8("nextcmd_same_hierarchy")
                blnLeafStmt(7) = dbr8("leaf_stmt")
                cmdindex(8) = dbr8("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                For ol = 0 To UBound(routvbles) Step 1
                    routvbles(ol) = ""
                Next
                find_rout_vbles(sqlcmd8)
                ' The path is words one to six plus word seven when the level-six row has a
                ' same-hierarchy follower or the level-seven row is not a leaf; word eight is the
                ' value.
                finalstmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
                If cmd_smae_hier(5) Or Not blnLeafStmt(6) Then
                    finalstmt = finalstmt & " " & cmd_typed_split(7)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If Not config_rename_check(routvbles, finalstmt, cmd_typed_split(8)) Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, finalstmt, cmd_typed_split(8))
                End If

                ' UBound above 8 means a ninth word exists, so the reader is closed and level nine
                ' is tried with this row's leaf flag.
                If dbr8("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                    cmdindex(8) = dbr8("cmd_index")
                    leaf_stmt = dbr8("leaf_stmt")
                    dbr8.Close()
                    check_commandinninethlevel(leaf_stmt)
                ElseIf dbr8("nextlevel") = False And UBound(cmd_typed_split) >= 9 Then

                    cmd_status = "Command Not Found"

                ElseIf dbr8("nextlevel") = False And UBound(cmd_typed_split) = 8 Then
                    If cmd_typed_split(0) = "edit" And dbr8("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                        For ol = 0 To UBound(routvbles) Step 1
                            routvbles(ol) = ""
                        Next
                        find_rout_vbles(sqlcmd8)
                        finalstmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
                        If cmd_smae_hier(5) Or Not blnLeafStmt(6) Then
                            finalstmt = finalstmt & " " & cmd_typed_split(7)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If Not config_rename_check(routvbles, finalstmt, cmd_typed_split(8)) Then
                                statementpathcheck = False
                                Exit Sub
                            Else
                                Exit Sub
                            End If
                        Else
                            config_modify(routvbles, finalstmt, cmd_typed_split(8))
                        End If
                    End If
                ElseIf dbr8("nextlevel") = True And UBound(cmd_typed_split) <= 8 Then
                    cmd_status = "Incomplete Command"

                    leaf_stmt = dbr8("leaf_stmt")
                    Dim nxtcmdher As Boolean = dbr8("nextcmd_same_hierarchy")
                    dbr8.Close()
                    checkfor_endcommandin_ninethlevel(leaf_stmt, nxtcmdher)

                    Exit Sub
                End If
                Finally
                    dbr8.Close()
                End Try
            End If

        Else
            ' Reached only for edit when the level-seven row is a leaf.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If

    End Sub

End Module
