' Resolves the eighth, ninth and tenth words of a typed switch command against a chain of command
' tables, where each row's ref points to its parent's tbl_index and tblind(k) holds the index
' matched at level k, up to a root row whose ref is dev_used_ind. A level check prefix-matches the
' typed word and counts the hits to tell none, one or ambiguous apart. When nothing matches, it
' hands a query for '<'-prefixed parameter rows to a per-level condition routine. On a single hit
' it either descends to the next level, looks for the row's end_cmd child when the typed words
' stop early, or finishes: the response comes from column 8, and variables from columns 4–6 and 11
' go into rvbles for add_int_details or ConfigureDevice. All routines share module state
' (cmdtypedsplit, CommandWords, tblind, rvbles, prompt, cmd and the
' CommandFound/cmdstatus/incompcmd/AmbiguousCommand flags), so tblind(0..7) must be filled before
' the ninth-level check runs.
Partial Module modswitchsim


    Private Sub checkthecondwhen_iiszero_foreighthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim dr As OleDb.OleDbDataReader
        Dim nestcmd As String
        Dim tempcmd As String
        nestcmd = "end_cmd"
        tempcmd = "" 'this string decides the command to follow if there is no command under 7th level 
        Dim dbcmd As New OleDb.OleDbCommand(strsql, Connection)
        dr = dbcmd.ExecuteReader()
        Do While dr.Read()
            ' cmd is module-level; checkfor_incompcommand_ineigththlevel re-runs strsql and uses
            ' it to find this same row again.
            cmd = dr(1)
            CurrentCommandValue = cmdtypedsplit(7)

            If syntaxtblecheck(cmd, CurrentCommandValue) Then
                cmdstatus = True
                ' The row has children but the typed words stop here (UBound 7 means eight words),
                ' so the command counts as incomplete unless an end_cmd child exists, which
                ' condtocheck_endcommand decides from tempcmd.
                If dr(7) = True And UBound(cmdtypedsplit) <= 7 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(7) = dr(0)

                    ' Looks for the end_cmd child in tblsublabcmds8 under this row, walking ref up
                    ' through tblind(6) to tblind(0) and the root row for dev_used_ind. The LIKE
                    ' patterns carry no wildcard, so they match the indices exactly.
                    tempcmd = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & nestcmd & "' " &
                            "and ref in(SELECT tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in( " &
                                    "SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' " &
                                   "and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' " &
                                  "and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  " &
                                 "and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' " &
                                "and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' " &
                               "and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' " &
                              "and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "
                    Dim strprtdisplayed As String
                    ' This is the eight already-resolved words joined by spaces, passed on as the
                    ' display text of the command.
                    strprtdisplayed = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7)
                    Call condtocheck_endcommand(tempcmd, prompttemp, strprtdisplayed)
                    GoTo condhere3


                ElseIf dr(7) = False And UBound(cmdtypedsplit) >= 8 Then
                    ' More words were typed than this childless row can take, so it leaves without
                    ' setting CommandFound here.
                    GoTo condhere3
                ElseIf dr(7) = False And UBound(cmdtypedsplit) = 7 And dr(2) = False Then

                    ' A complete leaf command with no variables: only the stored response is
                    ' produced, using an empty string when column 8 is null.
                    incompcmd = False
                    ' The prompt is restored first, so the two checks below test the restored
                    ' prompt and not the one in force on entry.
                    prompt = prompttemp
                    CommandFound = True
                    response = IIf(IsDBNull(dr(8)), "", dr(8))

                    ' ifacetype survives only in interface, line and subinterface config modes.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    ' In range mode the ifacetype_range entries are kept; otherwise slots 1 to 12
                    ' are reset and slot 0 is left as it was.
                    If prompt = "(config-if-range)#" Then
                        GoTo condhere3
                    Else
                        Dim i As Integer
                        For i = 1 To 12

                            ifacetype_range(i) = "nill"
                        Next
                    End If
                    GoTo condhere3

                ElseIf dr(7) = True And UBound(cmdtypedsplit) > 7 Then
                    ' The row has children and more words follow, so the row counts as found and
                    ' control reaches the descent at the column 7 check below.
                    CommandFound = True
                End If
                ' With exactly eight words this is reached only for a childless row that carries
                ' variables, because a row with children and eight words already left through the
                ' first branch.
                If dr(2) = True And UBound(cmdtypedsplit) = 7 Then
                    incompcmd = False


                    CommandFound = True

                    ' The callee receives the query rather than this reader and looks the row up
                    ' again by cmd.
                    Call checkfor_incompcommand_ineigththlevel(strsql, prompttemp)
                    GoTo condhere3

                End If
                If dr(7) = True Then  'if the params for the command the user types has been found in tblsublabcmds8 or tblsublabcmds7 (if the same command is used to set the port type or port trunk for example)
                    ' This row becomes the level-7 parent that every ninth-level query chains
                    ' through. It is reached only with more than eight words typed, and the loop
                    ' carries on to later rows after the descent returns.
                    tblind(7) = dr(0)

                    Call checkthecommand_inninethlevel(cmdtypedsplit(8), prompttemp)  'check the get it from tblsublabcmds8 index to 10th level

                End If
            End If

        Loop
