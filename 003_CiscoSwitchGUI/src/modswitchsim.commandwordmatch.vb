' Completes and validates the third through seventh words of a typed switch command against a
' chain of command tables, tblsublabcmds2 through tblsublabcmds6, one table per word position.
' Each level prefix-matches its word against rows whose ref points back through the tblind indices
' already chosen for earlier words and through dev_used_ind. One match records the word in
' CommandWords and its index in tblind, then either hands the next word from cmdtypedsplit to the
' next level or sets cmd_left. Two or more matches set an ambiguity message, and no match falls
' back to rows beginning with "<", which are tested by syntaxtblecheck. The levels share tblind,
' CommandWords, cmd_left, rval and Connection, so each level depends on the indices written by the
' levels before it.
Imports System.Data.OleDb
Partial Module modswitchsim

    ' Variables

    ' Arrays

    Private Sub check_commandin_thirdlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        ' The fallback query uses this pattern to select only rows whose command text begins with
        ' "<" after a plain prefix match finds nothing.
        Dim wildcard As String = "<%"
        Dim secondleveltyped As String = cmdtyped
        ' Doubling single quotes keeps the typed text inside the SQL string literal, so "it's"
        ' becomes "it''s". secondleveltyped keeps the unescaped text for syntaxtblecheck.
        cmdtyped = Replace(cmdtyped, "'", "''")
        Dim syntaxtblstr As String
        Dim cmdtypedtodb As Object = secondleveltyped
        ' The trailing % turns the lookup into a prefix match: typed "sh" becomes "sh%" and
        ' matches any command starting with "sh".
        cmdtyped = cmdtyped + "%"
        Dim com As OleDbCommand

        'Check Syntaxtbl to see if the command is there

        Dim syn_count As Integer = 0
        ' The nested IN chain limits candidates to rows under the already chosen first and second
        ' words, tblind(0) and tblind(1), for device dev_used_ind. Those values must be set before
        ' this level runs. The tbl_index tests use LIKE without a wildcard, so they act as
        ' equality unless the stored index contains a wildcard.
        Dim sqlstr8 As String = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & cmdtyped & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command "


        com = New OleDbCommand(sqlstr8, Connection)
        ' This first pass only counts matches. Its reader is closed before any other command runs
        ' on the same Connection, and the single-match branch reruns the query to read the row.
        Dim thirdleveldr1 = com.ExecuteReader
        While thirdleveldr1.Read() = True
            syn_count = syn_count + 1
        End While
        thirdleveldr1.Close()

        ' No prefix match, so the word may be an argument, such as a value, rather than a keyword.
        ' cmd_left is cleared first so that a failed lookup never leaves an earlier completion in
        ' place.
        If syn_count = 0 Then
            cmd_left = ""

            com = New OleDbCommand("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & wildcard & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command ", Connection)
            Dim thirdleveldr3 = com.ExecuteReader
            While thirdleveldr3.Read = True
                syntaxtblstr = thirdleveldr3.Item(1)
                cmdtypedtodb = secondleveltyped
                rval = 0
                ' tblind(2) is overwritten for each candidate row. After the loop it holds the
                ' accepted row or, if none passed syntaxtblecheck, the last row examined.
                ' CommandWords(2) is not set on this path.
                tblind(2) = thirdleveldr3.Item(0)
                ' rval is reset just before each check so that the value left by one
                ' syntaxtblecheck call does not carry into the next.
                Dim blnr As Boolean = syntaxtblecheck(syntaxtblstr, cmdtypedtodb)

                If blnr = True Then

                    ' Item(7) must be True for this row to continue to another word. Descent also
                    ' needs cmdlvl of at least 2, which means more words were typed beyond this
                    ' one.
                    If thirdleveldr3.Item(7) = True And cmdlvl >= 2 Then

                        check_commandin_fourthlevel(cmdtypedsplit(3), cmdlvl)

                    End If
                    ' The search stops at the first row that syntaxtblecheck accepts, so with the
                    ' ORDER BY the lowest-sorting accepting placeholder wins.
                    GoTo skipthislevel
                End If
            End While
