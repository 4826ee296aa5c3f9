' Resolves a typed switch CLI line against a nested command tree stored in OleDb tables, from the
' root table tblsublabcmds through tblsublabcmds1 to tblsublabcmds9, where each sub-level row
' points to its parent through ref. commandcomplete is the entry point: it strips a leading "do"
' (switching to the "#" prompt), then sends a single word to a prefix lookup in the root table and
' a multi-word line to a level-by-level walk. Each level matches its typed word as a LIKE prefix,
' but only among children of the parent indices already recorded in the shared tblind array, so
' tblind must be filled from level 0 upward before a deeper query runs. Results leave through
' module fields: cmd_left holds a completed word or an error text, and cmd_help, together with
' outputdisp and cont_help1, holds the "Possible completions" listing built by checkinlevel6
' through checkinlevel10, each of which hands off to the next while the matched row allows
' continuing.
Partial Module modswitchsim
#Region "interpreter"

    ''' <summary>
    ''' Lists the candidates for token CommandTokens(5) from tblsublabcmds5, limited to children of
    ''' the path already held in tblind(0) to tblind(4), then either descends to checkinlevel7 or
    ''' publishes the list as help; callers must set those tblind slots and the token first.
    ''' </summary>
    Private Sub checkinlevel6()

        Dim com As OleDb.OleDbCommand
        Dim rec As OleDb.OleDbDataReader
        Dim tst_level5a As String
        Dim tst_level5 As String
        Dim tlookoutput5 As String
        Dim tlookhelp5 As String
        Dim tredirect5 As Boolean
        Dim templookoutput5 As String
        tst_level5a = CommandTokens(5)
        ' Appending "%" makes the LIKE a prefix match, so an abbreviated token such as "vl"
        ' matches "vlan"; an empty token becomes "%" and lists every child.
        tst_level5 = tst_level5a & "%"
        tlookhelp5 = "Possible completions"
        ' Each nested IN clause pins one ancestor level: the innermost picks root row tblind(0)
        ' for the current device dev_used_ind, and every outer clause keeps only rows whose ref is
        ' the index chosen one level up. The indices are pasted in as text with no wildcard, so
        ' each of those LIKEs acts as an exact match.
        com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like ? and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " ))))) order by tblsublabcmds5.command ", Connection)
        com.Parameters.AddWithValue("?", tst_level5)
        rec = com.ExecuteReader
        Do While rec.Read = True
            ' In every sub-level table read here, column 0 is tbl_index, column 1 the command
            ' word, column 7 the flag that allows descending to the next level, and column 9 the
            ' help text, which may be null.
            tlookoutput5 = CStr(rec(1))
            templookoutput5 = CStr(IIf(IsDBNull(rec(9)) = True, "", rec(9)))
            tredirect5 = rec(7)
            ' tblind(5) and tredirect5 are overwritten on every row, so after the loop they hold
            ' the last row in command order; with no rows, tblind(5) keeps its earlier value and
            ' tredirect5 stays False.
            tblind(5) = CInt(rec(0))
            ' Rows named "end_cmd" mark that the command may end at this point, and they are shown
            ' to the user as "carriage return".
            If tlookoutput5 = "end_cmd" Then tlookoutput5 = "carriage return"
            ' Pads each name to 40 characters so the help texts line up: "vlan" gets 36 spaces,
            ' and its text starts at column 41. Names must not exceed 40 characters, since a
            ' longer one gives Space a negative count, which it rejects.
            tlookhelp5 = tlookhelp5 + vbCrLf & tlookoutput5 & Space(40 - Len(tlookoutput5)) & templookoutput5
        Loop
        rec.Close()
        ' Descends only when the last matched row allows it and cmdlevel reaches 5. Otherwise the
        ' accumulated list becomes the help output, even if it holds only the heading.
        If tredirect5 = True And cmdlevel >= 5 Then
            checkinlevel7()
        Else
            ' These three fields are always set together as the help result for this lookup.
            outputdisp = True
            cmd_help = tlookhelp5
            cont_help1 = True
        End If

    End Sub
    ''' <summary>
    ''' Same steps as checkinlevel6, one level deeper: token CommandTokens(6), table tblsublabcmds6,
    ''' parent chain tblind(0) to tblind(5), result in tblind(6), and a hand-off to checkinlevel8
    ''' when cmdlevel is at least 6.
    ''' </summary>
    Private Sub checkinlevel7()

        Dim com As OleDb.OleDbCommand
        Dim rec As OleDb.OleDbDataReader
        Dim tst_level6a As String
        Dim tst_level6 As String
        Dim tlookoutput6 As String
        Dim tlookhelp6 As String
        Dim tredirect6 As Boolean
        Dim templookoutput6 As String
        tst_level6a = CommandTokens(6)
        tst_level6 = tst_level6a & "%"
        tlookhelp6 = "Possible completions"
        ' The parent chain gains one nested IN per level; the count of closing parentheses must
        ' equal the count of IN clauses (six here) for the statement to stay valid.
        com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like ? and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " )))))) order by tblsublabcmds6.command ", Connection)
        com.Parameters.AddWithValue("?", tst_level6)
        rec = com.ExecuteReader
        Do While rec.Read = True
            tlookoutput6 = CStr(rec(1))
            templookoutput6 = CStr(IIf(IsDBNull(rec(9)) = True, "", rec(9)))
            tredirect6 = rec(7)
            tblind(6) = CInt(rec(0))
            If tlookoutput6 = "end_cmd" Then tlookoutput6 = "carriage return"
            tlookhelp6 = tlookhelp6 + vbCrLf & tlookoutput6 & Space(40 - Len(tlookoutput6)) & templookoutput6
        Loop
        rec.Close()
        ' The cmdlevel threshold rises by one per level, matching the index of the token just
        ' read.
        If tredirect6 = True And cmdlevel >= 6 Then
            checkinlevel8()
        Else
            outputdisp = True
            cmd_help = tlookhelp6
            cont_help1 = True
        End If

    End Sub
    ''' <summary>
    ''' Same steps for token CommandTokens(7) against tblsublabcmds7 under tblind(0) to tblind(6);
    ''' it records tblind(7) and continues to checkinlevel9 when cmdlevel is at least 7.
    ''' </summary>
    Private Sub checkinlevel8()

        Dim com As OleDb.OleDbCommand
        Dim rec As OleDb.OleDbDataReader
        Dim tst_level7a As String
        Dim tst_level7 As String
        Dim tlookoutput7 As String
        Dim tlookhelp7 As String
        Dim tredirect7 As Boolean
        Dim templookoutput7 As String
        tst_level7a = CommandTokens(7)
        tst_level7 = tst_level7a & "%"
        tlookhelp7 = "Possible completions"
        com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " ))))))) order by tblsublabcmds7.command ", Connection)
        com.Parameters.AddWithValue("?", tst_level7)
        rec = com.ExecuteReader
        Do While rec.Read = True
            tlookoutput7 = CStr(rec(1))
            templookoutput7 = CStr(IIf(IsDBNull(rec(9)) = True, "", rec(9)))
            tredirect7 = rec(7)
            tblind(7) = CInt(rec(0))
            If tlookoutput7 = "end_cmd" Then tlookoutput7 = "carriage return"
            tlookhelp7 = tlookhelp7 + vbCrLf & tlookoutput7 & Space(40 - Len(tlookoutput7)) & templookoutput7
        Loop
        rec.Close()
        If tredirect7 = True And cmdlevel >= 7 Then
            checkinlevel9()
        Else
            outputdisp = True
            cmd_help = tlookhelp7
            cont_help1 = True
        End If
    End Sub
    ''' <summary>
    ''' Same steps for token CommandTokens(8) against tblsublabcmds8 under tblind(0) to tblind(7);
    ''' it records tblind(8) and continues to checkinlevel10 when cmdlevel is at least 8.
    ''' </summary>
    Private Sub checkinlevel9()

        Dim com As OleDb.OleDbCommand
        Dim rec As OleDb.OleDbDataReader
        Dim tst_level8a As String
        Dim tst_level8 As String
        Dim tlookoutput8 As String
        Dim tlookhelp8 As String
        Dim tredirect8 As Boolean
        Dim templookoutput8 As String
        tst_level8a = CommandTokens(8)
        tst_level8 = tst_level8a & "%"
        tlookhelp8 = "Possible completions"
        com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " )))))))) order by tblsublabcmds8.command ", Connection)
        com.Parameters.AddWithValue("?", tst_level8)
        rec = com.ExecuteReader
        Do While rec.Read = True
            tlookoutput8 = CStr(rec(1))
            templookoutput8 = CStr(IIf(IsDBNull(rec(9)) = True, "", rec(9)))
            tredirect8 = rec(7)
            tblind(8) = CInt(rec(0))
            If tlookoutput8 = "end_cmd" Then tlookoutput8 = "carriage return"
            tlookhelp8 = tlookhelp8 + vbCrLf & tlookoutput8 & Space(40 - Len(tlookoutput8)) & templookoutput8
        Loop
        rec.Close()
        If tredirect8 = True And cmdlevel >= 8 Then
            checkinlevel10()
        Else
            outputdisp = True
            cmd_help = tlookhelp8
            cont_help1 = True
        End If
    End Sub
    ''' <summary>
    ''' The deepest level handled: it matches CommandTokens(9) against tblsublabcmds9 under
    ''' tblind(0) to tblind(8) and records tblind(9), the last slot cleared by the reset loop in
    ''' check_commandin_nextlevels.
    ''' </summary>
    Private Sub checkinlevel10()

        Dim com As OleDb.OleDbCommand
        Dim rec As OleDb.OleDbDataReader
        Dim tst_level9a As String
        Dim tst_level9 As String
        Dim tlookoutput9 As String
        Dim tlookhelp9 As String
        Dim tredirect9 As Boolean
        Dim templookoutput9 As String

        tst_level9a = CommandTokens(9)
        tst_level9 = tst_level9a & "%"
        tlookhelp9 = "Possible completions"
        com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & CStr(tblind(8)) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " ))))))))) order by tblsublabcmds9.command ", Connection)
        com.Parameters.AddWithValue("?", tst_level9)
        rec = com.ExecuteReader
        Do While rec.Read = True
            tlookoutput9 = CStr(rec(1))
            templookoutput9 = CStr(IIf(IsDBNull(rec(9)) = True, "", rec(9)))
            tredirect9 = rec(7)
            tblind(9) = CInt(rec(0))
            If tlookoutput9 = "end_cmd" Then tlookoutput9 = "carriage return"
            tlookhelp9 = tlookhelp9 + vbCrLf & tlookoutput9 & Space(40 - Len(tlookoutput9)) & templookoutput9
        Loop
        ' Unlike the earlier levels there is no branch here, so the list is published even when
        ' the last row allows continuing.
        rec.Close()
        outputdisp = True
        cmd_help = tlookhelp9
        cont_help1 = True

    End Sub

    ''' <summary>
    ''' Takes the raw typed line, picks the prompt it is checked against, and routes it to the
    ''' single-word or the multi-word resolver, which then leaves its result in cmd_left.
    ''' </summary>
    Public Sub commandcomplete(ByVal qrec As String)
        Dim tst_strcmd As String
        Dim ldoprompt As String = ""
        Dim pos As Integer
        Dim lp As Integer
        Dim doprompt As String
        'get the current prompt
        Dim splcheckdo() As String = Split(qrec, " ")
        ' doprompt starts as the current prompt and decides which root rows are eligible, through
        ' their commandprompt column.
        doprompt = prompt
        'check for the do command
        If UBound(splcheckdo) > 0 Then
            ' A leading "do" outside the "#" and ">" prompts runs the rest of the line as if it
            ' were typed at "#": "do show vlan" at a config prompt becomes "show vlan", looked up
            ' under "#". A lone "do" has no second element and is left as typed.
            If splcheckdo(0) = "do" And prompt <> "#" And prompt <> ">" Then
                doprompt = "#"
                For lp = 1 To UBound(splcheckdo)
                    ldoprompt = ldoprompt + splcheckdo(lp) + " "
                Next
                ldoprompt = Trim(ldoprompt)

                ldoprompt = Trim_spaces(ldoprompt)
                qrec = ldoprompt
            End If
        End If

        tst_strcmd = "end_cmd"
        pos = InStr(qrec, " ")
        ' A trailing space, as in "show ", also counts as multi-word and takes the level-by-level
        ' path.
        If pos = 0 Then 'no space means there is only one word typed
            check_commandinfirstlevel(qrec, doprompt)
        Else
            check_commandin_nextlevels(qrec, doprompt)
        End If

    End Sub
    ''' <summary>
    ''' Resolves a single word against the root rows for this device and prompt, and writes either
    ''' the full command or an error text to cmd_left.
    ''' </summary>
    Private Sub check_commandinfirstlevel(ByVal qrec As String, ByVal doprompt As String)

        ' Any "[" typed is passed on as an apostrophe; since the query is parameterised, it is
        ' compared as plain text.
        qrec = Replace(qrec, "[", "'")
        Dim tqrec As String
        Dim com As OleDb.OleDbCommand
        Dim rec As OleDb.OleDbDataReader
        Dim num_records As Integer
        ' tqrec keeps the word without the wildcard, for the exact comparisons below.
        tqrec = qrec
        qrec = qrec & "%"
        num_records = 0
        com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & CStr(dev_used_ind) & " ", Connection)
        com.Parameters.AddWithValue("?", qrec)
        com.Parameters.AddWithValue("?", doprompt)
        rec = com.ExecuteReader()
        ' This first pass only counts matches, because the outcome depends on whether the prefix
        ' is unique.
        Do While rec.Read = True
            num_records = num_records + 1
        Loop
        rec.Close()
        If num_records = 0 Then
            cmd_left = "Command not found"
        ElseIf num_records >= 2 Then
            ' ip, dial and dialer are accepted as typed even though their prefix pattern matches
            ' several rows ("dial%" also matches "dialer"), so the word itself becomes the
            ' completion.
            If tqrec = "ip" Or tqrec = "dial" Or tqrec = "dialer" Then
                cmd_left = tqrec
            Else
                cmd_left = "Ambigiuos Command"
            End If
            Exit Sub
        ElseIf num_records = 1 Then
            ' The counting reader has already been read to the end and closed, so the same query
            ' runs again to read the single matching row; column 3 of the root table is returned
            ' as the completion.
            com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & CStr(dev_used_ind) & " ", Connection)
            com.Parameters.AddWithValue("?", qrec)
            com.Parameters.AddWithValue("?", doprompt)
            rec = com.ExecuteReader()
            rec.Read()
            cmd_left = rec(3)
            rec.Close()
            Exit Sub
        End If
        ' Reached only when nothing matched, because the other branches exit first.
        rval = 0


    End Sub
    ''' <summary>
    ''' Resolves the first word of a multi-word line in the root table, records it in
    ''' CommandWords(0) and tblind(0), then passes the second word to check_commandin_secondlevel.
    ''' </summary>
    Private Sub check_commandin_nextlevels(ByVal qrec As String, ByVal doprompt As String)

        Dim tst_strcmd38tl0 As String
        Dim tlookoutput38t0 As String = "<%"
        Dim tlookhelp38t0 As String
        Dim tst1001aa As String = "end_cmd"
        Dim tlevel38t As Integer
        Dim tlevel38tt As Integer
        Dim tstrsinputarray() As String
        Dim tst_cmdinstrstpos As Integer
        Dim tstr2arr() As String
        Dim tredirect As Boolean
        Dim tcheckstr As String
        Dim tstrarr2_opt2 As String
        Dim topt2refflag1 As Boolean
        Dim tredirect2 As Boolean
        Dim tcmd1 As String
        Dim tlookoutputopt2 As String
        Dim tcmdrefflag_opt2 As String
        Dim redirectopt2 As Boolean
        Dim tstrarr1 As String
        Dim tstrarr2 As String
        Dim templookoutput1 As String
        Dim templookoutput2 As String
        Dim Numrecss As Integer
        Dim num_records As Integer
        Dim tempstrarray1 As String
        Dim tst_cmdrefflag As Integer
        Dim tst_cmdrefflag1 As Integer
        Dim plevel As Integer
        Dim redirect As Boolean
        Dim tcmd As String
        Dim tlookhelp2 As String
        Dim tlookoutput2 As String
        Dim com As OleDb.OleDbCommand
        Dim rec As OleDb.OleDbDataReader

        ' Clears the path left by any earlier line, so a deeper level cannot pick up a stale
        ' parent index.
        For tlevel38t = 0 To 9
            tblind(tlevel38t) = 0
        Next
        For tlevel38t = 0 To UBound(CommandWords)
            CommandWords(tlevel38t) = ""
        Next

        qrec = Replace(qrec, "[", "'")
        ' cmdtypedsplit is module state, and deeper levels read their own words from it;
        ' check_commandin_secondlevel takes element 2 for the third level.
        cmdtypedsplit = Split(qrec, " ")
        ' plevel counts the words after the second one: "show ip int" splits into three parts,
        ' UBound is 2, and plevel is 1, while two words give 0. It is never negative, so the
        ' plevel >= 0 tests below always pass.
        If UBound(cmdtypedsplit) > 0 Then plevel = UBound(cmdtypedsplit) - 1

        tcmd = cmdtypedsplit(0)
        ' Only the array copy gets the wildcard; tcmd keeps the plain word for the exact
        ' comparisons.
        cmdtypedsplit(0) = cmdtypedsplit(0) + "%"

        com = New OleDb.OleDbCommand("select * from tblsublabcmds where command like ? and commandprompt=? and ref=" & CStr(dev_used_ind), Connection)
        com.Parameters.AddWithValue("?", cmdtypedsplit(0))
        com.Parameters.AddWithValue("?", doprompt)
        rec = com.ExecuteReader
        num_records = 0
        Do While rec.Read = True
            num_records = num_records + 1
        Loop
        rec.Close()
        ' An unknown first word clears cmd_left and ends the walk.
        If num_records = 0 Then
            cmd_left = ""
            Exit Sub
        ElseIf num_records >= 2 Then
            If tcmd = "ip" Or tcmd = "dial" Or tcmd = "dialer" Then

                ' For ip, dial and dialer the word is looked up with = instead of LIKE, which
                ' selects its own row among the prefix matches. The walk then moves to the second
                ' word without checking that row's continue flag.
                com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command = ? and commandprompt = ? And ref = " & CStr(dev_used_ind) & " ", Connection)
                com.Parameters.AddWithValue("?", tcmd)
                com.Parameters.AddWithValue("?", doprompt)
                rec = com.ExecuteReader()
                rec.Read()
                CommandWords(0) = rec(3)
                tblind(0) = rec(0)
                rec.Close()
                If plevel >= 0 Then check_commandin_secondlevel(cmdtypedsplit(1), tblind(0), plevel)

                Exit Sub
            Else
                cmd_left = "Ambigiuos Command"
            End If
            Exit Sub
        ElseIf num_records = 1 Then
            com = New OleDb.OleDbCommand("select * from tblsublabcmds where command like ? and commandprompt=? and ref=" & CStr(dev_used_ind), Connection)
            com.Parameters.AddWithValue("?", cmdtypedsplit(0))
            com.Parameters.AddWithValue("?", doprompt)
            rec = com.ExecuteReader

            rec.Read()
            CommandWords(0) = rec(3)
            tblind(0) = rec(0)
            ' In the root table the continue flag is column 13, not column 7 as in the sub-level
            ' tables; when it is not set, the walk stops at the first word and cmd_left is left
            ' unchanged.
            tredirect = rec(13)
            rec.Close()
            If tredirect = True And plevel >= 0 Then check_commandin_secondlevel(cmdtypedsplit(1), tblind(0), plevel)
        End If
        ' Reached only on the single-match path, because the other branches exit first.
        rval = 0
    End Sub
    ''' <summary>
    ''' Matches cmdtyped, the second word, against the tblsublabcmds1 rows whose parent is cmdindex;
    ''' cmdlevels is the plevel count of words beyond this one.
    ''' </summary>
    Private Sub check_commandin_secondlevel(ByVal cmdtyped As String, ByVal cmdindex As Integer, ByVal cmdlevels As Integer)

        Dim tqstr2 As String
        Dim com As OleDb.OleDbCommand
        Dim rec As OleDb.OleDbDataReader
        Dim num_records As Integer
        Dim tst_strcmd As String
        Dim tcmd1 As String
        Dim tfound As Object
        tqstr2 = cmdtyped
        cmdtyped = cmdtyped & "%"
        tst_strcmd = "<%"
        ' Only children of root row cmdindex for this device are counted, ordered by command.
        com = New OleDb.OleDbCommand("select * from tblsublabcmds1 where command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(cmdindex) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & ") order by tblsublabcmds1.command ", Connection)
        com.Parameters.AddWithValue("?", cmdtyped)

        rec = com.ExecuteReader
        num_records = 0
        Do While rec.Read = True
            num_records = num_records + 1
        Loop
        rec.Close()
        ' When no keyword matches, the word may be an argument value: rows whose command starts
        ' with "<" are tried in command order as patterns through syntaxtblecheck.
        If num_records = 0 Then
            cmd_left = ""
            ' This lookup uses tblind(0) instead of cmdindex; both hold the same value in the two
            ' calls from check_commandin_nextlevels.
            com = New OleDb.OleDbCommand("SELECT * From tblsublabcmds1 WHERE command like '" & tst_strcmd & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " ) order by tblsublabcmds1.command ", Connection)

            rec = com.ExecuteReader()

            Do While rec.Read = True
                tcmd1 = CStr(rec(1))
                tfound = tqstr2
                rval = 0
                ' tblind(1) is set before each test, so when a pattern accepts the word it already
                ' holds that row's index for the third level; rval is cleared before every
                ' syntaxtblecheck call.
                tblind(1) = rec(0)
                If syntaxtblecheck(tcmd1, CStr(tfound)) = True Then
                    ' Only the first accepting pattern is used. The third level runs only when
                    ' that row allows continuing and a third word exists, which it reads from
                    ' cmdtypedsplit(2).
                    If rec(7) = True And cmdlevels >= 1 Then check_commandin_thirdlevel(cmdtypedsplit(2), cmdlevels)
                    Exit Do
                End If
            Loop
            rec.Close()
        ElseIf num_records >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf num_records = 1 Then
            com = New OleDb.OleDbCommand("select * from tblsublabcmds1 where command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(cmdindex) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & ") order by tblsublabcmds1.command ", Connection)
            com.Parameters.AddWithValue("?", cmdtyped)

            rec = com.ExecuteReader()

            rec.Read()
            tcmd1 = CStr(rec(1))
            CommandWords(1) = CStr(rec(1))
            tblind(1) = rec(0)
            ' With more words and a continuing row, the walk goes to the third level. With no more
            ' words, cmd_left gets the full keyword whatever the flag says. A non-continuing row
            ' followed by more words sets nothing.
            If rec(7) = True And cmdlevels >= 1 Then
                check_commandin_thirdlevel(cmdtypedsplit(2), cmdlevels)
            ElseIf rec(7) = True And cmdlevels >= 0 Then
                cmd_left = tcmd1
            ElseIf rec(7) = False And cmdlevels = 0 Then
                cmd_left = tcmd1
            End If


            rec.Close()
        End If
        ' Reached after every branch except the ambiguous one, which exits early.
        rval = 0
    End Sub


#End Region

End Module
