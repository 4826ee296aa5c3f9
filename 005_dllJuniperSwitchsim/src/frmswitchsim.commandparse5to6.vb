' Resolves the fifth and sixth words of a typed command, with identifier-placeholder fallbacks at
' the fourth and fifth words, against the hierarchy of tables commands1 to commands6 over the OLE
' DB connection con. Each level query keeps only rows whose ref chain runs through the cmd_index
' values already stored in cmdindex for the lower levels, so cmdindex(1) up to the level's parent
' must be set before a method runs. A word is matched by prefix; zero matches fall back to "<…>"
' rows checked with identfier_syntax_validate, and two or more matches are reported as ambiguous.
' A single match fills commands, cmd_smae_hier, blnLeafStmt and cmdindex for that level, clears
' routvbles, calls find_rout_vbles, and passes the path prefix to config_rename_check or
' config_modify. When the words run out on a row whose nextlevel is True, the end-command checks
' look for an "end_cmd" child row to decide whether cmd_status stays "Incomplete Command".
Imports System.Data.OleDb
Imports System.Threading.Thread


Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs when the fourth word matches no keyword. It tries the level-4 placeholder rows under
    ''' the current path and accepts the first one whose pattern validates the typed word, then
    ''' applies it the same way a keyword match would be applied.
    ''' </summary>
    Private Sub checkfor_anglebracfor_fourthlevel()


        ' With the trailing % wildcard, LIKE selects every level-4 row whose command text starts
        ' with "<", and no keyword rows.
        Dim ident As String = "<%"
        Dim leaf_stmt As Boolean
        Dim common As String
        Dim rd_tm As OleDbDataReader

        ' Each nested IN keeps only rows whose ref is the cmd_index chosen one level down. The
        ' cmdindex values carry no wildcards, so each LIKE on them acts as an equality test.
        Dim syntaxSQL = "SELECT * From commands4 WHERE commands4.command like '" & ident & "' and ref in" &
        "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" &
        "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" &
        "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "


        Dim Command30 As OleDbCommand = New OleDbCommand(syntaxSQL, con)
        rd_tm = Command30.ExecuteReader


        Dim CmdPar1, CmdPar2 As String
        ' Rows are tried in reader order. A row whose pattern rejects the word is skipped, and if
        ' no row validates, cmd_status keeps the value the caller set.
        While rd_tm.Read

            CmdPar1 = rd_tm.Item("command")
            CmdPar2 = cmd_typed_split(4)

            If (identfier_syntax_validate(CmdPar1, CmdPar2) = True) Then


                ' Stores the word the user typed, not the placeholder text, so later steps see the
                ' actual identifier.
                commands(3) = cmd_typed_split(4)

                cmd_smae_hier(3) = rd_tm.Item("nextcmd_same_hierarchy")
                blnLeafStmt(3) = rd_tm.Item("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3)

                ' Blanks every slot before find_rout_vbles refills them, so values from an earlier
                ' level cannot carry over.
                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next

                find_rout_vbles(syntaxSQL)


                ' Builds the path passed to the config calls. For the words "set a b c d" this is
                ' "a b", and it grows to "a b c" when cmd_smae_hier(1) is True or blnLeafStmt(2)
                ' is False.
                common = cmd_typed_split(1) & " " & cmd_typed_split(2)
                If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                    common = common & " " & cmd_typed_split(3)
                End If

                ' For rename and annotate, a failed check clears statementpathcheck and stops at
                ' once. The reader is closed first because Exit Sub skips the Close after the
                ' loop.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, common, cmd_typed_split(4)) = False Then
                        statementpathcheck = False
                        rd_tm.Close()
                        Exit Sub
                    End If

                Else
                    Call config_modify(routvbles, common, cmd_typed_split(4))
                End If


                ' UBound gives the index of the last word, so UBound 4 means the fourth word is
                ' last. With a deeper level still expected, the command is incomplete unless the
                ' fifth-level end check finds an end_cmd row.
                If rd_tm.Item("nextlevel") = True And UBound(cmd_typed_split) <= 4 Then
                    cmd_status = "Incomplete Command"


                    cmdindex(4) = rd_tm.Item("cmd_index")
                    leaf_stmt = rd_tm.Item("leaf_stmt")
                    Dim cmd_sam_hier As Boolean
                    cmd_sam_hier = rd_tm.Item("nextcmd_same_hierarchy")

                    checkfor_endcommandin_fifthlevel(leaf_stmt, cmd_sam_hier)
                    Exit While

                ElseIf rd_tm.Item("nextlevel") = False And UBound(cmd_typed_split) >= 5 Then
                    Exit While

                ElseIf rd_tm.Item("nextlevel") = False And UBound(cmd_typed_split) = 4 Then
                    cmd_status = ""
                    Exit While
                ElseIf rd_tm.Item("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmd_status = ""

                End If


                ' This is reached only in the case nextlevel True with more words, because every
                ' other branch has already exited the loop. After check_commandinfifthlevel
                ' returns, the loop goes on to any further placeholder rows.
                If rd_tm.Item("nextlevel") = True Then
                    cmdindex(4) = rd_tm.Item("cmd_index")
                    leaf_stmt = rd_tm.Item("leaf_stmt")
                    check_commandinfifthlevel(leaf_stmt)

                End If


            End If



        End While
        rd_tm.Close()
    End Sub

    ''' <summary>
    ''' Matches the fifth word as a keyword under the path fixed by cmdindex(1) to cmdindex(4), then
    ''' either descends to the sixth word or settles cmd_status. The leaf_stmt argument describes
    ''' the fourth-level row.
    ''' </summary>
    Private Sub check_commandinfifthlevel(ByVal leaf_stmt As Boolean)

        ' Doubling single quotes keeps the word inside the quoted SQL literal, and the appended %
        ' turns the match into a prefix match. A typed "in" therefore matches every level-5
        ' command that starts with "in".
        Dim ident As String = Replace(cmd_typed_split(5), "'", "''") & "%"
        Dim rd_tm As OleDbDataReader
        Dim commd_index As Integer = 0
        ' This default survives only if no branch below overwrites it.
        cmd_status = "Command Not Found"


        ' An edit cannot move below a leaf statement, so the query is skipped entirely.
        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
        Else
            Dim syntaxSQL = "SELECT * From commands5 WHERE commands5.command like '" & ident & "' and ref in" &
           "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" &
           "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" &
           "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" &
           "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "


            Dim Command30 As OleDbCommand = New OleDbCommand(syntaxSQL, con)
            rd_tm = Command30.ExecuteReader
            ' Only the row count is needed here. The reader is forward-only, so the single-match
            ' case below runs the query a second time to read that row.
            While rd_tm.Read
                commd_index = commd_index + 1
            End While
            rd_tm.Close()

            ' With no keyword match, the placeholder check may still accept the word. If it does
            ' not, this message stays.
            If commd_index = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_fifthlevel()

            ElseIf commd_index >= 2 Then
                cmd_status = "Ambigiuos Command"

            ElseIf commd_index = 1 Then

                ' The Try/Finally closes this second reader on every path, including each Exit Sub
                ' inside the block.
                Dim Command31 As OleDbCommand = New OleDbCommand(syntaxSQL, con)
                rd_tm = Command31.ExecuteReader
                Try
                rd_tm.Read()


                cmd_status = ""
                commands(4) = rd_tm.Item("command")

                cmd_smae_hier(4) = rd_tm.Item("nextcmd_same_hierarchy")
                blnLeafStmt(4) = rd_tm.Item("leaf_stmt")
                ' Records the matched row's index so the sixth-level queries can chain through it.
                cmdindex(5) = rd_tm.Item("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)


                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next

                find_rout_vbles(syntaxSQL)


                ' For "set a b c d e" the path is "a b c", and it becomes "a b c d" when
                ' cmd_smae_hier(2) is True or blnLeafStmt(3) is False.
                Dim common = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
                If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                    common = common & " " & cmd_typed_split(4)
                End If


                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then

                    If config_rename_check(routvbles, common, cmd_typed_split(5)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    End If

                Else
                    Call config_modify(routvbles, common, cmd_typed_split(5))
                End If

                ' UBound greater than 5 means a sixth word exists, and the row allows a deeper
                ' level, so resolution continues one level down.
                If rd_tm.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = rd_tm.Item("cmd_index")
                    leaf_stmt = rd_tm.Item("leaf_stmt")
                    check_commandinsixthlevel(leaf_stmt)
                    Exit Sub

                ElseIf rd_tm.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then
                    cmd_status = "Command Not Found"
                    Exit Sub


                ElseIf rd_tm.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    If cmd_typed_split(0) = "edit" And rd_tm.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"

                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)


                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next

                        find_rout_vbles(syntaxSQL)


                        common = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
                        If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                            common = common & " " & cmd_typed_split(4)
                        End If


                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then

                            If config_rename_check(routvbles, common, cmd_typed_split(5)) = False Then
                                statementpathcheck = False
                                Exit Sub
                            End If

                        Else
                            Call config_modify(routvbles, common, cmd_typed_split(5))

                        End If
                    End If

                ElseIf rd_tm.Item("nextlevel") = True And UBound(cmd_typed_split) = 5 Then
                    cmd_status = "Incomplete Command"

                    leaf_stmt = rd_tm.Item("leaf_stmt")
                    Dim cmd_sam_hier As Boolean = rd_tm.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_sixthlevel(leaf_stmt, cmd_sam_hier)
                    Exit Sub

                End If
                Finally
                    rd_tm.Close()
                End Try

            End If

        End If




    End Sub

    ''' <summary>
    ''' Runs when the fifth word matches no keyword. It tries the level-5 placeholder rows under the
    ''' path ending at cmdindex(4) and accepts the first one whose pattern validates the typed word.
    ''' </summary>
    Private Sub checkfor_anglebracfor_fifthlevel()


        Dim ident As String = "<%"
        Dim rd_tm As OleDbDataReader
        Dim common As String


        Dim syntaxSQL = "SELECT * From commands5 WHERE commands5.command like '" & ident & "' and ref in" &
        "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" &
        "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" &
        "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" &
        "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "


        Dim Command30 As OleDbCommand = New OleDbCommand(syntaxSQL, con)
        rd_tm = Command30.ExecuteReader
        Dim leaf_stmt As Boolean


        Dim CmdPar1, CmdPar2 As String
        While rd_tm.Read

            CmdPar1 = rd_tm.Item("command")
            CmdPar2 = cmd_typed_split(5)


            If (identfier_syntax_validate(CmdPar1, CmdPar2) = True) Then

                ' Stores the typed identifier itself at slot 4, the same slot
                ' check_commandinfifthlevel fills for a keyword.
                commands(4) = cmd_typed_split(5)
                cmd_smae_hier(4) = rd_tm.Item("nextcmd_same_hierarchy")
                blnLeafStmt(4) = rd_tm.Item("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)

                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next

                find_rout_vbles(syntaxSQL)


                ' Uses the same path rule as check_commandinfifthlevel: words 1 to 3, plus word 4
                ' when cmd_smae_hier(2) is True or blnLeafStmt(3) is False.
                common = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
                If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                    common = common & " " & cmd_typed_split(4)
                End If

                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, common, cmd_typed_split(5)) = False Then
                        statementpathcheck = False
                        rd_tm.Close()
                        Exit Sub
                    End If

                Else
                    Call config_modify(routvbles, common, cmd_typed_split(5))
                End If


                ' This is the fourth-level branch table shifted by one word: Incomplete with an
                ' end check, unchanged status, cleared status, or fall-through to descend.
                If rd_tm.Item("nextlevel") = True And UBound(cmd_typed_split) <= 5 Then
                    cmd_status = "Incomplete Command"

                    cmdindex(5) = rd_tm.Item("cmd_index")
                    leaf_stmt = rd_tm.Item("leaf_stmt")

                    Dim cmd_sam_hr As Boolean = rd_tm.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_sixthlevel(leaf_stmt, cmd_sam_hr)

                    Exit While
                ElseIf rd_tm.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then
                    Exit While

                ElseIf rd_tm.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    cmd_status = ""
                    Exit While
                ElseIf rd_tm.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmd_status = ""

                End If


                ' This is reached only when nextlevel is True and more words follow, since every
                ' other branch leaves the loop.
                If rd_tm.Item("nextlevel") = True Then

                    cmdindex(5) = rd_tm.Item("cmd_index")
                    leaf_stmt = rd_tm.Item("leaf_stmt")
                    check_commandinsixthlevel(leaf_stmt)


                End If

            End If


        End While
        rd_tm.Close()

    End Sub


    ''' <summary>
    ''' Decides whether a command whose last word is the fifth can stand alone, by looking for an
    ''' "end_cmd" child under the path ending at cmdindex(5).
    ''' </summary>
    Private Sub checkfor_endcommandin_sixthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)

        ' This pattern has no wildcard, so only a row whose command is exactly end_cmd matches.
        Dim ident As String = "end_cmd"
        Dim rd_tm As OleDbDataReader
        Dim common As String
        Dim syntaxSQL = "SELECT * From commands6 WHERE commands6.command like '" & ident & "' and ref in" &
       "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " &
       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" &
       "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" &
       "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" &
       "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "


        Dim Command124 As OleDbCommand = New OleDbCommand(syntaxSQL, con)

        rd_tm = Command124.ExecuteReader
        ' Only existence matters, so the reader is closed before find_rout_vbles and the config
        ' calls run.
        Dim has_rows As Boolean = rd_tm.HasRows
        rd_tm.Close()
        ' An end_cmd row makes the command complete. The config calls then receive an empty string
        ' in place of a word.
        If has_rows Then

            cmd_status = ""
            For i = 0 To UBound(routvbles)
                routvbles(i) = ""
            Next
            find_rout_vbles(syntaxSQL)

            ' The path is built from words 1 to 3, plus word 4 under cmd_smae_hier(2) or not
            ' blnLeafStmt(3).
            common = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
            If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                common = common & " " & cmd_typed_split(4)
            End If


            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then

                If config_rename_check(routvbles, common, "") = False Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else

                Call config_modify(routvbles, common, "")

                Exit Sub
            End If


        Else
            ' With no end_cmd row, an edit that lands on a leaf is rejected.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
                Exit Sub

            End If

            ' The status is cleared only when the row has no follow-on command at the same
            ' hierarchy and the verb is not set. A set therefore keeps "Incomplete Command".
            If nxtcmdher = False Then

                If cmd_typed_split(0) <> "set" Then
                    cmd_status = ""
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Makes the same end_cmd decision as the sixth-level check, one level lower, for a command
    ''' whose last word is the fourth, under the path ending at cmdindex(4).
    ''' </summary>
    Private Sub checkfor_endcommandin_fifthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)

        Dim ident As String = "end_cmd"
        Dim rd_tm As OleDbDataReader
        Dim common As String
        Dim syntaxSQL = "SELECT * From commands5 WHERE commands5.command like '" & ident & "' and ref in" &
       "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" &
       "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" &
       "(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" &
       "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "


        Dim Command124 As OleDbCommand = New OleDbCommand(syntaxSQL, con)

        rd_tm = Command124.ExecuteReader
        Dim has_rows As Boolean = rd_tm.HasRows
        rd_tm.Close()
        If has_rows Then

            cmd_status = ""
            For i = 0 To UBound(routvbles)
                routvbles(i) = ""
            Next
            find_rout_vbles(syntaxSQL)

            ' The path matches the fourth-level rule: words 1 and 2, plus word 3 when
            ' cmd_smae_hier(1) is True or blnLeafStmt(2) is False.
            common = cmd_typed_split(1) & " " & cmd_typed_split(2)
            If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                common = common & " " & cmd_typed_split(3)
            End If


            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then

                If config_rename_check(routvbles, common, "") = False Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else

                Call config_modify(routvbles, common, "")

                Exit Sub
            End If


        Else
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
                Exit Sub

            End If

            If nxtcmdher = False Then

                If cmd_typed_split(0) <> "set" Then
                    cmd_status = ""
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Matches the sixth word as a keyword under the path fixed by cmdindex(1) to cmdindex(5),
    ''' following the same pattern as check_commandinfifthlevel one level deeper.
    ''' </summary>
    Private Sub check_commandinsixthlevel(ByVal leaf_stmt As Boolean)

        ' The same quote doubling and prefix % are used as at the fifth level.
        Dim ident As String = Replace(cmd_typed_split(6), "'", "''") & "%"


        cmd_status = "Command Not Found"

        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
        Else

            Dim syntaxSQL = "SELECT * From commands6 WHERE commands6.command like '" & ident & "' and ref in" &
           "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " &
           " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" &
           "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" &
           "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" &
           "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "


            Dim rd_tm As OleDbDataReader
            Dim commd_index As Integer = 0
            Dim Command30 As OleDbCommand = New OleDbCommand(syntaxSQL, con)
            rd_tm = Command30.ExecuteReader
            While rd_tm.Read
                commd_index = commd_index + 1
            End While
            rd_tm.Close()

            ' With no keyword match, the sixth-level placeholder rows are tried next.
            If commd_index = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_sixthlevel()

            ElseIf commd_index >= 2 Then
                cmd_status = "Ambigiuos Command"

            ElseIf commd_index = 1 Then
                Dim Command31 As OleDbCommand = New OleDbCommand(syntaxSQL, con)
                rd_tm = Command31.ExecuteReader
                Try
                rd_tm.Read()

                cmd_status = ""
                commands(5) = rd_tm.Item("command")

                cmd_smae_hier(5) = rd_tm.Item("nextcmd_same_hierarchy")
                blnLeafStmt(5) = rd_tm.Item("leaf_stmt")
                ' Records the matched row's index for any seventh-level lookup.
                cmdindex(6) = rd_tm.Item("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)


                For i = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next

                find_rout_vbles(syntaxSQL)


                ' For "set a b c d e f" the path is "a b c d", and it becomes "a b c d e" when
                ' cmd_smae_hier(3) is True or blnLeafStmt(4) is False.
                Dim common = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)
                If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                    common = common & " " & cmd_typed_split(5)
                End If


                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then

                    If config_rename_check(routvbles, common, cmd_typed_split(6)) = False Then
                        statementpathcheck = False
                        Exit Sub
                    End If
                Else
                    Call config_modify(routvbles, common, cmd_typed_split(6))

                End If

                ' UBound greater than 6 means a seventh word exists, so resolution continues one
                ' level down.
                If rd_tm.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = rd_tm.Item("cmd_index")
                    leaf_stmt = rd_tm.Item("leaf_stmt")
                    check_commandinseventhlevel(leaf_stmt)
                    Exit Sub

                ElseIf rd_tm.Item("nextlevel") = False And UBound(cmd_typed_split) >= 7 Then
                    cmd_status = "Command Not Found"
                    Exit Sub


                ElseIf rd_tm.Item("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    If cmd_typed_split(0) = "edit" And rd_tm.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"

                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)


                        For i = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next

                        find_rout_vbles(syntaxSQL)


                        common = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) &
                            " " & cmd_typed_split(4)
                        If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                            common = common & " " & cmd_typed_split(5)
                        End If


                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then


                            If config_rename_check(routvbles, common, cmd_typed_split(6)) = False Then
                                statementpathcheck = False
                                Exit Sub
                            End If

                        Else
                            Call config_modify(routvbles, common, cmd_typed_split(6))
                            Exit Sub

                        End If
                    End If

                ElseIf rd_tm.Item("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    cmd_status = "Incomplete Command"
                    leaf_stmt = rd_tm.Item("leaf_stmt")

                    Dim cmd_sam_hier As Boolean = rd_tm.Item("nextcmd_same_hierarchy")
                    checkfor_endcommandin_seventhlevel(leaf_stmt, cmd_sam_hier)

                    Exit Sub
                End If
                Finally
                    rd_tm.Close()
                End Try

            End If

        End If


    End Sub

End Class
