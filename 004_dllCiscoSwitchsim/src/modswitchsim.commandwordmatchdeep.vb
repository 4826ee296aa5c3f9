' Resolves the sixth through ninth words of a typed command against a chain of command tables, one
' table per word depth, where each row is tied to its parent row by ref. Each level counts rows
' whose command starts with the typed word, under the parent rows already recorded in tblind, and
' then branches. Two or more matches set cmd_left to the ambiguity message and stop. One match
' records the row in tblind and CommandWords. No match falls back to rows whose command begins
' with "<" and tests the word with syntaxtblecheck. A level descends to the next routine, passing
' the following element of cmdtypedsplit, when column 7 of the chosen row is True and cmdlvl is
' high enough, so the shared tblind entries, dev_used_ind and an open Connection must already be
' in place before a routine runs.
Imports System.Data.OleDb
Partial Module modswitchsim
    ''' <summary>
    ''' Reads tblind(0) through tblind(4) and writes tblind(5), CommandWords(5) and cmd_left;
    ''' cmd_left is left unchanged when a single match meets none of the three conditions further
    ''' down.
    ''' </summary>
    Private Sub check_commandin_sixthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        '----------------------------------------------------------------------------------------------------
        ' This routine checks if the "command" is within the command database for the Cisco switch. In this case
        ' the sixth level. Zero matches is not found, 1 = found, 2 or more = Ambiguos.
        '----------------------------------------------------------------------------------------------------
        Dim cmdtyped2, parnt_command, error_msg As String
        Dim object2test As Object
        Dim cmdvar As Integer
        ' The bare word is kept for syntaxtblecheck, because cmdtyped gets a trailing wildcard
        ' next.
        cmdtyped2 = cmdtyped
        error_msg = "<%"
        ' The trailing % turns LIKE into a prefix test, so an abbreviation such as "sh" becomes
        ' "sh%" and matches every command starting with those letters; that prefix matching is why
        ' a count of two or more means ambiguous.
        cmdtyped += "%"
        cmdvar = 0
        Dim scomr6val1 As OleDb.OleDbDataReader
        Dim scomr6val2 As OleDb.OleDbDataReader
        ' Each nested subquery narrows to the children of the single row chosen at the level
        ' above: tblsublabcmds5.ref must be a tblsublabcmds4.tbl_index equal to tblind(4), and so
        ' on back to the root table whose ref equals dev_used_ind. Only the typed word goes
        ' through the ? placeholder; the tblind values and dev_used_ind are spliced into the text,
        ' dev_used_ind without quotes.
        Dim cmdtol6 As String = ("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command" & " like ? and ref in" & _
            "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index" & " like '" & tblind(4) & "' " & _
            " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index" & " like '" & _
            tblind(3) & "'" & " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & _
            "'" & " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" & " like '" & tblind(1) & "'" & _
            " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & _
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " " & " ))))) ")
        Dim cmdvar1 As New OleDb.OleDbCommand(cmdtol6, Connection)
        ' OleDb binds ? placeholders by position, not by name, so "@command" is only a label; the
        ' single ? here receives the padded word.
        cmdvar1.Parameters.AddWithValue("@command", cmdtyped)
        scomr6val1 = cmdvar1.ExecuteReader()
        ' Rows are only counted here; the reader is then closed, so the single-match branch must
        ' run the query again to read the row.
        While scomr6val1.Read()
            cmdvar += 1
        End While
        scomr6val1.Close()
        If (cmdvar = 0) Then    ' Not Found.
            ' Cleared first so a failed lookup leaves no earlier result behind unless a deeper
            ' call below sets one.
            cmd_left = ""
            ' Same parent chain as the first query, but the command filter is the fixed pattern
            ' "<%", which selects every child row whose command text begins with "<" rather than
            ' rows matching the typed word.
            Dim cmdtol7 As String = ("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command" & " like '" & error_msg & _
                "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index" & _
                " like '" & tblind(4) & "' " & _
                " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index" & " like '" & tblind(3) & "'" & _
                " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "'" & _
                " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" & " like '" & tblind(1) & "'" & _
                " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & _
                tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " " & " ))))) ")
            Dim cmdvar10 As New OleDb.OleDbCommand(cmdtol7, Connection)
            scomr6val2 = cmdvar10.ExecuteReader()
            ' Rows are tried in reader order and the loop stops at the first one syntaxtblecheck
            ' accepts, so when several "<" rows could accept the word the earliest one returned
            ' wins.
            While scomr6val2.Read()
                parnt_command = scomr6val2(1)
                object2test = cmdtyped2
                rval = 0
                ' tblind(5) is written before the test for every row read, so after the loop it
                ' holds the accepted row, or the last row read when none was accepted; with no
                ' rows at all it keeps its earlier value.
                tblind(5) = scomr6val2(0)
                ' object2test is the bare word, not the "%"-suffixed one used in the LIKE query;
                ' rval is zeroed before each call.
                If (syntaxtblecheck(parnt_command, object2test)) Then
                    ' Descends only when the accepted row's column 7 is True and cmdlvl is at
                    ' least 5; otherwise the loop ends with cmd_left still empty.
                    If (scomr6val2(7) = True And cmdlvl >= 5) Then
                        check_commandin_seventhlevel(cmdtypedsplit(6), cmdlvl)
                        Exit While
                    End If
                    Exit While

                End If
            End While
            scomr6val2.Close()
        ElseIf (cmdvar >= 2) Then
            ' Exits at once without resetting rval and without recording anything in tblind(5) or
            ' CommandWords(5). Example: if "s%" matches two child rows, cmdvar is 2 and this
            ' message becomes the result.
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf (cmdvar = 1) Then
            ' Re-executes the identical query and parameter, since the counting reader was
            ' consumed and closed; only the first row is read, which is the one row the count
            ' found.
            Dim cmdtoi5 As New OleDb.OleDbCommand(cmdtol6, Connection)
            cmdtoi5.Parameters.AddWithValue("@command", cmdtyped)
            scomr6val1 = cmdtoi5.ExecuteReader()
            scomr6val1.Read()
            parnt_command = scomr6val1(1)
            tblind(5) = scomr6val1(0)
            ' Column 1 is the full command text from the table, so an abbreviated word is stored
            ' here in its complete form.
            CommandWords(5) = scomr6val1(1)
            ' Column 7 True with cmdlvl 5 or more sends the next typed word, cmdtypedsplit(6), to
            ' the seventh level and leaves cmd_left to that call.
            If (scomr6val1(7) = True And cmdlvl >= 5) Then
                check_commandin_seventhlevel(cmdtypedsplit(6), cmdlvl)


            ElseIf (scomr6val1(7) = True And cmdlvl >= 4) Then
                If (parnt_command = "end_cmd") Then
                    cmd_left = ""
                Else
                    cmd_left = parnt_command
                End If
            ElseIf (scomr6val1(7) = False And cmdlvl = 4) Then
                If (parnt_command = "end_cmd") Then
                    cmd_left = ""
                Else

                    cmd_left = parnt_command
                End If
            End If
            scomr6val1.Close()
        End If
        ' Clears rval on the found and not-found paths after any deeper calls have returned; the
        ' ambiguous path has already exited.
        rval = 0
    End Sub
    ''' <summary>
    ''' Works like the sixth-level routine one table deeper: it queries tblsublabcmds6 under the
    ''' chain fixed by tblind(0) through tblind(5), and writes tblind(6), CommandWords(6) and
    ''' cmd_left.
    ''' </summary>
    Private Sub check_commandin_seventhlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        '----------------------------------------------------------------------------------------------------
        ' This routine checks if the "command" is within the command database for the Cisco switch. In this case
        ' the seventh level. Zero matches is not found, 1 = found, 2 or more = Ambiguos.
        '----------------------------------------------------------------------------------------------------
        Dim cmdtyped2, parnt_command, error_msg As String
        Dim object2test As Object
        Dim cmdvar As Integer
        cmdtyped2 = cmdtyped
        error_msg = "<%"
        ' The "%" suffix makes this a prefix match, while cmdtyped2 keeps the bare word for
        ' syntaxtblecheck.
        cmdtyped += "%"
        cmdvar = 0
        Dim scomr7val1 As OleDb.OleDbDataReader
        Dim scomr7val2 As OleDb.OleDbDataReader
        ' Adds tblind(5) as the innermost parent filter, so this query depends on the sixth level
        ' having stored a row index there first; six closing parentheses match the six nested
        ' subqueries.
        Dim cmdtol7 As String = ("SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command" & " like ? and ref in" & _
            "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index" & " like '" & tblind(5) & "'" & _
            " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index" & " like '" & tblind(4) & "' " & _
            " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index" & " like '" & _
            tblind(3) & "'" & " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & _
            "'" & " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" & " like '" & tblind(1) & "'" & _
            " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & _
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " " & " )))))) ")
        Dim cmdvar1 As New OleDb.OleDbCommand(cmdtol7, Connection)
        cmdvar1.Parameters.AddWithValue("@command", cmdtyped)
        scomr7val1 = cmdvar1.ExecuteReader()
        While scomr7val1.Read()
            cmdvar += 1
        End While
        scomr7val1.Close()
        If (cmdvar = 0) Then    ' Not Found.
            cmd_left = ""
            ' Fallback to child rows whose command begins with "<", under the same parent chain as
            ' the prefix query.
            Dim cmdtol8 As String = ("SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command" & " like '" & error_msg & _
                "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index" & " like '" & tblind(5) & "'" & _
                " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index" & " like '" & tblind(4) & "' " & _
                " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index" & " like '" & tblind(3) & "'" & _
                " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "'" & _
                " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" & " like '" & tblind(1) & "'" & _
                " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & _
                tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " " & " )))))) ")
            Dim cmdvar10 As New OleDb.OleDbCommand(cmdtol8, Connection)
            scomr7val2 = cmdvar10.ExecuteReader()
            While scomr7val2.Read()
                parnt_command = scomr7val2(1)
                object2test = cmdtyped2
                rval = 0
                ' Written per row before testing, so tblind(6) ends as the accepted row or the
                ' last row tried.
                tblind(6) = scomr7val2(0)
                If (syntaxtblecheck(parnt_command, object2test)) Then
                    ' cmdlvl of at least 6 with column 7 True continues to the eighth level with
                    ' cmdtypedsplit(7).
                    If (scomr7val2(7) = True And cmdlvl >= 6) Then
                        check_commandin_eigthlevel(cmdtypedsplit(7), cmdlvl)
                        Exit While
                    End If

                    Exit While

                End If
            End While
            scomr7val2.Close()

        ElseIf (cmdvar >= 2) Then
            ' Two or more prefix matches stop the descent here; tblind(6) and CommandWords(6) keep
            ' whatever values they had before.
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf (cmdvar = 1) Then
            ' A second execution of the same query reads the single matching row after the
            ' counting pass closed its reader.
            Dim cmdtoi6 As New OleDb.OleDbCommand(cmdtol7, Connection)
            cmdtoi6.Parameters.AddWithValue("@command", cmdtyped)
            scomr7val1 = cmdtoi6.ExecuteReader()
            scomr7val1.Read()
            parnt_command = scomr7val1(1)
            tblind(6) = scomr7val1(0)
            CommandWords(6) = scomr7val1(1)
            ' The threshold is 6 here, one above the sixth-level routine's 5, so each level's test
            ' moves up by one along with its array index.
            If (scomr7val1(7) = True And cmdlvl >= 6) Then
                check_commandin_eigthlevel(cmdtypedsplit(7), cmdlvl)


            ElseIf (scomr7val1(7) = True And cmdlvl >= 5) Then
                If (parnt_command = "end_cmd") Then
                    cmd_left = ""
                Else
                    cmd_left = parnt_command
                End If
            ElseIf (scomr7val1(7) = False And cmdlvl = 5) Then
                If (parnt_command = "end_cmd") Then
                    cmd_left = ""
                Else

                    cmd_left = parnt_command
                End If
            End If
            scomr7val1.Close()
        End If
        ' rval is cleared on exit except on the ambiguous path.
        rval = 0
    End Sub
    ''' <summary>
    ''' Eighth-level step: queries tblsublabcmds7 beneath the rows fixed in tblind(0) to tblind(6)
    ''' and records the result in tblind(7) and CommandWords(7).
    ''' </summary>
    Private Sub check_commandin_eigthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        '----------------------------------------------------------------------------------------------------
        ' This routine checks if the "command" is within the command database for the Cisco switch. In this case
        ' the eigth level. Zero matches is not found, 1 = found, 2 or more = Ambiguos.
        '----------------------------------------------------------------------------------------------------
        Dim cmdtyped2, parnt_command, error_msg As String
        Dim object2test As Object
        Dim cmdvar As Integer
        cmdtyped2 = cmdtyped
        error_msg = "<%"
        cmdtyped += "%"
        cmdvar = 0
        Dim scomr8val1 As OleDb.OleDbDataReader
        Dim scomr8val2 As OleDb.OleDbDataReader
        ' Seven nested subqueries, one per earlier level; only the typed word is a bound
        ' parameter.
        Dim cmdtol8 As String = ("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command" & " like ? and ref in" & _
            "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index" & " like '" & tblind(6) & "'" & _
            " and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index" & " like '" & tblind(5) & "'" & _
            " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index" & " like '" & tblind(4) & "' " & _
            " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index" & " like '" & _
            tblind(3) & "'" & " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & _
            "'" & " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" & " like '" & tblind(1) & "'" & _
            " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & _
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " " & "))))))) ")
        Dim cmdvar1 As New OleDb.OleDbCommand(cmdtol8, Connection)
        cmdvar1.Parameters.AddWithValue("@command", cmdtyped)
        scomr8val1 = cmdvar1.ExecuteReader()
        While scomr8val1.Read()
            cmdvar += 1
        End While
        scomr8val1.Close()
        If (cmdvar = 0) Then    ' Not Found.
            cmd_left = ""
            ' "<%" pulls the child rows whose command starts with "<"; each is then checked
            ' against the bare typed word.
            Dim cmdtol9 As String = ("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command" & " like '" & error_msg & _
                "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index" & " like '" & tblind(6) & "'" & _
                " and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index" & " like '" & tblind(5) & "'" & _
                " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index" & " like '" & tblind(4) & "' " & _
                " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index" & " like '" & tblind(3) & "'" & _
                " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "'" & _
                " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" & " like '" & tblind(1) & "'" & _
                " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & _
                tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " " & "))))))) ")
            Dim cmdvar10 As New OleDb.OleDbCommand(cmdtol9, Connection)
            scomr8val2 = cmdvar10.ExecuteReader()
            While scomr8val2.Read()
                parnt_command = scomr8val2(1)
                object2test = cmdtyped2
                rval = 0
                tblind(7) = scomr8val2(0)
                If (syntaxtblecheck(parnt_command, object2test)) Then
                    ' Example: with cmdlvl 7 and column 7 True on the accepted row,
                    ' cmdtypedsplit(8) goes to the ninth level; with cmdlvl 6 the loop ends here
                    ' and cmd_left stays empty.
                    If (scomr8val2(7) = True And cmdlvl >= 7) Then
                        check_commandin_ninthlevel(cmdtypedsplit(8), cmdlvl)
                        Exit While
                    End If
                    Exit While

                End If
            End While
            scomr8val2.Close()
        ElseIf (cmdvar >= 2) Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf (cmdvar = 1) Then
            ' Re-runs cmdtol8 because the count loop already drained and closed its reader.
            Dim cmdtoi8 As New OleDb.OleDbCommand(cmdtol8, Connection)
            cmdtoi8.Parameters.AddWithValue("@command", cmdtyped)
            scomr8val1 = cmdtoi8.ExecuteReader()
            scomr8val1.Read()
            parnt_command = scomr8val1(1)
            CommandWords(7) = scomr8val1(1)
            tblind(7) = scomr8val1(0)
            ' Descends for cmdlvl 7 or more; tblind(7) is already stored, so the ninth level can
            ' build its parent chain from it.
            If (scomr8val1(7) = True And cmdlvl >= 7) Then
                check_commandin_ninthlevel(cmdtypedsplit(8), cmdlvl)


            ElseIf (scomr8val1(7) = True And cmdlvl >= 6) Then
                If (parnt_command = "end_cmd") Then
                    cmd_left = ""
                Else
                    cmd_left = parnt_command
                End If
            ElseIf (scomr8val1(7) = False And cmdlvl = 6) Then
                If (parnt_command = "end_cmd") Then
                    cmd_left = ""
                Else

                    cmd_left = parnt_command
                End If
            End If
            scomr8val1.Close()
        End If
        rval = 0
    End Sub
    ''' <summary>
    ''' Ninth-level step: matches against tblsublabcmds8 under tblind(0) to tblind(7), stores into
    ''' index 8 of tblind and CommandWords, and can hand cmdtypedsplit(9) to the tenth-level
    ''' routine.
    ''' </summary>
    Private Sub check_commandin_ninthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        '----------------------------------------------------------------------------------------------------
        ' This routine checks if the "command" is within the command database for the Cisco switch. In this case
        ' the ninth level. Zero matches is not found, 1 = found, 2 or more = Ambiguos.
        '----------------------------------------------------------------------------------------------------
        Dim cmdtyped2, parnt_command, error_msg As String
        Dim object2test As Object
        Dim cmdvar As Integer
        cmdtyped2 = cmdtyped
        error_msg = "<%"
        cmdtyped += "%"
        cmdvar = 0
        Dim scomr9val1 As OleDb.OleDbDataReader
        Dim scomr9val2 As OleDb.OleDbDataReader
        ' Eight nested subqueries; a word that exists only under a different parent chain is not
        ' counted, since each level is tied to the single index stored above it.
        Dim cmdtol9 As String = ("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command" & " like ? and ref in" & _
            "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index" & " like '" & tblind(7) & "'" & _
            " and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index" & " like '" & tblind(6) & "'" & _
            " and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index" & " like '" & tblind(5) & "'" & _
            " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index" & " like '" & tblind(4) & "' " & _
            " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index" & " like '" & _
            tblind(3) & "'" & " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & _
            "'" & " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" & " like '" & tblind(1) & "'" & _
            " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & _
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " " & ")))))))) ")
        Dim cmdvar1 As New OleDb.OleDbCommand(cmdtol9, Connection)
        cmdvar1.Parameters.AddWithValue("@command", cmdtyped)
        scomr9val1 = cmdvar1.ExecuteReader()
        While scomr9val1.Read()
            cmdvar += 1
        End While
        scomr9val1.Close()
        If (cmdvar = 0) Then    ' Not Found.
            cmd_left = ""
            ' Fallback query for "<"-prefixed rows under the same eight-level chain, with no bound
            ' parameter.
            Dim cmdto20 As String = ("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command" & " like '" & error_msg & _
                "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index" & " like '" & tblind(7) & "'" & _
                " and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index" & " like '" & tblind(6) & "'" & _
                " and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index" & " like '" & tblind(5) & "'" & _
                " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index" & " like '" & tblind(4) & "' " & _
                " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index" & " like '" & tblind(3) & "'" & _
                " and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & " like '" & tblind(2) & "'" & _
                " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index" & " like '" & tblind(1) & "'" & _
                " and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & _
                tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " " & ")))))))) ")
            Dim cmdvar20 As New OleDb.OleDbCommand(cmdto20, Connection)
            scomr9val2 = cmdvar20.ExecuteReader()
            While scomr9val2.Read()
                parnt_command = scomr9val2(1)
                object2test = cmdtyped2
                rval = 0
                tblind(8) = scomr9val2(0)
                If (syntaxtblecheck(parnt_command, object2test)) Then
                    If (scomr9val2(7) = True And cmdlvl >= 8) Then
                        ' Continues to the tenth level only for cmdlvl 8 or more with column 7
                        ' True; otherwise the first accepted row just ends the loop.
                        check_commandin_tenthlevel(cmdtypedsplit(9), cmdlvl)
                        Exit While
                    End If
                    Exit While

                End If
            End While
            scomr9val2.Close()
        ElseIf (cmdvar >= 2) Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf (cmdvar = 1) Then
            Dim cmdtoi9 As New OleDb.OleDbCommand(cmdtol9, Connection)
            cmdtoi9.Parameters.AddWithValue("@command", cmdtyped)
            scomr9val1 = cmdtoi9.ExecuteReader()
            scomr9val1.Read()
            parnt_command = scomr9val1(1)
            CommandWords(8) = scomr9val1(1)
            tblind(8) = scomr9val1(0)
            If (scomr9val1(7) = True And cmdlvl >= 8) Then
                ' For a single match, cmdlvl 8 or more with column 7 True descends; the row's
                ' index is already in tblind(8) for the next query.
                check_commandin_tenthlevel(cmdtypedsplit(9), cmdlvl)


            ElseIf (scomr9val1(7) = True And cmdlvl >= 7) Then
                If (parnt_command = "end_cmd") Then
                    cmd_left = ""
                Else
                    cmd_left = parnt_command
                End If
            ElseIf (scomr9val1(7) = False And cmdlvl = 7) Then
                If (parnt_command = "end_cmd") Then
                    cmd_left = ""
                Else

                    cmd_left = parnt_command
                End If
            End If
            scomr9val1.Close()
        End If
        ' Final rval reset, after any tenth-level call has returned.
        rval = 0
    End Sub
End Module
