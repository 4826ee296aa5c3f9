' Resolves the seventh and eighth words of a typed switch command against nested command tables,
' then carries out the command that matches. Each level method prefix-matches its word among rows
' whose parent chain equals the indexes already stored in tblind and the current device. It then
' reports an ambiguity, hands a no-match query to a separate handler, passes the next word to the
' next level, or completes the command. A completed command copies its stored values into rvbles,
' sends them with the joined command words to add_int_details or ConfigureDevice, and restores the
' prompt. The end_cmd checks run when a command stops at a row that expects more words, and look
' for a child row that lets the command finish there.
Imports System.Data.OleDb

Partial Module modswitchsim
    ''' <summary>
    ''' Matches the word at index 6 of cmdtypedsplit, passed in as cmdtyped. tblind(0) to tblind(5)
    ''' and CommandWords(0) to CommandWords(5) must already hold the earlier levels' matches,
    ''' because both the query and pstr are built from them.
    ''' </summary>
    Private Sub checkthecommand_inseventhlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim eventhlvlcmdcmd As OleDbCommand
        Dim eventhlvlcmdrdr As OleDbDataReader
        Dim rvblno, pstr As String
        Dim psind, psindb As Integer
        ' sq is the pattern used when nothing matches: LIKE '<%' selects the rows at this level
        ' whose command starts with "<".
        Dim sq As String = "<%"
        ' sqq keeps the word as typed for the exact-word comparison, before the trailing % turns
        ' cmdtyped into a prefix pattern; for example "sh" becomes "sh%", which matches any
        ' command starting with sh.
        Dim sqq As String = cmdtyped
        cmdtyped = cmdtyped + "%"
        Dim seventh_lvlstrb As String = ""
        ' Cleared first, so any path that takes none of the branches below leaves the command
        ' reported as not found.
        CommandFound = False
        Dim rct As Integer = 0
        ' A level-6 row qualifies only if its ref is the tbl_index chosen at level 5, whose ref is
        ' level 4's choice, and so on up to a top row whose ref is dev_used_ind. Only the typed
        ' word goes through the ? parameter; the parent indexes and the device number are joined
        ' into the text.
        Dim seventh_lvlstr As String = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like ? and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & " and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index " & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) "
        eventhlvlcmdcmd = New OleDbCommand(seventh_lvlstr, Connection)
        eventhlvlcmdcmd.Parameters.AddWithValue("?", cmdtyped)
        eventhlvlcmdrdr = eventhlvlcmdcmd.ExecuteReader()
        ' Only the number of rows is needed here: 0 means unknown, 2 or more means ambiguous unless
        ' one equals the typed word, and exactly 1 is handled below.
        Dim exactword As String = ""
        While eventhlvlcmdrdr.Read
            rct = rct + 1
            ' A case-insensitive equality with the unpadded word records an exact hit, so a
            ' complete word that is also a prefix of longer commands is not reported as ambiguous.
            If String.Equals(CStr(eventhlvlcmdrdr(1)), sqq, StringComparison.OrdinalIgnoreCase) Then exactword = CStr(eventhlvlcmdrdr(1))
        End While
        eventhlvlcmdrdr.Close()
        ' Example: typing "ip" where "ip" and "ipv6" both exist gives rct = 2 and exactword "ip".
        ' cmdtyped becomes "ip" with no wildcard, so the re-query in the single-match branch
        ' returns that exact command.
        If rct >= 2 And exactword <> "" Then
            cmdtyped = exactword
            rct = 1
        End If

        If rct = 0 Then
            CommandFound = False
            ' Uses the same parent chain, but with the fixed '<%' pattern in place of the typed
            ' word. The built text goes to the zero-match handler together with the prompt to
            ' restore.
            seventh_lvlstrb = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & sq & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index " & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) "
            checkthecondwhen_iiszero_forseventhlevel(seventh_lvlstrb, prompttemp)

        ElseIf rct >= 2 Then
            ' Two or more prefix matches and none of them exact: the command counts as found but
            ' is flagged ambiguous, and nothing is executed.
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True


        ElseIf rct = 1 Then
            ' The first reader was closed after counting, so the query runs again to read the
            ' columns of the single matching row.
            eventhlvlcmdcmd = New OleDbCommand(seventh_lvlstr, Connection)
            eventhlvlcmdcmd.Parameters.AddWithValue("?", cmdtyped)
            eventhlvlcmdrdr = eventhlvlcmdcmd.ExecuteReader()
            eventhlvlcmdrdr.Read()
            ' Column 1 is the command word as stored and column 0 is its tbl_index. Saving them
            ' lets the next level's query and pstr build on this level's match.
            CommandWords(6) = eventhlvlcmdrdr(1)
            tblind(6) = eventhlvlcmdrdr(0)
            ' Column 7 marks a row that takes further words. If it is set and more words were
            ' typed, matching continues with cmdtypedsplit(7), and the next level sets
            ' CommandFound itself. If the flag is clear but extra words were typed, no branch runs
            ' and CommandFound stays False.
            If eventhlvlcmdrdr(7) = True And UBound(cmdtypedsplit) > 6 Then
                CommandFound = False
                checkthecommand_ineighthlevel(cmdtypedsplit(7), prompttemp)

            ElseIf eventhlvlcmdrdr(7) = False And UBound(cmdtypedsplit) = 6 Then
                ' response takes column 8, or an empty string when that column is null.
                response = IIf(IsDBNull(eventhlvlcmdrdr(8)), "", eventhlvlcmdrdr(8))
                ' Column 2 says whether the command carries values, and column 3 says how many.
                If eventhlvlcmdrdr(2) = True Then
                    rvblno = eventhlvlcmdrdr(3)
                    ReDim rvbles(rvblno - 1)
                    psind = 4
                    psindb = 0
                    ' Values come from columns 4, 5 and 6 in order; a fourth value comes from
                    ' column 11, and the loop stops there. Example: 2 values fill rvbles(0) and
                    ' rvbles(1) from columns 4 and 5, while 4 values take columns 4, 5, 6 and then
                    ' 11. At most four slots are ever filled.
                    For index As Double = 0 To rvblno - 1
                        If psind > 6 Then
                            rvbles(psindb) = eventhlvlcmdrdr(11)
                            Exit For
                        Else
                            rvbles(psindb) = eventhlvlcmdrdr(psind)
                            psindb = psindb + 1
                            psind = psind + 1
                        End If
                    Next
                    ' pstr is the matched command built from the stored words rather than the
                    ' typed abbreviations, seven words joined by single spaces.
                    pstr = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6)
                    ' This test reads prompt before it is replaced by prompttemp below, so the
                    ' mode the command was typed in decides which handler receives the values.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, pstr)
                    Else
                        ConfigureDevice(rvbles, pstr)
                    End If
                End If
                CommandFound = True
                incompcmd = False
                cmdstatus = True
                ' The new mode is applied only after the command has been executed.
                prompt = prompttemp
                ' The selected interface is kept only while the new prompt is an interface, line
                ' or subinterface mode; any other mode resets it to "nill".
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If

                ' The range selections in slots 1 to 12 are cleared whenever the new prompt is not
                ' range mode.
                If prompt <> "(config-if-range)#" Then 'resetting iface_range to nill 
                    For index As Integer = 1 To 12
                        ifacetype_range(index) = "nill"
                    Next
                End If


            ElseIf eventhlvlcmdrdr(7) = True And UBound(cmdtypedsplit) <= 6 Then
                ' The word names a command that needs more words, but none follow. It stays marked
                ' incomplete unless the end_cmd check finds a row that allows the command to stop
                ' here.
                CommandFound = True
                cmdstatus = True
                incompcmd = True
                tblind(6) = eventhlvlcmdrdr(0)
                checkfor_endcmd_ineighthlevel(prompttemp)
            End If
        End If
        ' Closes the reader from the single-match branch, and only after any deeper levels have
        ' returned. On the other branches it was already closed after counting.
        eventhlvlcmdrdr.Close()
    End Sub
    ''' <summary>
    ''' Looks under the level-6 row in tblind(6) for a child whose command is "end_cmd"; finding one
    ''' means the command may end at the seventh word. Only the first such row is read. If there is
    ''' none, incompcmd stays True as set by the caller and nothing else changes.
    ''' </summary>
    Private Sub checkfor_endcmd_ineighthlevel(ByVal prompttemp As String)
        Dim rvblno As Integer
        Dim pstr As String
        Dim endcmd As String = "end_cmd"
        Dim psind, psindb As Integer
        ' Eight nested levels: the end_cmd row must belong to tblind(6), which must chain back
        ' through tblind(5) to tblind(0) and the current device.
        Dim chkendcmdsql As String = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & endcmd & "' and ref in (SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index " & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))) "
        Dim chkendcmdcmd = New OleDbCommand(chkendcmdsql, Connection)
        Dim chkendcmdrdr As OleDbDataReader
        chkendcmdrdr = chkendcmdcmd.ExecuteReader
        If chkendcmdrdr.HasRows Then
            chkendcmdrdr.Read()
            incompcmd = False
            ' Value columns are unpacked the same way as in the level methods: columns 4 to 6
            ' first, then column 11 for a fourth value.
            If chkendcmdrdr(2) = True Then
                rvblno = chkendcmdrdr(3)
                ReDim rvbles(rvblno - 1)
                psind = 4
                psindb = 0
                For index As Integer = 0 To rvblno - 1
                    If psind > 6 Then
                        rvbles(psindb) = chkendcmdrdr(11)
                        Exit For
                    Else
                        rvbles(psindb) = chkendcmdrdr(psind)
                        psindb = psindb + 1
                        psind = psind + 1
                    End If
                Next
                pstr = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6) + " " + CommandWords(7)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, pstr)
                Else
                    ConfigureDevice(rvbles, pstr)
                End If
            End If
            ' The prompt and interface resets follow the same rules as the completed-command path
            ' of the level method.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If

            If prompt <> "(config-if-range)#" Then 'resetting iface_range to nill 
                For index As Integer = 1 To 12
                    ifacetype_range(index) = "nill"
                Next
            End If

        End If
        chkendcmdrdr.Close()
    End Sub
    ''' <summary>
    ''' Follows the same steps as the seventh level, one table deeper. It matches cmdtypedsplit(7)
    ''' in tblsublabcmds7 under tblind(0) to tblind(6), records CommandWords(7) and tblind(7), and
    ''' passes word 8 on to the ninth level.
    ''' </summary>
    Private Sub checkthecommand_ineighthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim eighthlvlcmdcmd As OleDbCommand
        Dim eighthlvlcmdrdr As OleDbDataReader
        Dim rvblno, pstr As String
        Dim psind, psindb As Integer
        Dim sq As String = "<%"
        Dim sqq As String = cmdtyped
        cmdtyped = cmdtyped + "%"
        Dim eighth_lvlstrb As String = ""
        CommandFound = False
        Dim rct As Integer = 0
        ' There are seven nested subqueries here, because the parent chain now includes the
        ' level-6 choice in tblind(6).
        Dim eighth_lvlstr As String = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index " & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(SELECT tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
        eighthlvlcmdcmd = New OleDbCommand(eighth_lvlstr, Connection)
        eighthlvlcmdcmd.Parameters.AddWithValue("?", cmdtyped)
        eighthlvlcmdrdr = eighthlvlcmdcmd.ExecuteReader()
        Dim exactword As String = ""
        While eighthlvlcmdrdr.Read
            rct = rct + 1
            If String.Equals(CStr(eighthlvlcmdrdr(1)), sqq, StringComparison.OrdinalIgnoreCase) Then exactword = CStr(eighthlvlcmdrdr(1))
        End While
        eighthlvlcmdrdr.Close()
        ' Same exact-word rule as the seventh level: when several prefix matches include an exact
        ' case-insensitive match, that word is re-queried as the only match.
        If rct >= 2 And exactword <> "" Then
            cmdtyped = exactword
            rct = 1
        End If
        If rct = 0 Then
            CommandFound = False
            ' With no match, the '<%' query for this level is handed to the eighth-level
            ' zero-match handler.
            eighth_lvlstrb = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & sq & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index " & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
            checkthecondwhen_iiszero_foreighthlevel(eighth_lvlstrb, prompttemp)
        ElseIf rct >= 2 Then
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True


        ElseIf rct = 1 Then
            eighthlvlcmdcmd = New OleDbCommand(eighth_lvlstr, Connection)
            eighthlvlcmdcmd.Parameters.AddWithValue("?", cmdtyped)
            eighthlvlcmdrdr = eighthlvlcmdcmd.ExecuteReader()
            eighthlvlcmdrdr.Read()
            CommandWords(7) = eighthlvlcmdrdr(1)
            tblind(7) = eighthlvlcmdrdr(0)
            ' UBound > 7 means at least nine words were typed, so cmdtypedsplit(8) exists for the
            ' ninth level.
            If eighthlvlcmdrdr(7) = True And UBound(cmdtypedsplit) > 7 Then
                CommandFound = False
                checkthecommand_inninethlevel(cmdtypedsplit(8), prompttemp)

            ElseIf eighthlvlcmdrdr(7) = False And UBound(cmdtypedsplit) = 7 Then
                response = IIf(IsDBNull(eighthlvlcmdrdr(8)), "", eighthlvlcmdrdr(8))
                If eighthlvlcmdrdr(2) = True Then
                    rvblno = eighthlvlcmdrdr(3)
                    ReDim rvbles(rvblno - 1)
                    psind = 4
                    psindb = 0
                    ' Unpacks the values as above: columns 4, 5 and 6, then column 11 for a fourth
                    ' value.
                    For index As Double = 0 To rvblno - 1
                        If psind > 6 Then
                            rvbles(psindb) = eighthlvlcmdrdr(11)
                            Exit For
                        Else
                            rvbles(psindb) = eighthlvlcmdrdr(psind)
                            psindb = psindb + 1
                            psind = psind + 1
                        End If
                    Next
                    pstr = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6) + " " + CommandWords(7)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, pstr)
                    Else
                        ConfigureDevice(rvbles, pstr)
                    End If
                End If
                CommandFound = True
                incompcmd = False
                cmdstatus = True
                ' The mode in force when the command was typed chose the handler above; only now
                ' does prompttemp take effect.
                prompt = prompttemp
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If

                If prompt <> "(config-if-range)#" Then 'resetting iface_range to nill 
                    For index As Integer = 1 To 12
                        ifacetype_range(index) = "nill"
                    Next
                End If


            ElseIf eighthlvlcmdrdr(7) = True And UBound(cmdtypedsplit) <= 7 Then
                ' The row expects more words but none were typed, so the command is marked
                ' incomplete until the ninth-level end_cmd check says otherwise.
                CommandFound = True
                cmdstatus = True
                incompcmd = True
                tblind(7) = eighthlvlcmdrdr(0)
                checkfor_endcmd_inninethlevel(prompttemp)
            End If
        End If
        eighthlvlcmdrdr.Close()
    End Sub
    ''' <summary>
    ''' Ninth-level counterpart of the end_cmd check. It searches tblsublabcmds8 for an "end_cmd"
    ''' child of tblind(7). On a hit it clears incompcmd, applies any stored values with nine words
    ''' in pstr, and restores the prompt.
    ''' </summary>
    Private Sub checkfor_endcmd_inninethlevel(ByVal prompttemp As String)
        Dim rvblno As Integer
        Dim pstr As String
        Dim endcmd As String = "end_cmd"
        Dim psind, psindb As Integer
        Dim chkendcmdsql As String = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & endcmd & "' and ref in (SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in (SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index " & " From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))))) "
        Dim chkendcmdcmd = New OleDbCommand(chkendcmdsql, Connection)
        Dim chkendcmdrdr As OleDbDataReader
        chkendcmdrdr = chkendcmdcmd.ExecuteReader
        ' With no such row the reader is simply closed, and the caller's incomplete flag stands.
        If chkendcmdrdr.HasRows Then
            chkendcmdrdr.Read()
            incompcmd = False
            If chkendcmdrdr(2) = True Then
                rvblno = chkendcmdrdr(3)
                ReDim rvbles(rvblno - 1)
                psind = 4
                psindb = 0
                For index As Integer = 0 To rvblno - 1
                    If psind > 6 Then
                        rvbles(psindb) = chkendcmdrdr(11)
                        Exit For
                    Else
                        rvbles(psindb) = chkendcmdrdr(psind)
                        psindb = psindb + 1
                        psind = psind + 1
                    End If
                Next
                pstr = CommandWords(0) + " " + CommandWords(1) + " " + CommandWords(2) + " " + CommandWords(3) + " " + CommandWords(4) + " " + CommandWords(5) + " " + CommandWords(6) + " " + CommandWords(7) + " " + CommandWords(8)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, pstr)
                Else
                    ConfigureDevice(rvbles, pstr)
                End If
            End If
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If

            If prompt <> "(config-if-range)#" Then 'resetting iface_range to nill 
                For index As Integer = 1 To 12
                    ifacetype_range(index) = "nill"
                Next
            End If

        End If
        chkendcmdrdr.Close()
    End Sub
End Module
