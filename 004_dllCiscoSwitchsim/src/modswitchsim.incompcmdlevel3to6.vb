' Walks the typed command words through levels three to six of the nested command tables,
' tblsublabcmds to tblsublabcmds5. At each level it decides whether the command is incomplete,
' complete, too long, or goes one level deeper. The checkthecondwhen routines read one level's
' rows and test the typed word with syntaxtblecheck. From there they descend through
' checkthecommand_in*level, pass an incomplete command to condtocheck_endcommand with an end_cmd
' query, or hand a row with values to a checkfor_incompcommand routine. That routine copies up to
' four column values into rvbles and applies them with add_int_details or ConfigureDevice. All
' results travel through shared module state: tblind holds the chosen row index per level, cmd the
' row being tested, and prompt, response, ifacetype, incompcmd and CommandFound carry the outcome.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Applies the values of the first row returned by strsql, with the first five command words as
    ''' the command text, and then restores prompt to prompttemp. Unlike the fourth- and fifth-level
    ''' versions, it does not look for the row whose command equals cmd.
    ''' </summary>
    Private Sub checkfor_incompcommand_insixthlevel(strsql As String, prompttemp As String)
        Dim i As Integer
        Dim sql As String
        Dim countfrom As Integer
        sql = ""
        Dim SqlCmd = New OleDbCommand(strsql, Connection)
        Dim dt = SqlCmd.ExecuteReader
        dt.Read()
        ' dt(3) is the number of values the row carries and sizes rvbles. A count of zero gives an
        ' empty array, and the loop below does nothing.
        Dim varcount As Integer = dt(3)
        ReDim rvbles(varcount - 1)
        i = 4
        countfrom = 0
        Dim j As Integer
        ' Values come from columns 4, 5 and 6 in order, then a fourth from column 11, after which
        ' the loop stops. For example, varcount 2 fills rvbles(0) and rvbles(1) from dt(4) and
        ' dt(5). Varcount 5 fills rvbles(0..2) from dt(4..6) and rvbles(3) from dt(11), and leaves
        ' rvbles(4) unset.
        For j = 0 To varcount - 1
            If i > 6 Then
                rvbles(countfrom) = dt(11)
                Exit For
            Else
                rvbles(countfrom) = dt(i)
                countfrom = countfrom + 1
                i = i + 1
            End If

        Next

        sql = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4)

        ' The prompt is tested before it is reset below, so the mode in force while the command
        ' was typed picks the target. Interface and subinterface modes go to add_int_details
        ' unless dev_used_ind is 2; every other case goes to ConfigureDevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, sql)
        Else
            ConfigureDevice(rvbles, sql)
        End If

        prompt = prompttemp

        dt.Close()
    End Sub


    ''' <summary>
    ''' Looks up the end_cmd row under the path of rows saved in tblind(0) to tblind(4), with the
    ''' top-level row tied to dev_used_ind. When no such row exists, nothing changes, not even
    ''' prompt.
    ''' </summary>
    Private Sub checkfor_endcmd_insixthlevel(prompttemp As String)
        Dim strsql As String
        Dim sql As String
        Dim cmd1 As String
        Dim countfrom As Integer
        Dim i As Integer

        cmd1 = "end_cmd"

        ' Each nested subquery pins one level to the row index saved in tblind for that level, and
        ' the next level's ref to that row. The result is therefore the end_cmd child of exactly
        ' that chain.
        strsql = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" + cmd1 + "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" + CStr(tblind(4)) + "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" + CStr(tblind(3)) + "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" + CStr(tblind(2)) + "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" + CStr(tblind(1)) + "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" + CStr(tblind(0)) + "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))"

        Dim SqlCmd = New OleDbCommand(strsql, Connection)
        Dim dt = SqlCmd.ExecuteReader
        If dt.HasRows Then


            dt.Read()
            ' Finding the end_cmd row marks the command as no longer incomplete.
            incompcmd = False

            ' Only rows with column 2 set carry values. The copy below matches
            ' checkfor_incompcommand_insixthlevel, but the command text here uses six words.
            If dt(2) = True Then
                Dim varcount As Integer = dt(3)
                ReDim rvbles(varcount - 1)
                i = 4
                countfrom = 0
                Dim j As Integer
                For j = 0 To varcount - 1
                    If i > 6 Then
                        rvbles(countfrom) = dt(11)
                        Exit For
                    Else
                        rvbles(countfrom) = dt(i)
                        countfrom = countfrom + 1
                        i = i + 1
                    End If

                Next

                sql = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, sql)
                Else
                    ConfigureDevice(rvbles, sql)
                End If


            End If
            prompt = prompttemp
            ' Once the prompt moves to prompttemp, the stored interface type survives only in
            ' interface, line and subinterface modes. The range slots 1 to 12 survive only in
            ' interface-range mode.
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                Dim b As Integer
                For b = 1 To 12
                    ifacetype_range(b) = "nill"
                Next

            End If

        End If

        dt.Close()


    End Sub

    ''' <summary>
    ''' Matches the fourth typed word, cmdtypedsplit(3), against each candidate row of strsql.
    ''' Column 7 set means the row leads to deeper rows; column 2 set means it carries values to
    ''' apply. The first decisive outcome leaves the loop, but a row that only descends lets later
    ''' rows be tested too. At least four typed words are needed, or reading the fourth word fails.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forfourthlevel(strsql As String, prompttemp As String)
        Dim SqlCmd As OleDbCommand

        Dim cmd1 As String
        cmd1 = "end_cmd"


        Dim sql As String

        sql = ""
        SqlCmd = New OleDbCommand(strsql, Connection)
        Dim dt = SqlCmd.ExecuteReader
        While dt.Read
            ' cmd keeps the command of the row under test; checkfor_incompcommand_infourthlevel
            ' later uses it to find that row again.
            cmd = dt(1)
            CurrentCommandValue = cmdtypedsplit(3)
            If syntaxtblecheck(cmd, CurrentCommandValue) Then

                cmdstatus = True
                ' The typed command ends at this word, but the row leads further, so the command
                ' is incomplete. The row index becomes tblind(3), and the end_cmd child of this
                ' row is looked up so condtocheck_endcommand can decide using the four typed
                ' words.
                If dt(7) = True And UBound(cmdtypedsplit) <= 3 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True


                    tblind(3) = dt(0)
                    sql = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" + cmd1 + "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" + CStr(tblind(3)) + "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" + CStr(tblind(2)) + "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" + CStr(tblind(1)) + "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" + CStr(tblind(0)) + "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "

                    Dim s As String = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3)

                    ' The parentheses around sql pass a copy, so the call cannot change the local
                    ' sql even through a ByRef parameter.
                    condtocheck_endcommand((sql), prompttemp, s)


                    Exit While
                ElseIf dt(7) = False And UBound(cmdtypedsplit) >= 4 Then


                    ' More words were typed than a row with no deeper entries accepts, so the
                    ' search stops without setting CommandFound.
                    Exit While


                ElseIf dt(7) = False And UBound(cmdtypedsplit) = 3 And dt(2) = False Then
                    ' Exactly four words, on a row with no deeper entries and no values, means the
                    ' command is complete. The prompt moves to prompttemp, and the row's column 8
                    ' text becomes the response, or empty when it is null.
                    incompcmd = False
                    prompt = prompttemp
                    Dim val As String
                    CommandFound = True


                    val = IIf(IsDBNull(dt(8)), "", dt(8))
                    response = val

                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        Exit While
                    Else
                        Dim k As Integer
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next

                        Exit While
                    End If
                ElseIf dt(7) = True And UBound(cmdtypedsplit) > 3 Then
                    ' More words follow and the row leads deeper, so CommandFound is set now and
                    ' the descent happens further down.
                    CommandFound = True

                End If


                ' Reached only when no branch above left the loop. A row that carries values, with
                ' exactly four words typed, is applied instead of descending.
                If dt(2) = True And UBound(cmdtypedsplit) = 3 Then
                    incompcmd = False
                    CommandFound = True
                    ' Re-runs the caller's query and applies the row whose command is cmd.
                    checkfor_incompcommand_infourthlevel(strsql, prompttemp)
                    Exit While
                End If
                ' Column 7 true here implies more than four words, since the four-word case
                ' already left the loop, so cmdtypedsplit(4) exists for the fifth-level check.
                If dt(7) = True Then
                    tblind(3) = dt(0)
                    checkthecommand_infifthlevel(cmdtypedsplit(4), prompttemp)
                End If

            End If
        End While

        dt.Close()

    End Sub

    ''' <summary>
    ''' Uses the same decision table as the fourth-level routine, one level deeper. It tests
    ''' cmdtypedsplit(4), saves tblind(4), builds the end_cmd query on tblsublabcmds5, and descends
    ''' with cmdtypedsplit(5). At least five typed words are required.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forfifthlevel(strsql As String, prompttemp As String)
        Dim SqlCmd As OleDbCommand

        Dim cmd1 As String
        cmd1 = "end_cmd"


        Dim sql As String

        sql = ""


        SqlCmd = New OleDbCommand(strsql, Connection)
        Dim dt = SqlCmd.ExecuteReader
        While dt.Read
            cmd = dt(1)
            CurrentCommandValue = cmdtypedsplit(4)
            If syntaxtblecheck(cmd, CurrentCommandValue) Then
                cmdstatus = True
                ' Worked case: typed words a b c d e give UBound 4, so a matching row with column
                ' 7 set makes the command incomplete, with five words passed on.
                If dt(7) = True And UBound(cmdtypedsplit) <= 4 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True


                    tblind(4) = dt(0)
                    sql = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" + cmd1 + "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" + CStr(tblind(4)) + "'  and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" + CStr(tblind(3)) + "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" + CStr(tblind(2)) + "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" + CStr(tblind(1)) + "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" + CStr(tblind(0)) + "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "

                    Dim s As String = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4)

                    condtocheck_endcommand((sql), prompttemp, s)


                    Exit While
                ElseIf dt(7) = False And UBound(cmdtypedsplit) >= 5 Then


                    Exit While
                ElseIf dt(7) = False And UBound(cmdtypedsplit) = 4 And dt(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    Dim val As String
                    CommandFound = True


                    val = IIf(IsDBNull(dt(8)), "", dt(8))
                    response = val

                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        Exit While
                    Else
                        Dim k As Integer
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next

                        Exit While
                    End If
                ElseIf dt(7) = True And UBound(cmdtypedsplit) > 4 Then
                    CommandFound = True

                End If


                ' The values are applied by checkfor_incompcommand_infifthlevel, which scans
                ' strsql again for the row whose command equals cmd.
                If dt(2) = True And UBound(cmdtypedsplit) = 4 Then
                    incompcmd = False
                    CommandFound = True
                    checkfor_incompcommand_infifthlevel(strsql, prompttemp)
                    Exit While
                End If
                ' As at the fourth level, column 7 true here implies a sixth typed word exists for
                ' the next check.
                If dt(7) = True Then
                    tblind(4) = dt(0)
                    checkthecommand_insixthlevel(cmdtypedsplit(5), prompttemp)
                End If
            End If
        End While

        dt.Close()

    End Sub


    ''' <summary>
    ''' Fifth-level routine that applies the matched row's values using the first five command
    ''' words, then restores the prompt.
    ''' </summary>
    Private Sub checkfor_incompcommand_infifthlevel(strsql As String, prompttemp As String)
        Dim i As Integer
        Dim sql As String
        Dim countfrom As Integer
        sql = ""
        Dim SqlCmd = New OleDbCommand(strsql, Connection)
        Dim dt = SqlCmd.ExecuteReader
        ' Skips rows until column 1 equals cmd, the command the caller's loop set from a row of
        ' this same query. If several rows share that text, the first one wins.
        Do While dt.Read()
            If dt(1) = cmd Then Exit Do
        Loop
        Dim varcount As Integer = dt(3)
        ReDim rvbles(varcount - 1)
        i = 4
        countfrom = 0
        Dim j As Integer
        For j = 0 To varcount - 1
            If i > 6 Then
                rvbles(countfrom) = dt(11)
                Exit For
            Else
                rvbles(countfrom) = dt(i)
                countfrom = countfrom + 1
                i = i + 1
            End If

        Next

        sql = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, sql)
        Else
            ConfigureDevice(rvbles, sql)
        End If

        prompt = prompttemp

        dt.Close()
    End Sub

    ''' <summary>
    ''' Fourth-level twin of checkfor_incompcommand_infifthlevel: it finds the row matching cmd the
    ''' same way and applies it using the first four command words.
    ''' </summary>
    Private Sub checkfor_incompcommand_infourthlevel(strsql As String, prompttemp As String)
        Dim i As Integer
        Dim sql As String
        Dim countfrom As Integer
        sql = ""
        Dim SqlCmd = New OleDbCommand(strsql, Connection)
        Dim dt = SqlCmd.ExecuteReader
        Do While dt.Read()
            If dt(1) = cmd Then Exit Do
        Loop
        Dim varcount As Integer = dt(3)
        ReDim rvbles(varcount - 1)
        i = 4
        countfrom = 0
        Dim j As Integer
        For j = 0 To varcount - 1
            If i > 6 Then
                rvbles(countfrom) = dt(11)
                Exit For
            Else
                rvbles(countfrom) = dt(i)
                countfrom = countfrom + 1
                i = i + 1
            End If

        Next

        sql = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, sql)
        Else
            ConfigureDevice(rvbles, sql)
        End If

        prompt = prompttemp

        dt.Close()
    End Sub

    ''' <summary>
    ''' Third-level version of the matching loop, testing cmdtypedsplit(2). It adds special cases
    ''' for ipv6 address values, ping ipv6 targets, banner motd, and commands whose second word is
    ''' login or exec.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forthirdlevel(strsql As String, prompttemp As String)
        Dim SqlCmd As OleDbCommand

        Dim cmd1 As String
        cmd1 = "end_cmd"


        Dim sql As String

        sql = ""


        SqlCmd = New OleDbCommand(strsql, Connection)
        Dim dt = SqlCmd.ExecuteReader
        While dt.Read
            cmd = dt(1)
            CurrentCommandValue = cmdtypedsplit(2)
            ' For ipv6 address (or its short forms add and addr) and for ping ipv6, with at least
            ' four words, the third and fourth words are checked together. For example, typed ipv6
            ' address X Y gives the value X Y.
            If cmdtypedsplit(0) = "ipv6" And (cmdtypedsplit(1) = "address" Or cmdtypedsplit(1) = "add" Or cmdtypedsplit(1) = "addr") And UBound(cmdtypedsplit) > 2 Then
                CurrentCommandValue = cmdtypedsplit(2) + " " + cmdtypedsplit(3)
            ElseIf cmdtypedsplit(0) = "ping" And cmdtypedsplit(1) = "ipv6" And UBound(cmdtypedsplit) > 2 Then
                CurrentCommandValue = cmdtypedsplit(2) + " " + cmdtypedsplit(3)

            End If

            If syntaxtblecheck(cmd, CurrentCommandValue) Then
                cmdstatus = True
                ' The banner test holds only when the first word is not banner and the second is
                ' not motd. Either of those words keeps the command out of the incomplete and
                ' too-long branches.
                If dt(7) = True And UBound(cmdtypedsplit) <= 2 And (CommandWords(0) <> "banner" And CommandWords(1) <> "motd") Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True


                    tblind(2) = dt(0)
                    sql = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" + cmd1 + "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" + CStr(tblind(2)) + "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" + CStr(tblind(1)) + "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" + CStr(tblind(0)) + "' and tblsublabcmds.ref = " & dev_used_ind & " ))) "

                    Dim s As String = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2)

                    condtocheck_endcommand((sql), prompttemp, s)


                    Exit While
                ElseIf dt(7) = False And UBound(cmdtypedsplit) >= 3 And (CommandWords(0) <> "banner" And CommandWords(1) <> "motd") Then

                    ' After an ipv6 command, a fourth word of EUI-64, in any letter case, counts
                    ' as found rather than too long. Any other extra word stops the search
                    ' unfound.
                    If cmdtypedsplit(0) = "ipv6" And UCase(cmdtypedsplit(3)) = "EUI-64" Then
                        CommandFound = True
                        Exit While

                    Else
                        Exit While

                    End If
                ElseIf dt(7) = False And UBound(cmdtypedsplit) = 2 And dt(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    Dim val As String
                    CommandFound = True


                    val = IIf(IsDBNull(dt(8)), "", dt(8))
                    response = val

                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        Exit While
                    Else
                        Dim k As Integer
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next

                        Exit While
                    End If
                ElseIf dt(7) = True And UBound(cmdtypedsplit) > 2 Then
                    CommandFound = True

                End If


                ' And binds tighter than Or here. The branch runs for a row with values and
                ' exactly three words, for banner motd, or for any command whose second word is
                ' login or exec, whatever the word count.
                If (dt(2) = True And UBound(cmdtypedsplit) = 2 Or (CommandWords(0) = "banner" And CommandWords(1) = "motd" Or CommandWords(1) = "login" Or CommandWords(1) = "exec")) Then
                    incompcmd = False
                    CommandFound = True
                    checkfor_incompcommand_inthirdlevel(strsql, prompttemp)
                    Exit While
                End If
                ' Descends with the fourth typed word after saving this row's index in tblind(2).
                If dt(7) = True Then
                    tblind(2) = dt(0)
                    checkthecommand_infourthlevel(cmdtypedsplit(3), prompttemp)
                End If
            End If
        End While

        dt.Close()

    End Sub

    ''' <summary>
    ''' Applies the first row of strsql, not the row matching cmd, with only the first two command
    ''' words as the command text. Otherwise it follows the same copy and dispatch as the other
    ''' incomplete-command routines.
    ''' </summary>
    Private Sub checkfor_incompcommand_inthirdlevel(strsql As String, prompttemp As String)
        Dim i As Integer
        Dim sql As String
        Dim countfrom As Integer
        sql = ""
        Dim SqlCmd = New OleDbCommand(strsql, Connection)
        Dim dt = SqlCmd.ExecuteReader
        dt.Read()
        Dim varcount As Integer = dt(3)
        ReDim rvbles(varcount - 1)
        i = 4
        countfrom = 0
        Dim j As Integer
        For j = 0 To varcount - 1
            If i > 6 Then
                rvbles(countfrom) = dt(11)
                Exit For
            Else
                rvbles(countfrom) = dt(i)
                countfrom = countfrom + 1
                i = i + 1
            End If

        Next

        ' Only two words form the command text here, even though the match happened at the third
        ' level.
        sql = CommandWords(0) + " " + CommandWords(1)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, sql)
        Else
            ConfigureDevice(rvbles, sql)
        End If

        prompt = prompttemp

        dt.Close()
    End Sub
End Module
