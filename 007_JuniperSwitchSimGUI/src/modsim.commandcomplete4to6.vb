' Resolves the fourth, fifth and sixth typed words of a command against the tables commands4 to
' commands7, where each row's ref holds the cmd_index of its parent row one table up. Each
' check_commandin_* routine counts rows whose command starts with the typed word under the parent
' chain already stored in cmdindex. A unique match is recorded in commands and cmdindex, and,
' depending on the row's nextlevel flag and cmd_typed_words, control moves to the next level down.
' With no keyword match, the matching anglebrac_* routine tries rows whose command begins with '<'
' through identfier_syntax_validate. The check_nextcommandin_* routines look at the following word
' and return a completed keyword or a status text; cmdindex(0) to cmdindex(2) must be filled
' before check_commandin_fourthlevel is called.
Imports System.Data.OleDb
Partial Module modsim

    ''' <summary>
    ''' Matches cmd_typed_split(3) against commands4 and sets cmd_status; it returns whatever the
    ''' deeper call produced, and returns Nothing when nothing deeper ran.
    ''' </summary>
    Private Function check_commandin_fourthlevel() As String

        Dim sql_command As String
        Dim ambiguos As Integer
        Dim result As String

        ' The nested IN subqueries admit only commands4 rows whose ref is cmdindex(2), whose
        ' parent's ref is cmdindex(1), and so on up to cmdindex(0), so the same word under a
        ' different parent is not counted.
        sql_command = "SELECT * From commands4 WHERE commands4.command like ?" & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))"
        Dim cmd As New OleDbCommand(sql_command, Connection)
        ' OleDb binds parameters by position to the single "?", so the name "@command" only labels
        ' it; appending "%" turns the typed word into a prefix match.
        cmd.Parameters.AddWithValue("@command", cmd_typed_split(3) & "%")
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        ambiguos = 0

        ' The rows are only counted here; the reader is forward-only, so the single-match case
        ' below has to run the query again to read the row.
        Do While rdr.Read()
            ambiguos = ambiguos + 1
        Loop
        rdr.Close()

        ' With no keyword prefix match, the typed word may still fill a '<...>' placeholder row,
        ' which anglebrac_checkfor_fourthlevel tries.
        If ambiguos = 0 Then
            cmd_status = "Command Not Found"
            result = anglebrac_checkfor_fourthlevel()

        ElseIf ambiguos >= 2 Then
            ' Two or more prefix matches only set cmd_status; result keeps its default Nothing.
            cmd_status = "Ambigiuos Command"
        ElseIf ambiguos = 1 Then
            cmd_status = "Command Not Found"
            ' A fresh command is needed because the first reader is closed, and the new command
            ' starts with no parameters, so the prefix parameter is added again.
            cmd = New OleDbCommand(sql_command, Connection)
            cmd.Parameters.AddWithValue("@command", cmd_typed_split(3) & "%")
            rdr = cmd.ExecuteReader
            rdr.Read()
            ' Recording the matched row fills slot 3 of commands and cmdindex, which the
            ' fifth-level queries read as their parent filter.
            commands(3) = rdr.Item("command")
            cmdindex(3) = rdr.Item("cmd_index")

            ' The first branch descends to resolve cmd_typed_split(4) when nextlevel is True and
            ' cmd_typed_words is 4 or more. With nextlevel False and 3 or more nothing runs, and
            ' with nextlevel True and exactly 3 only the next word is completed. For example,
            ' nextlevel True with cmd_typed_words = 2 matches no branch, and result stays Nothing.
            If rdr.Item("nextlevel") = True And cmd_typed_words >= 4 Then
                result = "Command Not Found"
                result = check_commandin_fifthlevel()
            ElseIf rdr.Item("nextlevel") = False And cmd_typed_words >= 3 Then

            ElseIf rdr.Item("nextlevel") = True And cmd_typed_words = 3 Then
                result = check_nextcommandin_fifthlevel()

            End If


            ' The reader is closed only after any deeper level has returned, so it stays open
            ' while those queries run on the same Connection.
            rdr.Close()

        End If
        Return result
    End Function

    ''' <summary>
    ''' Tries the placeholder rows of commands4 under the current parent chain and continues from
    ''' the first one that identfier_syntax_validate accepts for the fourth typed word.
    ''' </summary>
    Private Function anglebrac_checkfor_fourthlevel() As String

        Dim sql_command As String
        Dim check_value As String
        Dim orgi_value As String
        Dim result As String

        ' The literal '<%' selects every child row whose command starts with "<". The typed word
        ' is not part of this query; each candidate is checked in the loop instead.
        sql_command = "SELECT * From commands4 WHERE commands4.command like '<%'" &
                     " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                     " like '" & cmdindex(2) & "'" &
                      " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                      " like '" & cmdindex(1) & "'" &
                      " and ref in(select commands1.cmd_index from commands1" &
                      " where commands1.cmd_index like '" & cmdindex(0) & "')))"
        Dim cmd As New OleDbCommand(sql_command, Connection)

        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        Do While rdr.Read()
            check_value = rdr.Item("command")
            orgi_value = cmd_typed_split(3)

            ' Only a placeholder that accepts the typed word is used; rejected rows let the loop
            ' move on to the next candidate.
            If identfier_syntax_validate(check_value, orgi_value) Then

                If rdr.Item("nextlevel") = True And cmd_typed_words >= 4 Then
                    ' Column 0 is taken as the row's cmd_index, which the fifth-level queries use
                    ' as their parent filter. commands(3) is not set on this path.
                    cmdindex(3) = rdr.Item(0)
                    cmd_status = "Command Not Found"
                    result = check_commandin_fifthlevel()
                End If

                ' The second test repeats the branch layout of check_commandin_fourthlevel. Its
                ' third branch needs cmd_typed_words = 3, so it cannot fire after the first If,
                ' which needs 4 or more.
                If rdr.Item("nextlevel") = False And cmd_typed_words >= 3 Then
                ElseIf rdr.Item("nextlevel") = True And cmd_typed_words = 3 Then
                    cmdindex(3) = rdr.Item(0)
                    result = check_nextcommandin_fifthlevel()
                    ' Closing before the early return keeps the reader from staying open past this
                    ' function.
                    rdr.Close()
                    Return result
                End If


                ' Only the first accepted placeholder is used, even when several would accept the
                ' word.
                Exit Do


            End If


        Loop


        rdr.Close()

        Return result
    End Function

    ''' <summary>
    ''' Looks up cmd_typed_split(4) among the children of cmdindex(3) in commands5 and returns the
    ''' matched command text or a status string; it does not change commands, cmdindex or
    ''' cmd_status.
    ''' </summary>
    Private Function check_nextcommandin_fifthlevel() As String
        Dim sql_command As String
        Dim angle_bbracket As String

        Dim result As String

        angle_bbracket = "<%"

        ' The filter is the same as in check_commandin_fifthlevel, one table deeper than the
        ' fourth-level query, with the typed word as a positional prefix parameter.
        sql_command = "SELECT * From commands5 WHERE commands5.command like ?" &
                       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                       " like '" & cmdindex(3) & "'" &
                       " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                       " like '" & cmdindex(2) & "'" &
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                        " like '" & cmdindex(1) & "'" &
                        " and ref in(select commands1.cmd_index from commands1" &
                        " where commands1.cmd_index like '" & cmdindex(0) & "'))))"

        Dim cmd As New OleDbCommand(sql_command, Connection)
        cmd.Parameters.AddWithValue("@command", cmd_typed_split(4) & "%")
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        Dim ambiguos As Integer
        Dim check_value As String
        Dim orgi_value As String
        ambiguos = 0

        Do While rdr.Read()
            ambiguos = ambiguos + 1
        Loop

        rdr.Close()

        ' With no keyword match, result becomes "Identifier" only if some '<...>' child accepts
        ' the word; otherwise it stays "Command Not Found".
        If ambiguos = 0 Then
            result = "Command Not Found"
            cmd = New OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & angle_bbracket & "'" &
                       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                       " like '" & cmdindex(3) & "'" &
                       " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                       " like '" & cmdindex(2) & "'" &
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                        " like '" & cmdindex(1) & "'" &
                        " and ref in(select commands1.cmd_index from commands1" &
                        " where commands1.cmd_index like '" & cmdindex(0) & "'))))", Connection)
            rdr = cmd.ExecuteReader
            Do While rdr.Read()
                check_value = rdr.Item("command")
                orgi_value = cmd_typed_split(4)
                If identfier_syntax_validate(check_value, orgi_value) Then
                    result = "Identifier"
                    Exit Do
                End If
            Loop
            rdr.Close()

        ElseIf ambiguos >= 2 Then
            ' The status text is returned directly because this routine reports through its return
            ' value rather than through cmd_status.
            result = "Ambigiuos Command"
        ElseIf ambiguos = 1 Then
            cmd = New OleDbCommand(sql_command, Connection)
            cmd.Parameters.AddWithValue("@command", cmd_typed_split(4) & "%")
            rdr = cmd.ExecuteReader
            rdr.Read()
            result = "Command Not Found"
            ' The command text is returned unless the row is a leaf statement and cmd_edit is
            ' "edit". For example, leaf_stmt True with cmd_edit "edit" gives "Command Not Found",
            ' and leaf_stmt True with any other cmd_edit returns the keyword.
            If rdr.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then
                result = rdr.Item("command")
            End If

            rdr.Close()

        End If

        Return result
    End Function



    ''' <summary>
    ''' Fifth-level counterpart of check_commandin_fourthlevel. It reads cmd_typed_split(4), filters
    ''' on cmdindex(3) down to cmdindex(0), and fills slot 4 of commands and cmdindex.
    ''' </summary>
    Private Function check_commandin_fifthlevel() As String
        Dim sql_command As String
        Dim ambiguos As Integer
        Dim result As String

        sql_command = "SELECT * From commands5 WHERE commands5.command like ?" &
                       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                       " like '" & cmdindex(3) & "'" &
                       " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                       " like '" & cmdindex(2) & "'" &
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                        " like '" & cmdindex(1) & "'" &
                        " and ref in(select commands1.cmd_index from commands1" &
                        " where commands1.cmd_index like '" & cmdindex(0) & "'))))"

        Dim cmd As New OleDbCommand(sql_command, Connection)
        cmd.Parameters.AddWithValue("@command", cmd_typed_split(4) & "%")
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        ambiguos = 0

        Do While rdr.Read()
            ambiguos = ambiguos + 1
        Loop

        rdr.Close()
        ' Presetting result means the ambiguous branch and the do-nothing branches below return
        ' "Command Not Found" rather than Nothing.
        result = "Command Not Found"

        If ambiguos = 0 Then
            cmd_status = "Command Not Found"
            result = anglebrac_checkfor_fifthlevel()
        ElseIf ambiguos >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf ambiguos = 1 Then
            cmd = New OleDbCommand(sql_command, Connection)
            cmd.Parameters.AddWithValue("@command", cmd_typed_split(4) & "%")
            rdr = cmd.ExecuteReader
            rdr.Read()
            commands(4) = rdr.Item("command")
            cmdindex(4) = rdr.Item("cmd_index")

            ' The thresholds are one higher than at the fourth level. Five or more words with
            ' nextlevel True descend into commands6, and exactly 4 only completes
            ' cmd_typed_split(5) via check_nextcommandin_sixthlevel.
            If rdr.Item("nextlevel") = True And cmd_typed_words >= 5 Then
                result = "Command Not Found"
                result = check_commandin_sixthlevel()
            ElseIf rdr.Item("nextlevel") = False And cmd_typed_words >= 4 Then

            ElseIf rdr.Item("nextlevel") = True And cmd_typed_words = 4 Then
                result = check_nextcommandin_sixthlevel()
            End If

            rdr.Close()

        End If
        Return result
    End Function

    ''' <summary>
    ''' Placeholder fallback for the fifth word. Unlike the fourth-level version it has no early
    ''' return, so both branches fall through to Exit Do and the single Close below.
    ''' </summary>
    Private Function anglebrac_checkfor_fifthlevel() As String

        Dim sql_command As String
        Dim check_value As String
        Dim orgi_value As String
        Dim result As String

        ' The literal '<%' selects all placeholder children of cmdindex(3) within the full parent
        ' chain. Each candidate is then tested against the typed word in the loop.
        sql_command = "SELECT * From commands5 WHERE commands5.command like '<%'" &
                     " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                     " like '" & cmdindex(3) & "'" &
                     " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                     " like '" & cmdindex(2) & "'" &
                      " and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index" &
                      " like '" & cmdindex(1) & "'" &
                      " and ref in(select commands1.cmd_index from commands1" &
                      " where commands1.cmd_index like '" & cmdindex(0) & "'))))"


        Dim cmd As New OleDbCommand(sql_command, Connection)

        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        Do While rdr.Read()
            check_value = rdr.Item("command")
            orgi_value = cmd_typed_split(4)

            If identfier_syntax_validate(check_value, orgi_value) Then
                If rdr.Item("nextlevel") = True And cmd_typed_words >= 5 Then
                    ' Column 0 is stored as the resolved index so that the sixth-level queries can
                    ' use it as their parent.
                    cmdindex(4) = rdr.Item(0)
                    cmd_status = "Command Not Found"
                    result = check_commandin_sixthlevel()
                End If

                ' As at the fourth level, the third branch needs cmd_typed_words = 4 and cannot
                ' run after the first If, which needs 5 or more.
                If rdr.Item("nextlevel") = False And cmd_typed_words >= 4 Then
                ElseIf rdr.Item("nextlevel") = True And cmd_typed_words = 4 Then
                    cmdindex(4) = rdr.Item(0)
                    result = check_nextcommandin_sixthlevel()
                End If


                ' Stopping here means at most one placeholder row drives the descent.
                Exit Do

            End If


        Loop


        rdr.Close()

        ' When no placeholder is accepted, result is returned with its default Nothing.
        Return result
    End Function

    ''' <summary>
    ''' Completes cmd_typed_split(5) among the commands6 children of cmdindex(4), following the same
    ''' count, placeholder and leaf_stmt rules as check_nextcommandin_fifthlevel.
    ''' </summary>
    Private Function check_nextcommandin_sixthlevel() As String
        Dim sql_command As String
        Dim angle_bbracket As String

        Dim result As String

        angle_bbracket = "<%"

        ' Five nested IN levels tie the candidate row to the whole resolved path, from cmdindex(4)
        ' back to cmdindex(0).
        sql_command = "SELECT * From commands6 WHERE commands6.command like ?" &
                       " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
                       " like '" & cmdindex(4) & "' " &
                       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                       " like '" & cmdindex(3) & "'" &
                       " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                       " like '" & cmdindex(2) & "'" &
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                        " like '" & cmdindex(1) & "'" &
                        " and ref in(select commands1.cmd_index from commands1" &
                        " where commands1.cmd_index like '" & cmdindex(0) & "')))))"

        Dim cmd As New OleDbCommand(sql_command, Connection)
        cmd.Parameters.AddWithValue("@command", cmd_typed_split(5) & "%")
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        Dim ambiguos As Integer
        Dim check_value As String
        Dim orgi_value As String

        ambiguos = 0

        Do While rdr.Read()
            ambiguos = ambiguos + 1
        Loop
        rdr.Close()
        ' With zero keyword matches, the placeholder query runs and the first accepted placeholder
        ' yields "Identifier".
        If ambiguos = 0 Then
            result = "Command Not Found"
            cmd = New OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & angle_bbracket & "'" &
                       " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
                       " like '" & cmdindex(4) & "' " &
                       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                       " like '" & cmdindex(3) & "'" &
                       " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                       " like '" & cmdindex(2) & "'" &
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                        " like '" & cmdindex(1) & "'" &
                        " and ref in(select commands1.cmd_index from commands1" &
                        " where commands1.cmd_index like '" & cmdindex(0) & "')))))", Connection)
            rdr = cmd.ExecuteReader
            Do While rdr.Read()
                check_value = rdr.Item("command")
                orgi_value = cmd_typed_split(5)
                If identfier_syntax_validate(check_value, orgi_value) Then
                    result = "Identifier"
                    Exit Do
                End If
            Loop
            rdr.Close()


        ElseIf ambiguos >= 2 Then
            result = "Ambigiuos Command"
        ElseIf ambiguos = 1 Then
            cmd = New OleDbCommand(sql_command, Connection)
            cmd.Parameters.AddWithValue("@command", cmd_typed_split(5) & "%")
            rdr = cmd.ExecuteReader
            rdr.Read()
            result = "Command Not Found"
            ' This is the same leaf test as at the fifth level: a leaf statement in "edit" mode is
            ' reported as not found instead of being completed.
            If rdr.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then
                result = rdr.Item("command")
            End If
            rdr.Close()
        End If

        Return result
    End Function

    ''' <summary>
    ''' Sixth-level resolver. It matches cmd_typed_split(5) under cmdindex(4) to cmdindex(0),
    ''' records slot 5 of commands and cmdindex, and hands off to the seventh level.
    ''' </summary>
    Private Function check_commandin_sixthlevel() As String
        Dim sql_command As String
        Dim ambiguos As Integer
        Dim result As String

        sql_command = "SELECT * From commands6 WHERE commands6.command like ?" &
                       " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
                       " like '" & cmdindex(4) & "' " &
                       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                       " like '" & cmdindex(3) & "'" &
                       " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                       " like '" & cmdindex(2) & "'" &
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                        " like '" & cmdindex(1) & "'" &
                        " and ref in(select commands1.cmd_index from commands1" &
                        " where commands1.cmd_index like '" & cmdindex(0) & "')))))"


        Dim cmd As New OleDbCommand(sql_command, Connection)
        cmd.Parameters.AddWithValue("@command", cmd_typed_split(5) & "%")
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        ambiguos = 0

        Do While rdr.Read()
            ambiguos = ambiguos + 1
        Loop
        rdr.Close()
        ' The default "Command Not Found" is what the ambiguous case and the unmatched nextlevel
        ' cases return.
        result = "Command Not Found"

        If ambiguos = 0 Then
            cmd_status = "Command Not Found"
            result = anglebrac_checkfor_sixthlevel()
        ElseIf ambiguos >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf ambiguos = 1 Then
            ' The count loop consumed and closed the first reader, so the single row is fetched
            ' with a new command and its parameter re-added.
            cmd = New OleDbCommand(sql_command, Connection)
            cmd.Parameters.AddWithValue("@command", cmd_typed_split(5) & "%")

            rdr = cmd.ExecuteReader
            rdr.Read()
            commands(5) = rdr.Item("command")
            cmdindex(5) = rdr.Item("cmd_index")

            ' With nextlevel True, 6 or more words descend further through
            ' check_commandin_seventhlevel, and exactly 5 only completes the seventh word. A row
            ' with nextlevel False leaves the default result.
            If rdr.Item("nextlevel") = True And cmd_typed_words >= 6 Then
                result = "Command Not Found"
                result = check_commandin_seventhlevel()
            ElseIf rdr.Item("nextlevel") = False And cmd_typed_words >= 5 Then

            ElseIf rdr.Item("nextlevel") = True And cmd_typed_words = 5 Then
                result = check_nextcommandin_seventhlevel()
            End If

            rdr.Close()
        End If


        Return result
    End Function

    ''' <summary>
    ''' Placeholder fallback for the sixth typed word, tried when no commands6 keyword starts with
    ''' it.
    ''' </summary>
    Private Function anglebrac_checkfor_sixthlevel() As String

        Dim sql_command As String
        Dim check_value As String
        Dim orgi_value As String
        Dim result As String

        sql_command = "SELECT * From commands6 WHERE commands6.command like '<%'" &
                     " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
                     " like '" & cmdindex(4) & "' " &
                     " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                     " like '" & cmdindex(3) & "'" &
                     " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                     " like '" & cmdindex(2) & "'" &
                      " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                      " like '" & cmdindex(1) & "'" &
                      " and ref in(select commands1.cmd_index from commands1" &
                      " where commands1.cmd_index like '" & cmdindex(0) & "')))))"


        Dim cmd As New OleDbCommand(sql_command, Connection)

        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        Do While rdr.Read()
            check_value = rdr.Item("command")
            orgi_value = cmd_typed_split(5)

            If identfier_syntax_validate(check_value, orgi_value) Then

                ' The accepted placeholder's column 0 becomes cmdindex(5) before either
                ' seventh-level call, because those queries filter on it.
                If rdr.Item("nextlevel") = True And cmd_typed_words >= 6 Then
                    cmdindex(5) = rdr.Item(0)
                    cmd_status = "Command Not Found"
                    result = check_commandin_seventhlevel()
                End If

                If rdr.Item("nextlevel") = False And cmd_typed_words >= 5 Then
                ElseIf rdr.Item("nextlevel") = True And cmd_typed_words = 5 Then
                    cmdindex(5) = rdr.Item(0)
                    result = check_nextcommandin_seventhlevel()
                End If

                ' Later placeholders are never tested once one accepts the word.
                Exit Do

            End If


        Loop

        rdr.Close()

        Return result
    End Function

    ''' <summary>
    ''' Completes cmd_typed_split(6) among the commands7 children of cmdindex(5) and returns the
    ''' keyword, "Identifier", "Ambigiuos Command" or "Command Not Found".
    ''' </summary>
    Private Function check_nextcommandin_seventhlevel() As String
        Dim sql_command As String
        Dim angle_bbracket As String

        Dim result As String

        angle_bbracket = "<%"

        ' The filter chain covers six levels, cmdindex(5) down to cmdindex(0), so every one of
        ' those slots must already be set.
        sql_command = "SELECT * From commands7 WHERE commands7.command like ?" &
                       " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index" &
                       " like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
                       " like '" & cmdindex(4) & "' " &
                       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                       " like '" & cmdindex(3) & "'" &
                       " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                       " like '" & cmdindex(2) & "'" &
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                        " like '" & cmdindex(1) & "'" &
                        " and ref in(select commands1.cmd_index from commands1" &
                        " where commands1.cmd_index like '" & cmdindex(0) & "'))))))"

        Dim cmd As New OleDbCommand(sql_command, Connection)
        cmd.Parameters.AddWithValue("@command", cmd_typed_split(6) & "%")
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        Dim ambiguos As Integer
        Dim check_value As String
        Dim orgi_value As String
        ambiguos = 0
        Do While rdr.Read()
            ambiguos = ambiguos + 1
        Loop
        rdr.Close()

        ' The placeholder query repeats the same parent chain with the '<%' literal in place of
        ' the parameter.
        If ambiguos = 0 Then
            result = "Command Not Found"
            cmd = New OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & angle_bbracket & "'" &
                       " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index" &
                       " like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
                       " like '" & cmdindex(4) & "' " &
                       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index" &
                       " like '" & cmdindex(3) & "'" &
                       " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " &
                       " like '" & cmdindex(2) & "'" &
                        " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
                        " like '" & cmdindex(1) & "'" &
                        " and ref in(select commands1.cmd_index from commands1" &
                        " where commands1.cmd_index like '" & cmdindex(0) & "'))))))", Connection)
            rdr = cmd.ExecuteReader
            Do While rdr.Read()
                check_value = rdr.Item("command")
                orgi_value = cmd_typed_split(6)
                If identfier_syntax_validate(check_value, orgi_value) Then
                    result = "Identifier"
                    Exit Do
                End If
            Loop
            rdr.Close()


        ElseIf ambiguos >= 2 Then
            result = "Ambigiuos Command"
        ElseIf ambiguos = 1 Then
            cmd = New OleDbCommand(sql_command, Connection)
            cmd.Parameters.AddWithValue("@command", cmd_typed_split(6) & "%")
            rdr = cmd.ExecuteReader
            rdr.Read()
            result = "Command Not Found"
            ' When exactly one row matches, the completion is suppressed only for a leaf statement
            ' in "edit" mode.
            If rdr.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then
                result = rdr.Item("command")
            End If
            rdr.Close()
        End If

        Return result
    End Function

End Module