' All early exits land here so the reader is closed once.
condhere3:
        dr.Close()

    End Sub

    ''' <summary>
    ''' Applies the variables of the row returned by strsql whose command is cmd, the row the
    ''' caller matched. Read's result is not checked, so an empty result makes dr(3) raise an
    ''' exception.
    ''' </summary>
    Private Sub checkfor_incompcommand_ineigththlevel(ByVal strsql As String, ByVal prompttemp As String)


        Dim dr As OleDb.OleDbDataReader
        Dim cnt As Integer
        Dim prtdispstr As String
        Dim j As Integer
        j = 0
        Dim dbcmd As New OleDb.OleDbCommand(strsql, Connection)
        dr = dbcmd.ExecuteReader
        ' The loop stops on the first row whose command equals cmd, the value the caller stored
        ' before calling.
        Do While dr.Read()
            If dr(1) = cmd Then Exit Do
        Loop
        Dim n As Integer
        ' Column 3 holds how many variables the command takes.
        n = dr(3)

        ' With n = 0 this becomes ReDim rvbles(-1), an empty array, and the loop below does not
        ' run.
        ReDim rvbles(n - 1)
        cnt = 4
        j = 0
        For i As Integer = 0 To n - 1
            ' Columns 4–6 fill the first three slots, and a fourth slot takes column 11 and ends
            ' the loop. For example, n = 2 gives {dr(4), dr(5)}, n = 4 gives {dr(4), dr(5), dr(6),
            ' dr(11)}, and n = 5 leaves rvbles(4) unset.
            If cnt > 6 Then
                rvbles(j) = dr(11)
                Exit For
            End If
            rvbles(j) = dr(cnt)
            j = j + 1
            cnt = cnt + 1

        Next
        prtdispstr = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7)


        ' prompt is tested before it is reset below, so the mode in force at entry decides.
        ' Interface and subinterface modes go to add_int_details unless dev_used_ind is 2.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            Call add_int_details(rvbles, prtdispstr)
        Else
            Call ConfigureDevice(rvbles, prtdispstr)
        End If

        ' The prompt is restored only after the device has been configured.
        prompt = prompttemp

        dr.Close()

    End Sub
    ''' <summary>
    ''' Matches the ninth typed word (cmdtyped) among the tblsublabcmds8 children of the chain
    ''' tblind(0..7). CommandFound starts False and stays False when a single match has no children
    ''' but more words follow.
    ''' </summary>
    Private Sub checkthecommand_inninethlevel(ByVal cmdtyped As String, ByVal prompttemp As String)

        Dim dr As OleDb.OleDbDataReader
        Dim ind As Integer = 0

        Dim varcount As String
        Dim cnt As Integer
        Dim j As Integer
        Dim strsql As String
        Dim cmd_param_start As String = "<%"
        Dim prtdispstr As String


        ' The trailing % makes the typed word a prefix pattern, so an abbreviation such as "sh"
        ' matches every stored command starting with "sh".
        cmdtyped = cmdtyped & "%"
        CommandFound = False
        ' Only the typed word is bound as a parameter; the ancestor indices and dev_used_ind are
        ' concatenated into the text.
        strsql = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? " &
               "and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' " &
                   "and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' " &
                  "and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' " &
                 "and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  " &
                "and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' " &
               "and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' " &
              "and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' " &
             "and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "

        Dim dbcmd As New OleDb.OleDbCommand(strsql, Connection)
        dbcmd.Parameters.AddWithValue("@command", cmdtyped)
        dr = dbcmd.ExecuteReader()
        ' This pass only counts the matches; the reader is closed and the query is run again when
        ' exactly one is found.
        Do While dr.Read()
            ind = ind + 1
        Loop

        dr.Close()

        ' No stored word starts with the typed text, so the candidates become parameter rows whose
        ' command begins with '<'.
        If ind = 0 Then
            CommandFound = False
            strsql = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & cmd_param_start & "' " &
              "and ref in(SELECT tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' " &
                  "and ref in( SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' " &
                 "and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' " &
                "and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  " &
               "and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' " &
              "and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' " &
             "and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' " &
            "and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "

            Call checkthecondwhen_iiszero_forninethlevel(strsql, prompttemp)
        Else
            ' Two or more prefix hits make the abbreviation ambiguous. The flags are set and no
            ' row is examined further.
            If ind >= 2 Then
                incompcmd = False
                CommandFound = True
                cmdstatus = True
                AmbiguousCommand = True
                Exit Sub

            ElseIf ind = 1 Then


                ' The counting pass used up the first reader, so the same query and parameter are
                ' executed again to read the single row.
                Dim dbcmd1 As New OleDb.OleDbCommand(strsql, Connection)
                dbcmd1.Parameters.AddWithValue("@command", cmdtyped)
                dr = dbcmd1.ExecuteReader
                dr.Read()
                ' The full stored word replaces the abbreviation, and later display strings are
                ' built from CommandWords.
                CommandWords(8) = dr(1)
                tblind(8) = dr(0)  'the index of match-cmd in tblsubcmd8 is stored

                ' The row has children and a tenth word exists, so matching descends to
                ' tblsublabcmds9. A childless row with more than nine words matches no branch
                ' here.
                If dr(7) = True And UBound(cmdtypedsplit) > 8 Then
                    CommandFound = False
                    Call checkthecommand_intenthlevel(cmdtypedsplit(9), prompttemp) 'check for command in tblsubcmds9
                ElseIf dr(7) = False And UBound(cmdtypedsplit) = 8 Then
                    ' This is a leaf row with exactly nine words, so the command is complete at
                    ' this level.
                    response = IIf(IsDBNull(dr(8)), "", dr(8))
                    If dr(2) = True Then
                        ' varcount is held as a string and converted where it is used as a number.
                        ' The column mapping is the same as in
                        ' checkfor_incompcommand_ineigththlevel: for example, 3 gives dr(4), dr(5)
                        ' and dr(6).
                        varcount = dr(3)
                        ReDim rvbles(varcount - 1)
                        cnt = 4
                        j = 0
                        For i As Double = 0 To varcount - 1
                            If cnt > 6 Then
                                rvbles(j) = dr(11)
                                Exit For
                            End If
                            rvbles(j) = dr(cnt) 'the variables in the command are determined here and stored in rvbles
                            j = j + 1
                            cnt = cnt + 1
                        Next
                        ' The display text now spans nine words, ending with the full stored form
                        ' of the ninth.
                        prtdispstr = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8)
                        ' prompt is still the entry mode here and is only restored afterwards.
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            Call add_int_details(rvbles, prtdispstr)
                        Else
                            Call ConfigureDevice(rvbles, prtdispstr)
                        End If

                    End If
                    CommandFound = True
                    incompcmd = False
                    cmdstatus = True

                    ' This is the same prompt restore and interface-type reset as at the eighth
                    ' level, done after configuring.
                    prompt = prompttemp
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For i As Integer = 1 To 12

                            ifacetype_range(i) = "nill"
                        Next
                    End If


                ElseIf dr(7) = True And UBound(cmdtypedsplit) <= 8 Then  'command selected is an incomplete command(partially typed)
                    ' The row has children but the words stop at nine. It is marked incomplete,
                    ' and checkfor_endcmd_intenthlevel clears incompcmd only if an end_cmd child
                    ' exists.
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(8) = dr(0)  'the index of match-cmd in tblsubcmd8 is stored

                    Call checkfor_endcmd_intenthlevel(prompttemp) ' only checks end_cmd at 8th level go to 9th level

                End If
            End If
        End If
        ' The reader from the ind = 1 pass, or the already closed counting reader, is closed here.
        dr.Close()

    End Sub

    ''' <summary>
    ''' Completes a nine-word command whose matched row has children by looking for an end_cmd child
    ''' in tblsublabcmds9 under tblind(8). If no such row exists, nothing changes and the caller's
    ''' incomplete state stands.
    ''' </summary>
    Private Sub checkfor_endcmd_intenthlevel(ByVal prompttemp As String)
        Dim prtdispstr As String

        Dim nestcmd As String
        Dim dr As OleDb.OleDbDataReader
        Dim varcount As Integer
        Dim cnt As Integer
        Dim j As Integer

        Dim strsql As String
        nestcmd = "end_cmd"


        ' The chain runs from tblind(8) up to tblind(0) and the root row for dev_used_ind, so the
        ' caller must have set tblind(8) first.
        strsql = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & nestcmd & "' " &
             "and ref in (SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' " &
             "and ref in (SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' " &
             "and ref in (SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' " &
             "and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' " &
             "and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " &
             "and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' " &
             "and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' " &
             "and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' " &
             "and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))))) "

        Dim dbcmd As New OleDb.OleDbCommand(strsql, Connection)
        dr = dbcmd.ExecuteReader()
        If dr.HasRows Then

            ' Only the first end_cmd row is used.
            dr.Read()
            incompcmd = False
            ' The end_cmd row may carry variables of its own, read with the usual column 4–6 and
            ' 11 mapping.
            If dr(2) = True Then

                varcount = dr(3)
                ReDim rvbles(varcount - 1) ' stores the variables of the specific command

                cnt = 4
                j = 0
                For i As Integer = 0 To varcount - 1
                    If cnt > 6 Then
                        rvbles(j) = dr(11)
                        Exit For
                    End If
                    rvbles(j) = dr(cnt) 'the variables in the command are determined here and stored in rvbles
                    j = j + 1
                    cnt = cnt + 1
                Next

                ' The display text holds the nine typed words; the end_cmd word itself is never
                ' shown.
                prtdispstr = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8)

                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    Call add_int_details(rvbles, prtdispstr)
                Else
                    Call ConfigureDevice(rvbles, prtdispstr)
                End If

            End If

            ' Only reached when an end_cmd row exists, so an incomplete command keeps the current
            ' prompt.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                Dim i As Integer
                For i = 1 To 12

                    ifacetype_range(i) = "nill"
                Next
            End If
        End If
        dr.Close()

    End Sub
    ''' <summary>
    ''' Matches the tenth typed word among the tblsublabcmds9 children of tblind(8), following the
    ''' same count-then-reread pattern as the ninth level.
    ''' </summary>
    Private Sub checkthecommand_intenthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)

        Dim dr As OleDb.OleDbDataReader
        Dim ind As Integer = 0

        Dim varcount As Integer
        Dim cnt As Integer
        Dim j As Integer
        Dim strsql As String
        Dim cmd_param_start As String = "<%"
        Dim prtdispstr As String

        cmdtyped = cmdtyped & "%"
        CommandFound = False
        ' Compared with the ninth-level query, this adds one more nesting level: tblind(8) is the
        ' direct parent.
        strsql = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? " &
               "and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' " &
                "and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' " &
                   "and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' " &
                  "and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' " &
                 "and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  " &
                "and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' " &
               "and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' " &
              "and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' " &
             "and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "

        Dim dbcmd As New OleDb.OleDbCommand(strsql, Connection)
        dbcmd.Parameters.AddWithValue("@command", cmdtyped)
        dr = dbcmd.ExecuteReader()
        Do While dr.Read()
            ind = ind + 1
        Loop

        dr.Close()

        ' When there is no prefix hit, the parameter rows starting with '<' go to
        ' checkthecondwhen_iiszero_fortenthlevel.
        If ind = 0 Then
            CommandFound = False
            strsql = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & cmd_param_start & "' " &
              "and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' " &
               "and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' " &
                  "and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' " &
                 "and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' " &
                "and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  " &
               "and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' " &
              "and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' " &
             "and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' " &
            "and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "

            Call checkthecondwhen_iiszero_fortenthlevel(strsql, prompttemp)
        Else
            ' Two or more prefix hits again mean an ambiguous abbreviation.
            If ind >= 2 Then
                incompcmd = False
                CommandFound = True
                cmdstatus = True
                AmbiguousCommand = True
                Exit Sub

            ElseIf ind = 1 Then


                Dim dbcmd1 As New OleDb.OleDbCommand(strsql, Connection)
                dbcmd1.Parameters.AddWithValue("@command", cmdtyped)
                dr = dbcmd1.ExecuteReader
                dr.Read()
                ' A single match is acted on only when exactly ten words were typed. Column 7 is
                ' not consulted and tblind(9) is not stored, so with more words CommandFound stays
                ' False.
                If UBound(cmdtypedsplit) = 9 Then
                    CommandWords(9) = dr(1)
                    ' An empty string replaces a null response, as at the other levels.
                    response = IIf(IsDBNull(dr(8)), "", dr(8))
                    If dr(2) = True Then
                        varcount = dr(3)
                        ReDim rvbles(varcount - 1)
                        cnt = 4
                        j = 0
                        For i As Integer = 0 To varcount - 1
                            If cnt > 6 Then
                                rvbles(j) = dr(11)
                                Exit For
                            End If
                            rvbles(j) = dr(cnt) 'the variables in the command are determined here and stored in rvbles
                            j = j + 1
                            cnt = cnt + 1
                        Next
                        ' The display text spans all ten resolved words.
                        prtdispstr = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8) & " " & CommandWords(9)
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            Call add_int_details(rvbles, prtdispstr)
                        Else
                            Call ConfigureDevice(rvbles, prtdispstr)
                        End If

                    End If

                    CommandFound = True
                    incompcmd = False
                    cmdstatus = True


                    ' The prompt is restored and ifacetype and ifacetype_range are reset by the
                    ' same rules as at the lower levels.
                    prompt = prompttemp
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For i As Integer = 1 To 12

                            ifacetype_range(i) = "nill"
                        Next
                    End If

                End If

            End If
        End If
        dr.Close()

    End Sub

End Module
