' Resolves a typed command at its sixth, seventh, ninth and tenth words. For each level, it reads
' the rows that strsql returns over the shared OleDb Connection and tests each row's command text
' against the typed word with syntaxtblecheck. A matching row can end the command, mark it
' incomplete, stop on extra words, or descend to the next level's checker. A row with variables
' instead has its values collected and passed, with the joined CommandWords, to add_int_details or
' ConfigureDevice. Results go only into shared state: cmdstatus, incompcmd, CommandFound, prompt,
' response, ifacetype and ifacetype_range. tblind(k) keeps each level's matched tbl_index, so
' deeper levels and the end_cmd queries can chain back to level 0; lower entries must be set
' before a level runs.
Imports System.Data.OleDb


Partial Module modswitchsim


    'sho int fas0/1-2 and others cmd accept any parameter, So sometimes need to skip the result





    Private Sub checkthecondwhen_iiszero_fortenthlevel(ByVal strsql As String, ByVal prompttemp As String)


        ' The reader stays open through the whole loop, including any nested call into the next
        ' level, and is closed only after the loop ends.
        Dim cmd1 As New OleDbCommand(strsql, Connection)
        Dim ds1 As OleDbDataReader = cmd1.ExecuteReader

        Do While ds1.Read()

            ' Column 1 is the row's command text. It is written to the shared cmd so the helper
            ' that re-runs strsql can find this same row again.
            cmd = ds1(1)
            ' Index 9 is the tenth typed word; only that word is tested against the rows here.
            CurrentCommandValue = cmdtypedsplit(9)

            If syntaxtblecheck(cmd, CurrentCommandValue) Then
                ' Column 7 marks a row that has further levels, and UBound(cmdtypedsplit) is the
                ' index of the last typed word, so a ten-word command gives UBound 9. If column 7
                ' is True and nothing is typed past index 9, the command is incomplete. If column
                ' 7 is False and a word exists at index 10 or later, the search stops without
                ' setting CommandFound. If column 7 is False, the command ends here and column 2
                ' is False, the command completes with no variables.
                cmdstatus = True
                'sho int fas0/1-2 and others cmd accept any parameter, So sometimes need to skip the result
                If ds1(7) = True And UBound(cmdtypedsplit) <= 9 Then
                    cmdstatus = True
                    incompcmd = True
                    Exit Do

                ElseIf ds1(7) = False And UBound(cmdtypedsplit) >= 10 Then
                    ' A row without further levels cannot take the extra typed words, so the loop
                    ' stops and later rows are not tried.
                    Exit Do
                ElseIf ds1(7) = False And UBound(cmdtypedsplit) = 9 And ds1(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True

                    ' The literal text "null" in column 8 leaves response unchanged; any other
                    ' value becomes the response.
                    If ds1(8) <> "null" Then
                        response = ds1(8)
                    End If


                    ' Interface, line and subinterface prompts keep the current ifacetype; any
                    ' other prompt resets it to "nill". prompt already holds prompttemp at this
                    ' point.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    ' In interface-range mode the loop exits before ifacetype_range is cleared, so
                    ' the range entries are kept.
                    If prompt = "(config-if-range)#" Then
                        Exit Do
                    End If
                    ' Entries 1 to 12 are reset, so ifacetype_range needs an upper bound of at
                    ' least 12.
                    For inter As Integer = 1 To 12
                        ifacetype_range(inter) = "nill"
                    Next
                    Exit Do
                ElseIf ds1(7) = True And UBound(cmdtypedsplit) > 9 Then
                    ' No deeper level is called from here. Such a row only sets CommandFound, and
                    ' the loop goes on to the next row.
                    CommandFound = True


                End If

                ' This test can only pass when column 7 is False, because column 7 True with the
                ' command ending at index 9 has already left the loop. Column 2 True then means
                ' the row carries variables.
                If ds1(2) = True And UBound(cmdtypedsplit) = 9 Then
                    incompcmd = False
                    CommandFound = True
                    ' The helper runs strsql again instead of reading ds1 and finds the row
                    ' through the shared cmd set above.
                    checkfor_incompcommand_intenthlevel(strsql, prompttemp)
                    Exit Do
                End If

            End If
        Loop
        ds1.Close()

    End Sub
    ''' <summary>
    ''' This reads the variable values of the matched row from strsql and hands them, with the command
    ''' text, to the interface or device configuration.
    ''' </summary>
    Private Sub checkfor_incompcommand_intenthlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim num, rcount, subkvar As Integer
        Dim varriablesstring As String = ""
        Dim rvariable As Integer
        Dim cmd1 As New OleDbCommand(strsql, Connection)
        Dim ds1 As OleDbDataReader = cmd1.ExecuteReader
        ' This runs strsql again and reads up to the first row whose command equals cmd, the
        ' row the caller matched. With no such row, the ds1(3) read fails.
        Do While ds1.Read()
            If ds1(1) = cmd Then Exit Do
        Loop
        ' Column 3 is the row's variable count and sizes rvbles.
        rvariable = ds1(3)


        ' A count of 0 gives ReDim rvbles(-1), an empty array, and the loop below does not run.
        ReDim rvbles(rvariable - 1)
        subkvar = 4
        rcount = 0
        ' Columns 4, 5 and 6 fill rvbles(0) to rvbles(2), and a fourth value comes from column 11,
        ' after which the loop ends. A count of 2 stores columns 4 and 5, and a count of 4 stores
        ' columns 4, 5, 6 and 11. With a count above 4, entries from index 4 on stay Nothing.
        For num = 0 To rvariable - 1
            If subkvar > 6 Then
                rvbles(rcount) = ds1(11)
                Exit For

            Else
                rvbles(rcount) = ds1(subkvar)
                rcount = rcount + 1
                subkvar = subkvar + 1
            End If
        Next


        ' CommandWords(0) to (9) are joined with single spaces. CommandWords must hold at least
        ' ten entries.
        varriablesstring = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8) & " " & CommandWords(9)

        ' Interface and subinterface prompts go to add_int_details unless dev_used_ind is 2; in
        ' that case, as for every other prompt, ConfigureDevice is used. Both run before prompt is
        ' reset below, so they see the current prompt, not prompttemp.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then

            add_int_details(rvbles, varriablesstring)

        Else
            ConfigureDevice(rvbles, varriablesstring)

        End If

        ' prompt takes prompttemp only after configuration has run.
        prompt = prompttemp
        ds1.Close()
    End Sub
    ''' <summary>
    ''' Applies the tenth-level word checks to index 8, the ninth word, with two additions. A
    ''' command that stops on a row with further levels is checked against an end_cmd row in
    ''' tblsublabcmds9. A row with further levels and more typed words descends to the tenth-level
    ''' checker.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forninethlevel(ByVal strsql As String, ByVal prompttemp As String)


        Dim strsql_end As String = "end_cmd"
        Dim ds8 As OleDbDataReader
        Dim strsql8 As String = ""
        Dim cmd8 As New OleDbCommand(strsql, Connection)
        ds8 = cmd8.ExecuteReader

        Do While ds8.Read()
            cmd = ds8(1)
            CurrentCommandValue = cmdtypedsplit(8)

            If syntaxtblecheck(cmd, CurrentCommandValue) Then
                cmdstatus = True
                'sho int fas0/1-2 and others cmd accept any parameter, So sometimes need to skip the result
                If ds8(7) = True And UBound(cmdtypedsplit) <= 8 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    ' Column 0 is the row's tbl_index. Keeping it in tblind(8) lets the query
                    ' below, and the tenth level, chain back through this row.
                    tblind(8) = ds8(0)
                    ' One subquery per level selects tblsublabcmds9 rows whose command is like
                    ' end_cmd and whose ref is in tblsublabcmds8 with tbl_index tblind(8). That
                    ' table's ref is in turn checked against tblind(7), and so on down to
                    ' tblsublabcmds with tbl_index tblind(0) and ref equal to dev_used_ind. tblind
                    ' values are placed in the SQL text as quoted strings.
                    strsql8 = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like " & "'" & strsql_end & "'" & " and ref in" & "(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like " & "'" & tblind(8) & "'" & " and ref in" & "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like " & "'" & tblind(7) & "'" & " and ref in" & "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like " & "'" & tblind(6) & "'" & " and ref in" & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like " & "'" & tblind(5) & "'" & " and ref in" & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "'" & "  and ref in" & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "'" & " and ref in" & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in" & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in" & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
                    ' Words 0 to 8 are joined for a nine-word command ending at this level.
                    Dim varriablesstring As String = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8)

                    ' condtocheck_endcommand receives the query, prompttemp and the joined text,
                    ' and settles a command that stops on a row with further levels.
                    condtocheck_endcommand(strsql8, prompttemp, varriablesstring)

                    Exit Do
                ElseIf ds8(7) = False And UBound(cmdtypedsplit) >= 9 Then
                    Exit Do
                ElseIf ds8(7) = False And UBound(cmdtypedsplit) = 8 And ds8(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True

                    ' IIf evaluates both branches, so ds8(8) is read even when it is DBNull; a
                    ' DBNull column gives an empty response.
                    response = IIf(IsDBNull(ds8(8)), "", ds8(8)) 'Checking for null
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        Exit Do
                    End If

                    For inter As Integer = 1 To 12
                        ifacetype_range(inter) = "nill"
                    Next


                    Exit Do
                ElseIf ds8(7) = True And UBound(cmdtypedsplit) > 8 Then
                    ' This branch only flags the match. The descent to the next level happens
                    ' after the column 2 test below.
                    CommandFound = True


                End If

                ' As at the tenth level, this can only pass with column 7 False.
                If ds8(2) = True And UBound(cmdtypedsplit) = 8 Then
                    incompcmd = False
                    CommandFound = True
                    checkfor_incompcommand_inninethlevel(strsql, prompttemp)

                    Exit Do
                End If
                ' Reached with column 7 True only when words exist past index 8. The row's
                ' tbl_index is stored and the tenth typed word is passed on. The loop then
                ' continues, so later matching rows can also descend.
                If ds8(7) = True Then
                    tblind(8) = ds8(0)
                    checkthecommand_intenthlevel(cmdtypedsplit(9), prompttemp)
                End If

            End If
        Loop
        ds8.Close()


    End Sub
    ''' <summary>
    ''' Works like the tenth-level helper but joins words 0 to 8. It re-runs strsql, stops at the
    ''' first row whose command equals cmd, copies up to four variable values into rvbles, and
    ''' routes them by prompt and dev_used_ind.
    ''' </summary>
    Private Sub checkfor_incompcommand_inninethlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim num, rcount, subkvar As Integer
        Dim varriablesstring As String = ""
        Dim rvariable As Integer
        Dim cmd1 As New OleDbCommand(strsql, Connection)
        Dim ds1 As OleDbDataReader = cmd1.ExecuteReader
        Do While ds1.Read()
            If ds1(1) = cmd Then Exit Do
        Loop
        rvariable = ds1(3)


        ReDim rvbles(rvariable - 1)
        subkvar = 4
        rcount = 0
        For num = 0 To rvariable - 1
            If subkvar > 6 Then
                rvbles(rcount) = ds1(11)
                Exit For

            Else
                rvbles(rcount) = ds1(subkvar)
                rcount = rcount + 1
                subkvar = subkvar + 1
            End If
        Next


        ' CommandWords must hold at least nine entries here.
        varriablesstring = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then

            add_int_details(rvbles, varriablesstring)

        Else
            ConfigureDevice(rvbles, varriablesstring)

        End If

        prompt = prompttemp
        ds1.Close()
    End Sub
    ''' <summary>
    ''' Applies the ninth-level checks to index 6, the seventh word. The end_cmd query targets
    ''' tblsublabcmds7 through tblind(6) down to tblind(0), and descent goes to the eighth-level
    ''' checker with word index 7.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forseventhlevel(ByVal strsql As String, ByVal prompttemp As String)


        Dim strsql_end As String = "end_cmd"
        Dim ds6 As OleDbDataReader
        Dim strsql6 As String = ""
        Dim cmd6 As New OleDbCommand(strsql, Connection)
        ds6 = cmd6.ExecuteReader

        Do While ds6.Read()
            cmd = ds6(1)
            CurrentCommandValue = cmdtypedsplit(6)

            If syntaxtblecheck(cmd, CurrentCommandValue) Then
                cmdstatus = True
                'sho int fas0/1-2 and others cmd accept any parameter, So sometimes need to skip the result
                If ds6(7) = True And UBound(cmdtypedsplit) <= 6 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    ' tblind(6) must be stored before the query string is built, since the string
                    ' reads it.
                    tblind(6) = ds6(0)
                    strsql6 = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like " & "'" & strsql_end & "'" & " and ref in" & "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like " & "'" & tblind(6) & "'" & " and ref in" & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like " & "'" & tblind(5) & "'" & " and ref in" & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "'" & "  and ref in" & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "'" & " and ref in" & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in" & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in" & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
                    ' Words 0 to 6 are joined for a seven-word command.
                    Dim varriablesstring As String = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6)

                    condtocheck_endcommand(strsql6, prompttemp, varriablesstring)

                    Exit Do
                ElseIf ds6(7) = False And UBound(cmdtypedsplit) >= 7 Then
                    Exit Do
                ElseIf ds6(7) = False And UBound(cmdtypedsplit) = 6 And ds6(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True

                    response = IIf(IsDBNull(ds6(8)), "", ds6(8)) 'Checking for null
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        Exit Do
                    End If

                    For inter As Integer = 1 To 12
                        ifacetype_range(inter) = "nill"
                    Next


                    Exit Do
                ElseIf ds6(7) = True And UBound(cmdtypedsplit) > 6 Then
                    CommandFound = True


                End If

                ' Reached with column 2 True only when column 7 is False; the helper re-reads the
                ' row and applies its variables.
                If ds6(2) = True And UBound(cmdtypedsplit) = 6 Then
                    incompcmd = False
                    CommandFound = True
                    checkfor_incompcommand_inseventhlevel(strsql, prompttemp)

                    Exit Do
                End If
                ' Only rows with words past index 6 get here with column 7 True. The eighth typed
                ' word is passed on, and the loop keeps going.
                If ds6(7) = True Then
                    tblind(6) = ds6(0)
                    checkthecommand_ineighthlevel(cmdtypedsplit(7), prompttemp)

                End If


            End If
        Loop
        ds6.Close()


    End Sub
    ''' <summary>
    ''' Same steps as the other helpers, joining words 0 to 6; CommandWords must hold at least seven
    ''' entries.
    ''' </summary>
    Private Sub checkfor_incompcommand_inseventhlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim num, rcount, subkvar As Integer
        Dim varriablesstring As String = ""
        Dim rvariable As Integer
        Dim cmd1 As New OleDbCommand(strsql, Connection)
        Dim ds1 As OleDbDataReader = cmd1.ExecuteReader
        Do While ds1.Read()
            If ds1(1) = cmd Then Exit Do
        Loop
        rvariable = ds1(3)


        ReDim rvbles(rvariable - 1)
        subkvar = 4
        rcount = 0
        For num = 0 To rvariable - 1
            If subkvar > 6 Then
                rvbles(rcount) = ds1(11)
                Exit For

            Else
                rvbles(rcount) = ds1(subkvar)
                rcount = rcount + 1
                subkvar = subkvar + 1
            End If
        Next


        varriablesstring = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then

            add_int_details(rvbles, varriablesstring)

        Else
            ConfigureDevice(rvbles, varriablesstring)

        End If

        prompt = prompttemp
        ds1.Close()
    End Sub
    ''' <summary>
    ''' Applies the same checks to index 5, the sixth word, with the end_cmd query in
    ''' tblsublabcmds6. A row with variables is read inline from the current ds5 row rather than by
    ''' re-running strsql.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forsixthlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim strsql_end As String = "end_cmd"
        Dim ds5 As OleDbDataReader
        Dim strsql5 As String = ""
        Dim cmd5 As New OleDbCommand(strsql, Connection)
        ds5 = cmd5.ExecuteReader

        Do While ds5.Read()
            cmd = ds5(1)
            CurrentCommandValue = cmdtypedsplit(5)

            If syntaxtblecheck(cmd, CurrentCommandValue) Then
                cmdstatus = True
                'sho int fas0/1-2 and others cmd accept any parameter, So sometimes need to skip the result
                If ds5(7) = True And UBound(cmdtypedsplit) <= 5 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(5) = ds5(0)
                    strsql5 = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like " & "'" & strsql_end & "'" & " and ref in" & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like " & "'" & tblind(5) & "'" & " and ref in" & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "'" & "  and ref in" & " (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "'" & " and ref in" & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in" & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in" & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & " )))))) "
                    Dim varriablesstring As String = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5)

                    condtocheck_endcommand(strsql5, prompttemp, varriablesstring)

                    Exit Do
                ElseIf ds5(7) = False And UBound(cmdtypedsplit) >= 6 Then
                    Exit Do
                ElseIf ds5(7) = False And UBound(cmdtypedsplit) = 5 And ds5(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True

                    response = IIf(IsDBNull(ds5(8)), "", ds5(8)) 'Checking for null
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        Exit Do
                    End If

                    For inter As Integer = 1 To 12
                        ifacetype_range(inter) = "nill"
                    Next


                    Exit Do
                ElseIf ds5(7) = True And UBound(cmdtypedsplit) > 5 Then
                    CommandFound = True


                End If

                ' As at the other levels, this passes only with column 7 False, and the values
                ' come straight from ds5's current row.
                If ds5(2) = True And UBound(cmdtypedsplit) = 5 Then
                    incompcmd = False
                    CommandFound = True
                    ' Column 3 is read into a String and converted implicitly in the arithmetic
                    ' below. For example, "3" gives ReDim rvbles(2) and fills it from columns 4 to
                    ' 6.
                    Dim tlabcmds_sub As String = ds5(3)
                    Dim rcount, subkvar As Integer
                    Dim varriablesstring As String
                    ReDim rvbles(tlabcmds_sub - 1)
                    subkvar = 4
                    rcount = 0
                    ' Uses the same fill rule as the helpers: columns 4 to 6, then column 11 for a
                    ' fourth value, then stop.
                    For num As Double = 0 To tlabcmds_sub - 1
                        If subkvar > 6 Then
                            rvbles(rcount) = ds5(11)
                            Exit For
                        Else
                            rvbles(rcount) = ds5(subkvar)
                            rcount = rcount + 1
                            subkvar = subkvar + 1
                        End If
                    Next


                    ' Words 0 to 5 are joined for a six-word command.
                    varriablesstring = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5)

                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then

                        add_int_details(rvbles, varriablesstring)

                    Else
                        ConfigureDevice(rvbles, varriablesstring)

                    End If

                    ' prompt is reset to prompttemp only after add_int_details or ConfigureDevice
                    ' has run.
                    prompt = prompttemp

                    Exit Do
                End If
                ' With column 7 True, only words past index 5 reach this point. tblind(5) is
                ' stored and the seventh typed word goes to the seventh-level checker. The loop
                ' keeps going afterwards.
                If ds5(7) = True Then


                    tblind(5) = ds5(0)

                    checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)
                ElseIf ds5(2) = True And UBound(cmdtypedsplit) = 5 Then
                    incompcmd = False
                    CommandFound = True
                    checkfor_incompcommand_insixthlevel(strsql, prompttemp)

                    Exit Do
                ElseIf ds5(7) = True Then


                    tblind(5) = ds5(0)

                    checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)
                End If


            End If
        Loop
        ds5.Close()


    End Sub

End Module
