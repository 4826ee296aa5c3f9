' Resolves the fourth, fifth and sixth words of a typed switch command against a chain of command
' tables, tblsublabcmds3 to tblsublabcmds5. Each row links to its parent through ref, and the
' lookup is narrowed by the indexes already chosen in tblind and by dev_used_ind. Each
' checkthecommand_in level prefix-matches one word from cmdtypedsplit and, on a single match,
' records the word in CommandWords and its index in tblind. It then passes the next word down a
' level, applies the row's stored values, or marks the command incomplete and looks for an end_cmd
' row one table deeper. Results flow back only through shared module state: CommandFound,
' cmdstatus, incompcmd, AmbiguousCommand, response, rvbles, prompt, ifacetype and ifacetype_range.
' The levels must run in order, because each query relies on tblind entries filled by the levels
' before it.
Imports System.Data.OleDb

Partial Module modswitchsim


    '**********       Begin Global Variables    ***************



    Private Sub checkfor_endcmd_infourthlevel(ByVal prompttemp As String)

        ' Looks for an end_cmd row among the fourth-level children of the command chosen through
        ' tblind(0) to tblind(2); such a row lets a command that has deeper levels be accepted as
        ' typed. If there is no such row nothing changes, so incompcmd keeps whatever the caller
        ' set.
        Dim tcmd As String
        Dim fieldname, row, tstr As Integer
        Dim rdd1 As OleDbDataReader

        tcmd = "end_cmd"

        Dim cmd1 As OleDbCommand

        cmd1 = New OleDbCommand("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like " & "'" & tcmd & "'" & " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & "  ))) ", Connection)
        rdd1 = cmd1.ExecuteReader
        If rdd1.HasRows = True Then
            rdd1.Read()
            incompcmd = False
            ' Column 2 says whether the row carries values to apply, and column 3 holds how many.
            If rdd1(2) = True Then
                fieldname = CInt(rdd1(3))
                ReDim rvbles(0 To fieldname - 1)
                ' Values are copied from columns 4, 5 and 6 in turn; a fourth value comes from
                ' column 11 and the loop stops there. With a count of 2, rvbles(0) and rvbles(1)
                ' take columns 4 and 5; with 4 the last slot takes column 11; with 5, rvbles(4) is
                ' left unset. A count of 0 gives an empty array and the loop does not run.
                row = 4
                tstr = 0
                For i = 0 To fieldname - 1
                    If row > 6 Then
                        rvbles(tstr) = rdd1(11)
                        Exit For
                    End If
                    rvbles(tstr) = rdd1(row)
                    tstr = tstr + 1
                    row = row + 1
                Next
                ' tcmd is reused to hold the first four command words joined by spaces, the
                ' command text passed along with the values.
                tcmd = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3)

                ' This test reads the prompt still in effect, before it is replaced by prompttemp
                ' below, so interface and sub-interface commands go to add_int_details unless
                ' dev_used_ind is 2.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, tcmd)
                Else
                    ConfigureDevice(rvbles, tcmd)
                End If


            End If


            ' The prompt switches to prompttemp even when the row has no values. When the new
            ' prompt is not an interface, line or sub-interface prompt, ifacetype is reset to
            ' "nill"; when it is not the range prompt, ifacetype_range(1) to (12) are reset.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If

            If prompt <> "(config-if-range)#" Then
                For l = 1 To 12
                    ifacetype_range(l) = "nill"
                Next
            End If
        End If
        rdd1.Close()
    End Sub
    ''' <summary>
    ''' Matches one typed word at the fourth level and decides whether the command goes deeper, is
    ''' complete, is ambiguous or is incomplete.
    ''' </summary>
    Private Sub checkthecommand_infourthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        'CommandFound is false initially at each command entry  
        Dim rdd1 As OleDbDataReader
        Dim tcmd As String
        Dim fieldname, row, x1, tfnd As Integer
        Dim tstring As String

        Dim ivar As Integer = 0
        Dim toric As String = "<%"

        ' tstring keeps the word without the wildcard for the vlan test below.
        tstring = cmdtyped
        ' The trailing % makes the lookup a prefix match, so an abbreviation such as "sh" matches
        ' every fourth-level command that begins with those letters.
        cmdtyped = cmdtyped & "%"

        CommandFound = False   ' if CommandFound = false, then check if from line 0 to this line it is an incomplete command which can make some sense

        Dim cmd1 As OleDbCommand

        ' Only the typed word is a parameter. The parent indexes and dev_used_ind are spliced into
        ' the text, so this query depends on tblind(0) to tblind(2) having been set by earlier
        ' levels.
        tcmd = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like ? and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & "  ))) "
        cmd1 = New OleDbCommand(tcmd, Connection)
        cmd1.Parameters.AddWithValue("@command", cmdtyped)

        rdd1 = cmd1.ExecuteReader

        ' The reader is drained only to count matches; the single-match case runs the same query
        ' again to read the row.
        While (rdd1.Read())
            ivar = ivar + 1
        End While
        rdd1.Close()

        If ivar = 0 Then
            CommandFound = False
            ' With no prefix match, the level falls back to rows whose command text begins with
            ' "<", using that literal pattern instead of the typed word.
            checkthecondwhen_iiszero_forfourthlevel("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like " & "'" & toric & "'" & " and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & " )))", prompttemp)

        Else

            ' Several matches are reported as ambiguous only when the word is exactly "vlan". For
            ' any other word with two or more matches no flag is changed here, so CommandFound
            ' stays False.
            If ivar >= 2 And Trim(tstring) = "vlan" Then
                incompcmd = False
                CommandFound = True
                cmdstatus = True
                AmbiguousCommand = True
            ElseIf ivar = 1 Then

                ' The count reader was closed, so the query is reissued to read the one matching
                ' row. Column 0 is the index later matched against tbl_index, and column 1 the
                ' stored command word, which is recorded instead of the abbreviation.
                Dim cmd3 As OleDbCommand
                cmd3 = New OleDbCommand(tcmd, Connection)
                cmd3.Parameters.AddWithValue("@command", cmdtyped)
                rdd1 = cmd3.ExecuteReader
                rdd1.Read()
                CommandWords(3) = rdd1(1)
                tblind(3) = rdd1(0)
                ' Column 7 marks a row with deeper levels. UBound(cmdtypedsplit) is the index of
                ' the last typed word, so a value above 3 means a fifth word exists; it is passed
                ' down while this reader stays open.
                If rdd1(7) = True And UBound(cmdtypedsplit) > 3 Then

                    cmdstatus = True
                    incompcmd = False
                    ' CommandFound is cleared so the fifth level decides the outcome.
                    CommandFound = False

                    checkthecommand_infifthlevel(cmdtypedsplit(4), prompttemp)

                ElseIf rdd1(7) = False And UBound(cmdtypedsplit) = 3 Then

                    ' A leaf row reached with exactly four words completes the command; response
                    ' takes column 8, or empty text when that is null. A leaf with extra words
                    ' typed matches none of these branches and leaves CommandFound False.
                    response = IIf(IsDBNull(rdd1(8)), "", rdd1(8))

                    If rdd1(2) = True Then

                        ' Values are gathered as in checkfor_endcmd_infourthlevel: columns 4 to 6,
                        ' then column 11 for a fourth slot.
                        fieldname = CInt(rdd1(3))
                        ReDim rvbles(0 To fieldname - 1)

                        row = 4
                        tfnd = 0

                        For x1 = 0 To fieldname - 1
                            If row > 6 Then
                                rvbles(tfnd) = rdd1(11)
                                Exit For
                            End If
                            rvbles(tfnd) = rdd1(row)
                            tfnd = tfnd + 1
                            row = row + 1
                        Next
                        tstring = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3)

                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(rvbles, tstring)
                        Else
                            ConfigureDevice(rvbles, tstring)
                        End If

                    End If

                    ' These flags are set whether or not values were applied. The prompt and
                    ' interface tracking are then reset as after an end_cmd.
                    CommandFound = True
                    incompcmd = False
                    cmdstatus = True
                    prompt = prompttemp
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next
                    End If

                ElseIf rdd1(7) = True And UBound(cmdtypedsplit) <= 3 Then

                    ' A row with deeper levels but no further word is marked incomplete; an
                    ' end_cmd child one table down can still complete it.
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(3) = rdd1(0)
                    checkfor_endcmd_infifthlevel(prompttemp)

                End If

            End If
        End If
        ' Closes whichever reader is left; in the zero and multi-match paths that is the count
        ' reader, which is already closed.
        rdd1.Close()

    End Sub


    ''' <summary>
    ''' Fifth-level counterpart of the end_cmd check: it searches tblsublabcmds4 under the command
    ''' fixed by tblind(0) to tblind(3) and applies any values with five command words joined.
    ''' </summary>
    Private Sub checkfor_endcmd_infifthlevel(ByVal prompttemp As String)

        Dim tcmd As String
        Dim row, tstr, end_cmd_ind As Integer
        Dim cmd1 As OleDbCommand
        Dim rdd1 As OleDbDataReader

        tcmd = "end_cmd"
        cmd1 = New OleDbCommand("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like " & "'" & tcmd & "'" & " and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "'" & " and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & "  )))) ", Connection)
        rdd1 = cmd1.ExecuteReader

        If (rdd1.HasRows = True) Then

            rdd1.Read()
            incompcmd = False
            If rdd1(2) = True Then
                ' end_cmd_ind holds the value count. For example, 3 fills rvbles(0) to (2) from
                ' columns 4, 5 and 6 without reaching column 11.
                end_cmd_ind = CInt(rdd1(3))
                ReDim rvbles(0 To end_cmd_ind - 1)
                row = 4
                tstr = 0

                For l = 0 To end_cmd_ind - 1
                    If row > 6 Then
                        rvbles(tstr) = rdd1(11)
                        Exit For
                    End If

                    rvbles(tstr) = rdd1(row)
                    tstr = tstr + 1
                    row = row + 1
                Next
                tcmd = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4)

                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, tcmd)
                Else
                    ConfigureDevice(rvbles, tcmd)
                End If

            End If

            ' As at the fourth level, the prompt changes and interface tracking is reset only when
            ' an end_cmd row was found.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If

            If prompt <> "(config-if-range)#" Then
                For k = 1 To 12
                    ifacetype_range(k) = "nill"
                Next
            End If
        End If

        rdd1.Close()
    End Sub

    ''' <summary>
    ''' Matches the fifth typed word against tblsublabcmds4 under tblind(0) to tblind(3), with the
    ''' same branches as the fourth level.
    ''' </summary>
    Private Sub checkthecommand_infifthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim rdd1 As OleDbDataReader
        Dim tcmd, tstring As String
        Dim fieldname As String
        Dim row, tfnd As Integer

        Dim i As Integer = 0 'counter
        Dim toric As String = "<%"

        cmdtyped = cmdtyped & "%"
        CommandFound = False   ' if CommandFound = false, then check if from line 0 to this line it is an incomplete command which can make some sense

        Dim cmd1 As OleDbCommand

        ' The parent chain now also requires tblind(3), which the fourth level set before calling
        ' here.
        tcmd = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "'" & " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & "  ))))"
        cmd1 = New OleDbCommand(tcmd, Connection)
        cmd1.Parameters.AddWithValue("@command", cmdtyped)

        rdd1 = cmd1.ExecuteReader

        While (rdd1.Read())
            i = i + 1
        End While
        rdd1.Close()

        If i = 0 Then
            CommandFound = False
            ' No match falls back to the "<"-prefixed rows at this level.
            checkthecondwhen_iiszero_forfifthlevel("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & toric & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "'" & " and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & "  )))) ", prompttemp)
        Else

            ' Unlike the fourth level, any two or more matches count as ambiguous here, whatever
            ' the word.
            If i >= 2 Then
                incompcmd = False
                CommandFound = True
                cmdstatus = True
                AmbiguousCommand = True
            ElseIf i = 1 Then
                Dim cmd3 As OleDbCommand
                cmd3 = New OleDbCommand(tcmd, Connection)
                cmd3.Parameters.AddWithValue("@command", cmdtyped)
                rdd1 = cmd3.ExecuteReader
                rdd1.Read()
                ' Records the stored word and its index for the fifth position; the joined command
                ' later uses CommandWords(0) to (4).
                CommandWords(4) = rdd1(1)
                tblind(4) = rdd1(0)

                ' A sixth word exists when UBound(cmdtypedsplit) exceeds 4, and it is passed on
                ' while this reader stays open. Unlike the fourth level, cmdstatus and incompcmd
                ' are left as they were.
                If rdd1(7) = True And UBound(cmdtypedsplit) > 4 Then

                    CommandFound = False
                    checkthecommand_insixthlevel(cmdtypedsplit(5), prompttemp)

                ElseIf rdd1(7) = False And UBound(cmdtypedsplit) = 4 Then

                    ' Leaf reached with exactly five words.
                    response = IIf(IsDBNull(rdd1(8)), "", rdd1(8))
                    If rdd1(2) = True Then
                        ' fieldname is a String here, so the count from column 3 is converted
                        ' implicitly for the ReDim and the loop bound.
                        fieldname = rdd1(3)
                        ReDim rvbles(0 To fieldname - 1)
                        row = 4
                        tfnd = 0

                        For x = 0 To fieldname - 1
                            If row > 6 Then
                                rvbles(tfnd) = rdd1(11)
                                Exit For
                            End If

                            rvbles(tfnd) = rdd1(row)
                            tfnd = tfnd + 1
                            row = row + 1
                        Next

                        tstring = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4)

                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(rvbles, tstring)
                        Else
                            ConfigureDevice(rvbles, tstring)
                        End If

                    End If

                    CommandFound = True
                    incompcmd = False
                    cmdstatus = True

                    prompt = prompttemp
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If

                    If prompt <> "(config-if-range)#" Then
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next
                    End If

                ElseIf rdd1(7) = True And UBound(cmdtypedsplit) <= 4 Then

                    ' Incomplete command: the flags are set, then checkfor_endcmd_insixthlevel is
                    ' called with tblind(4) set.
                    CommandFound = True
                    cmdstatus = True

                    incompcmd = True

                    tblind(4) = rdd1(0)
                    checkfor_endcmd_insixthlevel(prompttemp)

                End If

            End If
        End If

        ' Closes the reader left open by the single-match path; in the other paths it is already
        ' closed.
        rdd1.Close()

    End Sub

    ''' <summary>
    ''' Matches the sixth typed word against tblsublabcmds5, the deepest table queried here, under
    ''' tblind(0) to tblind(4).
    ''' </summary>
    Private Sub checkthecommand_insixthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)

        Dim rdd1 As OleDbDataReader
        Dim tcmd, tstring As String
        Dim fieldname As String
        Dim row, tfnd As Integer

        Dim ivar As Integer = 0
        Dim toric As String = "<%"

        cmdtyped = cmdtyped & "%"

        CommandFound = False   ' if CommandFound = false, then check if from line 0 to this line it is an incomplete command which can make some sense
        Dim cmd1 As OleDbCommand

        ' Five nested subqueries: each ref must point at the row chosen at the level above, ending
        ' at the device selected by dev_used_ind.
        tcmd = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like ? and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4" & " WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "'" & "  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "'" & " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
        cmd1 = New OleDbCommand(tcmd, Connection)
        cmd1.Parameters.AddWithValue("@command", cmdtyped)

        rdd1 = cmd1.ExecuteReader

        While (rdd1.Read())
            ivar = ivar + 1
        End While
        rdd1.Close()

        If ivar = 0 Then
            CommandFound = False
            ' No match falls back to the "<"-prefixed rows at the sixth level.
            checkthecondwhen_iiszero_forsixthlevel("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & toric & "'" & " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "'" & "  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "'" & " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "'" & " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "'" & " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "'" & " and tblsublabcmds.ref = " & dev_used_ind & "  ))))) ", prompttemp)
        Else

            ' Any two or more prefix matches are flagged as ambiguous.
            If ivar >= 2 Then
                incompcmd = False
                CommandFound = True
                cmdstatus = True
                AmbiguousCommand = True
            ElseIf ivar = 1 Then
                Dim cmd3 As OleDbCommand
                cmd3 = New OleDbCommand(tcmd, Connection)
                cmd3.Parameters.AddWithValue("@command", cmdtyped)
                rdd1 = cmd3.ExecuteReader
                rdd1.Read()

                ' Records the stored word and its index for the sixth position.
                CommandWords(5) = rdd1(1)
                tblind(5) = rdd1(0)

                ' A seventh word exists when UBound(cmdtypedsplit) exceeds 5, and it goes to
                ' checkthecommand_inseventhlevel.
                If rdd1(7) = True And UBound(cmdtypedsplit) > 5 Then

                    CommandFound = False
                    checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)

                ElseIf rdd1(7) = False And UBound(cmdtypedsplit) = 5 Then

                    ' Leaf reached with exactly six words.
                    response = IIf(IsDBNull(rdd1(8)), "", rdd1(8))
                    If rdd1(2) = True Then
                        fieldname = rdd1(3)
                        ReDim rvbles(0 To fieldname - 1)
                        row = 4
                        tfnd = 0

                        For x = 0 To fieldname - 1
                            If row > 6 Then
                                rvbles(tfnd) = rdd1(11)
                                Exit For
                            End If

                            rvbles(tfnd) = rdd1(row)
                            tfnd = tfnd + 1
                            row = row + 1
                        Next
                        ' Six command words joined by single spaces form the command text passed
                        ' with the values.
                        tstring = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5)

                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(rvbles, tstring)
                        Else
                            ConfigureDevice(rvbles, tstring)
                        End If

                    End If

                    CommandFound = True
                    incompcmd = False
                    cmdstatus = True

                    prompt = prompttemp
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next
                    End If
                ElseIf rdd1(7) = True And UBound(cmdtypedsplit) <= 5 Then

                    ' A row with deeper levels but no seventh word is marked incomplete before the
                    ' sixth-level end_cmd check.
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(5) = rdd1(0)
                    checkfor_endcmd_inseventhlevel(prompttemp)

                End If

            End If
        End If

        ' Closes the reader from the single-match path once any deeper call has returned.
        rdd1.Close()

    End Sub

End Module