skipthislevel:
            thirdleveldr3.Close()


            GoTo skipresettind
        ElseIf syn_count >= 2 Then
            ' The exit skips the final rval reset and leaves CommandWords(2) and tblind(2) as they
            ' were.
            cmd_left = "Ambigiuos Command"
            Exit Sub

        ElseIf syn_count = 1 Then
            ' The query is rerun because the counting reader was already consumed and closed.
            ' Exactly one row is expected, so a single Read is enough.
            com = New OleDbCommand(sqlstr8, Connection)
            Dim thirdleveldr2 = com.ExecuteReader()
            thirdleveldr2.Read()
            syntaxtblstr = thirdleveldr2.Item(1)
            ' Column 1 holds the matched full command text, which becomes the completed word, and
            ' column 0 holds the index the next level filters on.
            CommandWords(2) = thirdleveldr2.Item(1)
            tblind(2) = thirdleveldr2.Item(0)


            ' Here cmdlvl 2 or more with Item(7) True goes down a level, and cmdlvl 1 shows this
            ' row's command text as the completion. cmdlvl 0, or Item(7) False with cmdlvl 2 or
            ' more, leaves cmd_left unchanged.
            If thirdleveldr2.Item(7) = True And cmdlvl >= 2 Then

                check_commandin_fourthlevel(cmdtypedsplit(3), cmdlvl)


            ElseIf thirdleveldr2.Item(7) = True And cmdlvl >= 1 Then
                cmd_left = syntaxtblstr

            ElseIf thirdleveldr2.Item(7) = False And cmdlvl = 1 Then
                cmd_left = syntaxtblstr


            End If

            thirdleveldr2.Close()
        End If

