' Matches the sixth to tenth words of a typed switch command against rows of the per-level command
' tables. A matched command is then accepted as a final word, has its stored variables applied,
' triggers an end_cmd lookup, or hands the next word to the next level's checker. Each
' checkthecondwhen routine runs the query it is given and tests each row's command against its
' word of cmdtypedsplit through syntaxtblecheck. It stops at the first row that settles the
' command. Results travel only through shared module state: cmd, CommandFound, incompcmd,
' cmdstatus, response, prompt, tblind and rvbles. tblind slots below the current level must
' already hold the row indexes matched by earlier levels, because each level writes only its own
' slot.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''used during querying for the command entered by the user. 


    Private Sub checkthecondwhen_iiszero_fortenthlevel(ByVal strsql As String, ByVal prompttemp As String)

        ' Tenth word, index 9, is the deepest level here: unlike the lower levels it never
        ' descends to another checker and never builds an end_cmd query.
        Dim cmdfrm_tbl, strsql_temp, end_command As String

        Dim cond_defined_field As Integer
        Dim rd1 As OleDbDataReader

        Dim cmd1 As OleDbCommand

        ''The condition is always such that conditional field value of table is zero in this case

        end_command = "end_cmd"
        strsql_temp = ""

        cond_defined_field = 0
        ' strsql comes from the caller and selects the candidate rows for this word; the reader
        ' stays open while the variable routine below opens a second one on the same Connection.
        cmd1 = New OleDbCommand(strsql, Connection)
        rd1 = cmd1.ExecuteReader()

        ' Rows are tried in reader order and the first row that settles the command ends the loop,
        ' so when several rows pass the syntax check, the table order decides which one wins.
        While rd1.Read() = True

            cmdfrm_tbl = rd1.GetValue(1) ''COMMAND field value of command table 
            ' cmd is the shared module field, so it keeps the command of the last row read;
            ' checkfor_incompcommand_intenthlevel uses it to find that same row again.
            cmd = cmdfrm_tbl
            CommandValue = cmdtypedsplit(9)

            ' Rows whose command does not fit the typed word are skipped; they change only cmd and
            ' CommandValue.
            If (syntaxtblecheck(cmd, CommandValue) = True) Then

                cmdstatus = True ''Syntax of the entered command matches with that in the table 
                ' Column 7 set means the row expects further words. UBound(cmdtypedsplit) <= 9
                ' means the entry stopped at this word: a ten-word entry has UBound 9. The routine
                ' then only flags incompcmd and cmdstatus and leaves without setting CommandFound.
                If (rd1.GetValue(7) = True And UBound(cmdtypedsplit) <= 9) Then
                    cmdstatus = True
                    ''This is to case when the complete command is entered by the user 
                    incompcmd = True

                    Exit While
                ElseIf (rd1.GetValue(7) = False And UBound(cmdtypedsplit) >= 10) Then
                    ' Column 7 clear marks a final word, so an eleventh typed word (UBound >= 10)
                    ' cannot match this row and the search stops.
                    Exit While

                ElseIf (rd1.GetValue(7) = False And UBound(cmdtypedsplit) = 9 And rd1.GetValue(2) = False) Then


                    ' A final word with no variables (column 2 clear) typed as the last word is
                    ' accepted: the prompt goes back to prompttemp and the row's response text is
                    ' used.
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True


                    ' Column 8 is copied only when it is not the literal text "null"; otherwise
                    ' response keeps its earlier value.
                    If rd1.GetValue(8) <> "null" Then response = rd1.GetValue(8)

                    ' Outside interface, line and subinterface modes the stored interface name is
                    ' reset to "nill", so it does not carry over.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If

                    ' Outside interface-range mode the range slots 1 to 12 are reset the same way;
                    ' slot 0 is never touched here.
                    If prompt <> "(config-if-range)#" Then
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next
                    End If
                    Exit While


                ElseIf (rd1.GetValue(7) = True And UBound(cmdtypedsplit) > 9) Then
                    ' A row expecting further words, when more words were typed, is only marked as
                    ' found; the loop goes on to the variable check and then to the next row.
                    CommandFound = True

                End If

                ' Column 2 set with this as the last word means the command carries variables.
                ' checkfor_incompcommand_intenthlevel reads and applies them. This check is
                ' reached by any matching row that did not leave the loop above.
                If (rd1.GetValue(2) = True And UBound(cmdtypedsplit) = 9) Then

                    incompcmd = False

                    CommandFound = True
                    checkfor_incompcommand_intenthlevel(strsql, prompttemp)

                    Exit While

                End If

            End If ''End For Syntax Check If

        End While

        ' Every exit path passes here, so the reader is closed however the loop ended.
        rd1.Close()

    End Sub

    ''' <summary>
    ''' Applies the variable values stored in a command row. The query is run again and the first
    ''' row whose command field equals cmd is read.
    ''' </summary>
    Private Sub checkfor_incompcommand_intenthlevel(ByVal strsql As String, ByVal prompttemp As String)
        ''This is to get the values for the variables of an incomplete command, the user would enter them after the incomplete command
        Dim num_var, k As Integer
        Dim vbles_command As String
        Dim vblecount As Integer


        Dim num_cond_to_run, l As Integer
        Dim cmd4 As OleDbCommand
        Dim rd4 As OleDbDataReader


        num_cond_to_run = 0
        l = 0
        ' The helper reruns the caller's query and skips rows until column 1 equals the shared
        ' cmd, which the caller set from the row that matched.
        cmd4 = New OleDbCommand(strsql, Connection)
        rd4 = cmd4.ExecuteReader()


        While rd4.Read() AndAlso rd4.GetValue(1) <> cmd
        End While
        ' Column 3 is the variable count. A count of 0 gives ReDim rvbles(-1), an empty array, and
        ' the loop below does not run.
        num_var = rd4.GetValue(3)

        ReDim rvbles(num_var - 1)

        ' Variables are taken from columns 4 to 6, with one more in column 11. For example,
        ' num_var 2 fills slots 0 and 1 from columns 4 and 5. num_var 4 fills slots 0 to 2 from
        ' columns 4 to 6, then at k = 7 puts column 11 into slot 3 and stops. With num_var 5, slot
        ' 4 keeps its default value.
        k = 4
        vblecount = 0
        For i = 0 To num_var - 1

            If (k > 6) Then
                rvbles(vblecount) = rd4.GetValue(11)
                Exit For
            End If

            rvbles(vblecount) = rd4.GetValue(k)

            vblecount += 1
            k += 1
        Next

        ' Joins CommandWords 0 to 9, ten words separated by single spaces.
        vbles_command = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6) _
            + " " + CommandWords(7) + " " + CommandWords(8) + " " + CommandWords(9)

        ' The prompt is tested before it is restored below, so the mode the user is in picks the
        ' handler. Interface and subinterface modes go to add_int_details unless dev_used_ind is
        ' 2; every other case goes to ConfigureDevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, vbles_command)
        Else
            ConfigureDevice(rvbles, vbles_command)
        End If

        ' Restoring the prompt only after the change is applied keeps the mode test above on the
        ' prompt the user typed at.
        prompt = prompttemp

        rd4.Close()

    End Sub
    ''' <summary>
    ''' Ninth word, index 8. A matching row that expects further words either runs the end_cmd
    ''' lookup, when the entry stops here, or records its index and passes the tenth word to
    ''' checkthecommand_intenthlevel.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forninethlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim cmdfrm_tbl, strsql_temp, end_command As String

        Dim cond_defined_field As Integer
        Dim rd1 As OleDbDataReader

        Dim cmd1 As OleDbCommand

        ''The condition is always such that conditional field value of table is zero in this case

        end_command = "end_cmd"
        strsql_temp = ""

        cond_defined_field = 0
        cmd1 = New OleDbCommand(strsql, Connection)
        rd1 = cmd1.ExecuteReader()

        While rd1.Read() = True

            cmdfrm_tbl = rd1.GetValue(1) ''COMMAND field value of command table 
            cmd = cmdfrm_tbl
            ' Word index 8 is the ninth typed word.
            CommandValue = cmdtypedsplit(8)

            If (syntaxtblecheck(cmd, CommandValue) = True) Then

                cmdstatus = True ''Syntax of the entered command matches with that in the table 
                ' The entry stops at a word that still expects more: instead of a plain reply, the
                ' end_cmd row one table deeper decides the outcome.
                If (rd1.GetValue(7) = True And UBound(cmdtypedsplit) <= 8) Then
                    CommandFound = True

                    cmdstatus = True
                    ''This is to case when the complete command is entered by the user 
                    incompcmd = True

                    ' Column 0 is the row's tbl_index; it must be stored first because the
                    ' innermost filter for this level in the query below reads tblind(8).
                    tblind(8) = rd1.GetValue(0)

                    ' The nested IN chain walks the table tree from the root. tblind(0) must be a
                    ' tblsublabcmds row whose ref equals dev_used_ind. Each tblind(k) must be a
                    ' row of tblsublabcmds k whose ref is the previous level's index. The result
                    ' is the end_cmd row of tblsublabcmds9 whose ref is tblind(8). Index values
                    ' are concatenated into the SQL text as quoted strings.
                    strsql_temp = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & end_command & "'" & " and ref in" _
                        & "(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " _
                        & " like '" & tblind(2) & "' and ref in" _
                        & "(SELECT tblsublabcmds1.tbl_index " _
                        & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" _
                        & " like '" & tblind(1) & "' and ref in" _
                        & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "

                    ' Words 0 to 8 joined by single spaces form the command text passed to
                    ' condtocheck_endcommand.
                    Dim vbles_command = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6) _
                        + " " + CommandWords(7) + " " + CommandWords(8)

                    condtocheck_endcommand(strsql_temp, prompttemp, vbles_command)

                    Exit While
                ElseIf (rd1.GetValue(7) = False And UBound(cmdtypedsplit) >= 9) Then
                    ' A tenth typed word (UBound >= 9) against a final-word row ends the search.
                    Exit While

                ElseIf (rd1.GetValue(7) = False And UBound(cmdtypedsplit) = 8 And rd1.GetValue(2) = False) Then


                    incompcmd = False
                    prompt = prompttemp
                    ' Unlike the tenth level, a DBNull response becomes an empty string instead of
                    ' being compared with "null".
                    response = IIf(IsDBNull(rd1.GetValue(8)), "", rd1.GetValue(8))

                    CommandFound = True
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If

                    If prompt <> "(config-if-range)#" Then
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next
                    End If
                    Exit While


                ElseIf (rd1.GetValue(7) = True And UBound(cmdtypedsplit) > 8) Then
                    CommandFound = True

                End If

                If (rd1.GetValue(2) = True And UBound(cmdtypedsplit) = 8) Then

                    incompcmd = False

                    CommandFound = True
                    ' Runs the variable read for this level, which finds the row again by cmd and
                    ' joins words 0 to 8.
                    checkfor_incompcommand_inninethlevel(strsql, prompttemp)

                    Exit While

                End If

                ''Circular calling is expected here
                If rd1.GetValue(7) = True Then
                    ' A row with column 7 set reaches here only when more than nine words were
                    ' typed, because the UBound <= 8 case already left the loop, so
                    ' cmdtypedsplit(9) exists. After the deeper check returns, the loop moves on
                    ' to the next row.
                    tblind(8) = rd1.GetValue(0)
                    checkthecommand_intenthlevel(cmdtypedsplit(9), prompttemp)
                End If
            End If ''End For Syntax Check If

        End While

        rd1.Close()

    End Sub


    ''' <summary>
    ''' Same variable read as the tenth-level routine, with the command text built from words 0 to
    ''' 8.
    ''' </summary>
    Private Sub checkfor_incompcommand_inninethlevel(ByVal strsql As String, ByVal prompttemp As String)
        ''This is to get the values for the variables of an incomplete command, the user would enter them after the incomplete command
        Dim num_var, k As Integer
        Dim vbles_command As String
        Dim vblecount As Integer


        Dim num_cond_to_run, l As Integer
        Dim cmd4 As OleDbCommand
        Dim rd4 As OleDbDataReader


        num_cond_to_run = 0
        l = 0
        cmd4 = New OleDbCommand(strsql, Connection)
        rd4 = cmd4.ExecuteReader()


        While rd4.Read() AndAlso rd4.GetValue(1) <> cmd
        End While
        num_var = rd4.GetValue(3)

        ReDim rvbles(num_var - 1)

        k = 4
        vblecount = 0
        For i = 0 To num_var - 1

            If (k > 6) Then
                rvbles(vblecount) = rd4.GetValue(11)
                Exit For
            End If

            rvbles(vblecount) = rd4.GetValue(k)

            vblecount += 1
            k += 1
        Next

        vbles_command = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6) _
            + " " + CommandWords(7) + " " + CommandWords(8)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, vbles_command)
        Else
            ConfigureDevice(rvbles, vbles_command)
        End If

        prompt = prompttemp

        rd4.Close()

    End Sub

    ''' <summary>
    ''' Seventh word, index 6. A matching row that expects further words either runs the end_cmd
    ''' lookup against tblsublabcmds7, or records tblind(6) and passes word index 7 to
    ''' checkthecommand_ineighthlevel.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forseventhlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim cmdfrm_tbl, strsql_temp, end_command As String

        Dim cond_defined_field As Integer
        Dim rd1 As OleDbDataReader

        Dim cmd1 As OleDbCommand

        ''The condition is always such that conditional field value of table is zero in this case

        end_command = "end_cmd"
        strsql_temp = ""

        cond_defined_field = 0
        cmd1 = New OleDbCommand(strsql, Connection)
        rd1 = cmd1.ExecuteReader()

        While rd1.Read() = True

            cmdfrm_tbl = rd1.GetValue(1) ''COMMAND field value of command table 
            cmd = cmdfrm_tbl
            ' Word index 6 is the seventh typed word.
            CommandValue = cmdtypedsplit(6)

            If (syntaxtblecheck(cmd, CommandValue) = True) Then

                cmdstatus = True ''Syntax of the entered command matches with that in the table 
                If (rd1.GetValue(7) = True And UBound(cmdtypedsplit) <= 6) Then
                    CommandFound = True

                    cmdstatus = True
                    ''This is to case when the complete command is entered by the user 
                    incompcmd = True

                    tblind(6) = rd1.GetValue(0)

                    ' The same root-to-leaf IN chain, six levels deep, ends at the end_cmd row of
                    ' tblsublabcmds7 whose ref is tblind(6).
                    strsql_temp = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & end_command & "'" & " and ref in" _
                        & "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " _
                        & " like '" & tblind(2) & "' and ref in" _
                        & "(SELECT tblsublabcmds1.tbl_index " _
                        & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" _
                        & " like '" & tblind(1) & "' and ref in" _
                        & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "

                    ' Words 0 to 6 form the command text handed on.
                    Dim vbles_command = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6)

                    condtocheck_endcommand(strsql_temp, prompttemp, vbles_command)


                    Exit While
                ElseIf (rd1.GetValue(7) = False And UBound(cmdtypedsplit) >= 7) Then
                    ' An eighth typed word (UBound >= 7) against a final-word row ends the search.
                    Exit While

                ElseIf (rd1.GetValue(7) = False And UBound(cmdtypedsplit) = 6 And rd1.GetValue(2) = False) Then


                    incompcmd = False
                    prompt = prompttemp
                    response = IIf(IsDBNull(rd1.GetValue(8)), "", rd1.GetValue(8))

                    CommandFound = True
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If

                    If prompt <> "(config-if-range)#" Then
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next
                    End If
                    Exit While


                ElseIf (rd1.GetValue(7) = True And UBound(cmdtypedsplit) > 6) Then
                    CommandFound = True

                End If

                If (rd1.GetValue(2) = True And UBound(cmdtypedsplit) = 6) Then

                    incompcmd = False

                    CommandFound = True
                    checkfor_incompcommand_inseventhlevel(strsql, prompttemp)

                    Exit While

                End If

                ''Circular calling is expected here
                If rd1.GetValue(7) = True Then
                    tblind(6) = rd1.GetValue(0)
                    ' Reached with column 7 set only when UBound exceeds 6, so cmdtypedsplit(7)
                    ' exists. tblind(6) is recorded for the deeper level before the call.
                    checkthecommand_ineighthlevel(cmdtypedsplit(7), prompttemp)
                End If
            End If ''End For Syntax Check If

        End While

        rd1.Close()

    End Sub

    ''' <summary>
    ''' Same variable read as the other levels, with the command text built from words 0 to 6.
    ''' </summary>
    Private Sub checkfor_incompcommand_inseventhlevel(ByVal strsql As String, ByVal prompttemp As String)
        ''This is to get the values for the variables of an incomplete command, the user would enter them after the incomplete command
        Dim num_var, k As Integer
        Dim vbles_command As String
        Dim vblecount As Integer


        Dim num_cond_to_run, l As Integer
        Dim cmd4 As OleDbCommand
        Dim rd4 As OleDbDataReader


        num_cond_to_run = 0
        l = 0
        cmd4 = New OleDbCommand(strsql, Connection)
        rd4 = cmd4.ExecuteReader()


        While rd4.Read() AndAlso rd4.GetValue(1) <> cmd
        End While
        num_var = rd4.GetValue(3)

        ReDim rvbles(num_var - 1)

        k = 4
        vblecount = 0
        For i = 0 To num_var - 1

            If (k > 6) Then
                rvbles(vblecount) = rd4.GetValue(11)
                Exit For
            End If

            rvbles(vblecount) = rd4.GetValue(k)

            vblecount += 1
            k += 1
        Next

        vbles_command = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, vbles_command)
        Else
            ConfigureDevice(rvbles, vbles_command)
        End If

        prompt = prompttemp

        rd4.Close()

    End Sub
    ''' <summary>
    ''' Sixth word, index 5. Here the variables of the matched row are read straight from the
    ''' current reader row instead of rerunning the query.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forsixthlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim cmdfrm_tbl, strsql_temp, end_command As String

        Dim cond_defined_field As Integer
        Dim rd1 As OleDbDataReader

        Dim cmd1 As OleDbCommand

        ''The condition is always such that conditional field value of table is zero in this case

        end_command = "end_cmd"
        strsql_temp = ""

        cond_defined_field = 0
        cmd1 = New OleDbCommand(strsql, Connection)
        rd1 = cmd1.ExecuteReader()

        While rd1.Read() = True

            cmdfrm_tbl = rd1.GetValue(1) ''COMMAND field value of command table 
            cmd = cmdfrm_tbl
            CommandValue = cmdtypedsplit(5)

            If (syntaxtblecheck(cmd, CommandValue) = True) Then

                cmdstatus = True ''Syntax of the entered command matches with that in the table 
                If (rd1.GetValue(7) = True And UBound(cmdtypedsplit) <= 5) Then
                    CommandFound = True

                    cmdstatus = True
                    ''This is to case when the complete command is entered by the user 
                    incompcmd = True

                    tblind(5) = rd1.GetValue(0)

                    ' The root-to-leaf IN chain ends at the end_cmd row of tblsublabcmds6 whose
                    ' ref is tblind(5).
                    strsql_temp = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & end_command & "'" & " and ref in" _
                        & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " _
                        & " and ref in " _
                        & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "'" _
                        & " and ref in" _
                        & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " _
                        & " like '" & tblind(2) & "' and ref in" _
                        & "(SELECT tblsublabcmds1.tbl_index " _
                        & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" _
                        & " like '" & tblind(1) & "' and ref in" _
                        & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) "

                    Dim vbles_command = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5)

                    condtocheck_endcommand(strsql_temp, prompttemp, vbles_command)

                    Exit While
                ElseIf (rd1.GetValue(7) = False And UBound(cmdtypedsplit) >= 6) Then
                    ' A seventh typed word (UBound >= 6) against a final-word row ends the search.
                    Exit While
                ElseIf (rd1.GetValue(7) = False And UBound(cmdtypedsplit) = 5 And rd1.GetValue(2) = False) Then


                    incompcmd = False
                    prompt = prompttemp
                    response = IIf(IsDBNull(rd1.GetValue(8)), "", rd1.GetValue(8))


                    CommandFound = True
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If

                    If prompt <> "(config-if-range)#" Then
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next
                    End If
                    Exit While


                ElseIf (rd1.GetValue(7) = True And UBound(cmdtypedsplit) > 5) Then
                    CommandFound = True
                End If

                If (rd1.GetValue(2) = True And UBound(cmdtypedsplit) = 5) Then
                    ''This is to get the values for the variables of an incomplete command, the user would enter them after the incomplete command
                    Dim num_var As String
                    Dim k, vblecount As Integer
                    Dim vbles_command As String

                    incompcmd = False

                    CommandFound = True

                    ' num_var is a String here, so ReDim and the For bound rely on implicit
                    ' conversion of the column 3 count to a number.
                    num_var = rd1.GetValue(3)

                    ReDim rvbles(num_var - 1)

                    k = 4
                    vblecount = 0
                    ' Same layout as the other variable reads: columns 4 to 6, then column 11 for
                    ' a fourth value.
                    For i = 0 To num_var - 1

                        If (k > 6) Then
                            rvbles(vblecount) = rd1.GetValue(11)
                            Exit For
                        End If

                        rvbles(vblecount) = rd1.GetValue(k)

                        vblecount += 1
                        k += 1
                    Next

                    vbles_command = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5)

                    ' The prompt is checked before it is restored, so interface and subinterface
                    ' modes pick add_int_details unless dev_used_ind is 2.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, vbles_command)
                    Else
                        ConfigureDevice(rvbles, vbles_command)
                    End If

                    prompt = prompttemp

                    Exit While

                End If

                ''Circular calling is expected here
                If rd1.GetValue(7) = True Then
                    tblind(5) = rd1.GetValue(0)
                    ' Reached with column 7 set only when more than six words were typed, so
                    ' cmdtypedsplit(6) exists and the seventh-level checker gets the next word.
                    checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)
                End If

                If (rd1.GetValue(2) = True And UBound(cmdtypedsplit) = 5) Then

                    incompcmd = False

                    CommandFound = True
                    checkfor_incompcommand_insixthlevel(strsql, prompttemp)

                    Exit While

                End If
            End If ''End For Syntax Check If

        End While

        rd1.Close()

    End Sub


End Module