skipresettind:

        ' Every path except the ambiguous one ends here with rval back at 0.
        rval = 0
    End Sub 'command completion third level 

    ''' <summary>
    ''' Same procedure as the third level, one position deeper: the candidates come from
    ''' tblsublabcmds3, every cmdlvl threshold is one higher, and a matched "end_cmd" row completes
    ''' to an empty string.
    ''' </summary>
    Private Sub check_commandin_fourthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim secondleveltype As String = cmdtyped
        Dim wildcard As String = "<%"
        Dim syntaxtblstr As String
        Dim com As OleDbCommand
        cmdtyped = Replace(cmdtyped, "'", "''")
        cmdtyped = cmdtyped + "%"
        ' The chain now also requires the third word's index tblind(2), so the third level must
        ' have set it before calling here.
        Dim sqlstr9 As String = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & cmdtyped & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "))) order by tblsublabcmds3.command"

        Dim syn_count As Integer = 0
        com = New OleDbCommand(sqlstr9, Connection)
        Dim dr6 = com.ExecuteReader
        While dr6.Read() = True
            syn_count = syn_count + 1
        End While
        dr6.Close()

        If syn_count = 0 Then
            cmd_left = ""
            com = New OleDbCommand("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & wildcard & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) order by tblsublabcmds3.command", Connection)

            Dim dr7 = com.ExecuteReader

            While dr7.Read = True
                syntaxtblstr = dr7.Item(1)

                Dim cmdtypedtodb As Object = secondleveltype
                rval = 0
                ' As on the level above, this is overwritten per candidate, so it ends on the
                ' accepted or the last examined placeholder row.
                tblind(3) = dr7.Item(0)
                Dim blnr As Boolean = syntaxtblecheck(syntaxtblstr, cmdtypedtodb)

                If blnr = True Then
                    If dr7.Item(7) = True And cmdlvl >= 3 Then

                        ' With cmdlvl 3, this call examines the fifth typed word,
                        ' cmdtypedsplit(4).
                        check_commandin_fifthlevel(cmdtypedsplit(4), cmdlvl)

                    End If
                    GoTo skipthislevel
                End If

            End While
skipthislevel:
            dr7.Close()

            GoTo skipresettind
        ElseIf syn_count >= 2 Then
            ' The message is stored as is, and the rest of the line is not examined.
            cmd_left = "Ambigiuos Command"
            Exit Sub

        ElseIf syn_count = 1 Then

            com = New OleDbCommand(sqlstr9, Connection)
            Dim dr5 = com.ExecuteReader()
            dr5.Read()

            syntaxtblstr = dr5.Item(1)
            CommandWords(3) = dr5.Item(1)
            tblind(3) = dr5.Item(0)


            ' Example with cmdlvl 3: the third level descends because 3 is at least 2, then this
            ' level descends because 3 is at least 3. The fifth level's unique match then fails
            ' its ">= 4" test and takes its ">= 3" branch, so cmd_left comes from the fifth word.
            If dr5.Item(7) = True And cmdlvl >= 3 Then

                check_commandin_fifthlevel(cmdtypedsplit(4), cmdlvl)

            ElseIf dr5.Item(7) = True And cmdlvl >= 2 Then

                ' "end_cmd" is treated as a terminator row: it completes to nothing rather than
                ' being shown as a word.
                If syntaxtblstr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = syntaxtblstr
                End If

            ElseIf dr5.Item(7) = False And cmdlvl = 2 Then

                If syntaxtblstr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = syntaxtblstr
                End If
            End If

            dr5.Close()
        End If

skipresettind:
        rval = 0
    End Sub

    'command completion fifth level 
    Private Sub check_commandin_fifthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        ' Fifth word: candidates come from tblsublabcmds4, and their parents must match tblind(3)
        ' down to tblind(0) and the device.
        Dim secondleveltyped As String = cmdtyped
        Dim wildcard As String = "<%"
        Dim syntaxtblstr As String
        cmdtyped = Replace(cmdtyped, "'", "''")
        cmdtyped = cmdtyped + "%"
        Dim com As OleDbCommand

        'Check Syntaxtbl to see if the command is there

        Dim syn_count As Integer = 0

        ' Five nested subqueries, one per earlier level plus the device filter. Any tblind entry
        ' left stale by an earlier no-match pass narrows this result to rows under that stale
        ' index.
        Dim thfth_lvl As String = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & cmdtyped & "' and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command"
        com = New OleDbCommand(thfth_lvl, Connection)
        Dim dr8 = com.ExecuteReader
        While dr8.Read() = True
            syn_count = syn_count + 1
        End While
        dr8.Close()

        If syn_count = 0 Then
            cmd_left = ""
            com = New OleDbCommand("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & wildcard & "' and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command ", Connection)

            Dim dr9 = com.ExecuteReader
            While dr9.Read = True
                syntaxtblstr = dr9.Item(1)
                Dim cmdtypedtodb As Object = secondleveltyped
                rval = 0
                ' The sixth level filters on this value, so whichever placeholder row the loop
                ' stops on decides the sixth level's candidates.
                tblind(4) = dr9.Item(0)

                Dim blnr As Boolean = syntaxtblecheck(syntaxtblstr, cmdtypedtodb)

                If blnr = True Then

                    ' Descent needs cmdlvl of at least 4, so the sixth word is only examined when
                    ' the caller's level reaches that far.
                    If dr9.Item(7) = True And cmdlvl >= 4 Then

                        check_commandin_sixthlevel(cmdtypedsplit(5), cmdlvl)
                    End If
                    GoTo skipthislevel
                End If
            End While
skipthislevel:
            dr9.Close()
            GoTo skipresettind


        ElseIf syn_count >= 2 Then
            ' Same ambiguity handling as the shallower levels: the method exits without resetting
            ' rval.
            cmd_left = "Ambigiuos Command"
            Exit Sub


        ElseIf syn_count = 1 Then
            com = New OleDbCommand(thfth_lvl, Connection)
            Dim dr7 = com.ExecuteReader()
            dr7.Read()
            syntaxtblstr = dr7.Item(1)

            CommandWords(4) = dr7.Item(1)
            tblind(4) = dr7.Item(0)
            ' Item(7) True with cmdlvl 3 and Item(7) False with cmdlvl 3 both show the completion,
            ' while a False flag with cmdlvl above 3 leaves cmd_left untouched.
            If dr7.Item(7) = True And cmdlvl >= 4 Then

                check_commandin_sixthlevel(cmdtypedsplit(5), cmdlvl)
            ElseIf dr7.Item(7) = True And cmdlvl >= 3 Then

                If syntaxtblstr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = syntaxtblstr
                End If

            ElseIf dr7.Item(7) = False And cmdlvl = 3 Then

                If syntaxtblstr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = syntaxtblstr
                End If
            End If

            dr7.Close()
        End If
skipresettind:

        rval = 0
    End Sub

    'command completion sixth level 
    Private Sub check_commandin_sixthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        ' Sixth word: candidates come from tblsublabcmds5, and the parent chain now includes
        ' tblind(4).
        Dim secondleveltyped As String = cmdtyped
        Dim wildcard As String = "<%"
        Dim syntaxtblstr As String
        cmdtyped = Replace(cmdtyped, "'", "''")
        cmdtyped = cmdtyped + "%"
        Dim com As OleDbCommand

        'Check Syntaxtbl to see if the command is there

        Dim syn_count As Integer = 0

        ' Unlike the shallower levels, this query has no ORDER BY. That makes no difference to the
        ' count, but the fallback below tries placeholder rows in provider order.
        Dim thfth_lvl As String = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & cmdtyped & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
        com = New OleDbCommand(thfth_lvl, Connection)
        Dim dr8 = com.ExecuteReader
        While dr8.Read() = True
            syn_count = syn_count + 1
        End While
        dr8.Close()

        If syn_count = 0 Then
            cmd_left = ""
            ' The fallback uses the same chain but selects "<"-prefixed rows of tblsublabcmds5.
            com = New OleDbCommand("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & wildcard & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) ", Connection)

            Dim dr9 = com.ExecuteReader
            While dr9.Read = True
                syntaxtblstr = dr9.Item(1)
                Dim cmdtypedtodb As Object = secondleveltyped
                rval = 0
                tblind(5) = dr9.Item(0)

                Dim blnr As Boolean = syntaxtblecheck(syntaxtblstr, cmdtypedtodb)

                If blnr = True Then

                    If dr9.Item(7) = True And cmdlvl >= 5 Then

                        ' Requires cmdlvl of at least 5 and passes the seventh typed word,
                        ' cmdtypedsplit(6).
                        check_commandin_seventhlevel(cmdtypedsplit(6), cmdlvl)
                    End If
                    GoTo skipthislevel
                End If
            End While
skipthislevel:
            dr9.Close()
            GoTo skipresettind


        ElseIf syn_count >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub


        ElseIf syn_count = 1 Then
            com = New OleDbCommand(thfth_lvl, Connection)
            Dim dr7 = com.ExecuteReader()
            dr7.Read()
            syntaxtblstr = dr7.Item(1)
            tblind(5) = dr7.Item(0)
            CommandWords(5) = dr7.Item(1)
            ' The thresholds are cmdlvl 5 or more to descend and exactly 4 to complete, one higher
            ' than the fifth level's.
            If dr7.Item(7) = True And cmdlvl >= 5 Then

                check_commandin_seventhlevel(cmdtypedsplit(6), cmdlvl)

            ElseIf dr7.Item(7) = True And cmdlvl >= 4 Then

                If syntaxtblstr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = syntaxtblstr
                End If

            ElseIf dr7.Item(7) = False And cmdlvl = 4 Then

                If syntaxtblstr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = syntaxtblstr
                End If
            End If

            dr7.Close()
        End If

skipresettind:

        rval = 0
    End Sub

    ''' <summary>
    ''' The seventh word is matched against tblsublabcmds6 using the whole chain tblind(5) down to
    ''' tblind(0). This is the deepest level that assigns CommandWords here, at index 6.
    ''' </summary>
    Private Sub check_commandin_seventhlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim secondleveltyped As String = cmdtyped
        Dim wildcard As String = "<%"
        Dim syntaxtblstr As String
        cmdtyped = Replace(cmdtyped, "'", "''")
        cmdtyped = cmdtyped + "%"
        Dim com As OleDbCommand

        'Check Syntaxtbl to see if the command is there

        Dim syn_count As Integer = 0

        ' The SQL text is built in two concatenated pieces, and together they close six nested
        ' subqueries.
        Dim thfth_lvl As String = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & cmdtyped & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' "
        ' The leading space is needed because the first piece ends right after the tblind(4)
        ' literal.
        thfth_lvl = thfth_lvl + " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) "

        com = New OleDbCommand(thfth_lvl, Connection)
        Dim dr8 = com.ExecuteReader
        While dr8.Read() = True
            syn_count = syn_count + 1
        End While
        dr8.Close()

        If syn_count = 0 Then
            cmd_left = ""
            com = New OleDbCommand("SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & wildcard & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) ", Connection)
            Dim dr9 = com.ExecuteReader
            While dr9.Read = True
                syntaxtblstr = dr9.Item(1)
                Dim cmdtypedtodb As Object = secondleveltyped


                rval = 0
                ' tblind(6) becomes the parent index that the eighth-level lookup is expected to
                ' filter on.
                tblind(6) = dr9.Item(0)

                Dim blnr As Boolean = syntaxtblecheck(syntaxtblstr, cmdtypedtodb)
                If blnr = True Then

                    If dr9.Item(7) = True And cmdlvl >= 6 Then

                        ' The eighth word, cmdtypedsplit(7), is examined only when cmdlvl is at
                        ' least 6 and the row's Item(7) flag allows continuation.
                        check_commandin_eigthlevel(cmdtypedsplit(7), cmdlvl)

                    End If
                    GoTo skipthislevel
                End If
            End While

skipthislevel:
            dr9.Close()
            GoTo skipresettind


        ElseIf syn_count >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub

        ElseIf syn_count = 1 Then
            com = New OleDbCommand(thfth_lvl, Connection)
            Dim dr7 = com.ExecuteReader()
            dr7.Read()
            syntaxtblstr = dr7.Item(1)
            tblind(6) = dr7.Item(0)
            CommandWords(6) = dr7.Item(1)

            ' A unique match descends when cmdlvl is 6 or more. Otherwise it completes to this
            ' row's text only for cmdlvl 5, or for cmdlvl 5 and above when Item(7) is True.
            If dr7.Item(7) = True And cmdlvl >= 6 Then
                check_commandin_eigthlevel(cmdtypedsplit(7), cmdlvl)

            ElseIf dr7.Item(7) = True And cmdlvl >= 5 Then
                If syntaxtblstr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = syntaxtblstr
                End If

            ElseIf dr7.Item(7) = False And cmdlvl = 5 Then
                If syntaxtblstr = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = syntaxtblstr
                End If
            End If
            dr7.Close()
        End If

skipresettind:

        ' rval is reset as the last step so that the next command check starts from 0.
        rval = 0
    End Sub


End Module
