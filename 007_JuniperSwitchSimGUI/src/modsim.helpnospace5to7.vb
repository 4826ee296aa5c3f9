' Builds the help listing for a partly typed command word at levels four through seven of the
' command tree, where the word and the help request have no space between them. Each level's check
' routine looks up rows of that level's table whose command begins with the typed word and whose
' ref chain leads back through the cmd_index values already in cmdindex. It then branches on how
' many rows match: none falls back to the angle-bracket routine for that level, one is taken and
' followed, and several are listed or narrowed to an exact match. The shared state is
' cmd_typed_split, cmdindex, commands and cmd_help: each level reads cmdindex for the levels
' above, writes its own chosen row and the matched word, and appends help lines. A level recurses
' only when the chosen row has nextlevel set and more words follow, so cmdindex must be filled
' top-down before a deeper routine runs.
Imports System.Data.OleDb
Imports System.Globalization.CultureInfo
Partial Module modsim


    ''' <summary>
    ''' Fallback for word 4 when no keyword in commands4 begins with it. It scans this level's
    ''' placeholder rows, whose command starts with "&lt;", and takes the first one that
    ''' identfier_syntax_validate accepts for the typed word. cmdindex(1) to cmdindex(3) must
    ''' already be set.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfourthlevel_withoutspace()

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        ' This prefix pattern selects placeholder rows, not the typed text; the typed word is
        ' checked against each placeholder afterwards.
        Dim item As String = "<%"
        ' Each nested IN ties a row to its parent. For example, with cmdindex(1..3) = 10, 22, 31,
        ' a commands4 row counts only if its ref is 31, commands3 row 31 has ref 22, and commands2
        ' row 22 has ref 10. The values carry no wildcard, so LIKE acts as an equality test here.
        cmd = New OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & item & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) ", Connection)
        rdr = cmd.ExecuteReader
        While rdr.Read
            Dim tmp As String = rdr("command")
            Dim tmp_cmdtyped As String = cmd_typed_split(4)
            If (identfier_syntax_validate(tmp, tmp_cmdtyped)) Then
                ' The typed word itself is stored, not the placeholder text, so commands keeps
                ' what the user entered at this position.
                commands(3) = cmd_typed_split(4)
                ' Descends only while words remain past this one. The row's leaf_stmt is passed
                ' down so the next level can suppress its listing in edit mode.
                If (rdr("nextlevel") = True And UBound(cmd_typed_split) > 4) Then
                    cmdindex(4) = rdr("cmd_index")
                    check_help_commandinfifthlevel_withoutspace(rdr("leaf_stmt"))
                End If
                ' Word 4 is the last word, so the matched placeholder itself is the help that is
                ' shown.
                If (UBound(cmd_typed_split) = 4) Then
                    ' Rows marked leaf_stmt are hidden only when the first word is "edit"; in any
                    ' other mode every matching row is shown.
                    If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                        ' The end_cmd row stands for ending the command at this point and is
                        ' displayed as "carriage return".
                        If rdr("command") = "end_cmd" Then
                            cmd_help += vbCrLf & "carriage return"
                        Else
                            cmd_help += vbCrLf & rdr("command")
                        End If
                        ' Pads to a 40-character column so descriptions line up; a 10-character
                        ' command gets 30 spaces. The padding is counted from the stored command,
                        ' including for the end_cmd row that is displayed as carriage return.
                        cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                    End If
                End If
                If (rdr("nextlevel") = False And UBound(cmd_typed_split) > 4) Then
                End If

                ' Stops at the first accepted placeholder, so at most one is recorded and listed
                ' even if several would validate.
                Exit While
            End If
        End While
        rdr.Close()


    End Sub

    ''' <summary>
    ''' Resolves word 5 against commands5 under the path in cmdindex(1) to cmdindex(4). leaf_stmt is
    ''' the parent row's flag; together with an "edit" first word it suppresses this whole level.
    ''' </summary>
    Private Sub check_help_commandinfifthlevel_withoutspace(ByVal leaf_stmt As Boolean)

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim i As Integer


        ' Appending % makes a prefix match, so "int" finds every child keyword that starts with
        ' int.
        Dim item As String = cmd_typed_split(5) & "%"
        Dim query_string As String

        If (leaf_stmt = False Or cmd_typed_split(0) <> "edit") Then

            ' The typed word goes in through the single ? placeholder, while the stored cmd_index
            ' values are joined into the text.
            query_string = "SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "

            cmd = New OleDbCommand(query_string, Connection)
            ' OleDb binds parameters by position, so this value fills the one ? and its name plays
            ' no part in matching.
            cmd.Parameters.AddWithValue("@item", item)
            rdr = cmd.ExecuteReader

            ' A forward-only reader cannot report its row count, so this first pass only counts.
            ' The same query is run again below for whichever branch needs the rows.
            While rdr.Read
                i = i + 1
            End While
            rdr.Close()

            ' No keyword starts with the word, so it may be a user-supplied value; the
            ' angle-bracket routine tests it against this level's placeholders.
            If (i = 0) Then
                anglebrac_checkfor_helpcmdinfifthlevel_withoutspace()
            ElseIf (i = 1) Then

                cmd = New OleDbCommand(query_string, Connection)
                cmd.Parameters.AddWithValue("@item", item)
                rdr = cmd.ExecuteReader
                rdr.Read()
                ' With a single match the prefix is taken as that keyword, so a partial word such
                ' as "int" is recorded as the full stored command.
                commands(4) = rdr("command")
                cmdindex(5) = rdr("cmd_index")
                ' The next level is followed only if the row has children and words remain. If
                ' word 5 is the last word, this match is listed instead.
                If (rdr("nextlevel") = True And UBound(cmd_typed_split) > 5) Then
                    cmdindex(5) = rdr("cmd_index")
                    leaf_stmt = rdr("leaf_stmt")
                    check_help_commandinsixthlevel_withoutspace(leaf_stmt)
                ElseIf (rdr("nextlevel") = False And UBound(cmd_typed_split) > 5) Then
                ElseIf (UBound(cmd_typed_split) = 5) Then
                    If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                        If rdr("command") = "end_cmd" Then
                            cmd_help += vbCrLf & "carriage return"
                        Else
                            cmd_help += vbCrLf & rdr("command")
                        End If
                        cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                    End If

                End If
                rdr.Close()

            ElseIf (i > 1) Then
                ' Several matches are listed only when this is the last word. With more words
                ' after it, a keyword typed in full is taken and followed down.
                If (UBound(cmd_typed_split) = 5) Then
                    ' Word 5 is the last word, so every prefix match passes through the same
                    ' leaf_stmt filter and is listed in the order the query returns them.
                    cmd = New OleDbCommand(query_string, Connection)
                    cmd.Parameters.AddWithValue("@item", item)
                    rdr = cmd.ExecuteReader

                    While rdr.Read
                        If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                            If rdr("command") = "end_cmd" Then
                                cmd_help += vbCrLf & "carriage return"
                            Else
                                cmd_help += vbCrLf & rdr("command")
                            End If
                            cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                        End If
                    End While
                    rdr.Close()
                ElseIf (UBound(cmd_typed_split) > 5) Then
                    ' If no row equals word 5, the walk stops here: cmdindex(5) keeps whatever it
                    ' held before and cmd_help is left unchanged.
                    cmd = New OleDbCommand(query_string, Connection)
                    cmd.Parameters.AddWithValue("@item", item)
                    rdr = cmd.ExecuteReader
                    While rdr.Read
                        If rdr("command") = cmd_typed_split(5) Then
                            commands(4) = rdr("command")
                            cmdindex(5) = rdr("cmd_index")
                            ' Only nextlevel decides the descent here, because this branch is
                            ' reached only when more words follow.
                            If rdr("nextlevel") = True Then
                                check_help_commandinsixthlevel_withoutspace(rdr("leaf_stmt"))
                            End If
                            Exit While
                        End If
                    End While
                    rdr.Close()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Placeholder fallback for word 5, one level below the word 4 routine. It checks word 5
    ''' against commands5 rows starting with "&lt;" under cmdindex(1) to cmdindex(4), stores the
    ''' typed word in commands(4), and continues to the sixth level when more words follow.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfifthlevel_withoutspace()

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        Dim item As String = "<%"
        cmd = New OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & item & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) ", Connection)
        rdr = cmd.ExecuteReader
        While rdr.Read
            Dim tmp As String = rdr("command")
            Dim tmp_cmdtyped As String = cmd_typed_split(5)
            If (identfier_syntax_validate(tmp, tmp_cmdtyped)) Then
                commands(4) = cmd_typed_split(5)
                If (rdr("nextlevel") = True And UBound(cmd_typed_split) > 5) Then
                    cmdindex(5) = rdr("cmd_index")
                    check_help_commandinsixthlevel_withoutspace(rdr("leaf_stmt"))
                End If
                If (UBound(cmd_typed_split) = 5) Then
                    If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                        If rdr("command") = "end_cmd" Then
                            cmd_help += vbCrLf & "carriage return"
                        Else
                            cmd_help += vbCrLf & rdr("command")
                        End If
                        cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                    End If
                End If
                If (rdr("nextlevel") = False And UBound(cmd_typed_split) > 5) Then
                End If

                Exit While
            End If
        End While
        rdr.Close()

    End Sub
    ''' <summary>
    ''' Sixth-level counterpart of the fifth-level check. Word 6 is matched against commands6 using
    ''' cmdindex(1) to cmdindex(5), and the result is written to commands(5) and cmdindex(6).
    ''' </summary>
    Private Sub check_help_commandinsixthlevel_withoutspace(ByVal leaf_stmt As Boolean)

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim i As Integer
        Dim query_string As String = ""

        Dim item As String = cmd_typed_split(6) & "%"

        If (leaf_stmt = False Or cmd_typed_split(0) <> "edit") Then

            ' The chain now nests five levels. Each extra level adds one more parent test, so a
            ' row matches only under the full path chosen so far.
            query_string = "SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))"

            cmd = New OleDbCommand(query_string, Connection)
            cmd.Parameters.AddWithValue("@item", item)
            rdr = cmd.ExecuteReader

            While rdr.Read
                i = i + 1
            End While
            rdr.Close()

            ' With zero prefix matches, word 6 is handed to the sixth-level placeholder check.
            If (i = 0) Then
                anglebrac_checkfor_helpcmdinsixthlevel_withoutspace()
            ElseIf (i = 1) Then

                cmd = New OleDbCommand(query_string, Connection)
                cmd.Parameters.AddWithValue("@item", item)
                rdr = cmd.ExecuteReader
                rdr.Read()

                ' commands is offset by one from cmdindex: word 6's text goes to commands(5) but
                ' its row goes to cmdindex(6). The same offset holds at every level.
                commands(5) = rdr("command")
                cmdindex(6) = rdr("cmd_index")
                If (rdr("nextlevel") = True And UBound(cmd_typed_split) > 6) Then
                    cmdindex(6) = rdr("cmd_index")
                    leaf_stmt = rdr("leaf_stmt")
                    check_help_commandinseventhlevel_withoutspace(leaf_stmt)
                ElseIf (rdr("nextlevel") = False And UBound(cmd_typed_split) > 6) Then
                ElseIf (UBound(cmd_typed_split) = 6) Then
                    If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                        If rdr("command") = "end_cmd" Then
                            cmd_help += vbCrLf & "carriage return"
                        Else
                            cmd_help += vbCrLf & rdr("command")
                        End If
                        cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                    End If

                End If
                rdr.Close()

            ElseIf (i > 1) Then
                ' Word 6 is the last word, so all prefix matches are listed, subject to the
                ' edit-mode leaf filter.
                If (UBound(cmd_typed_split) = 6) Then
                    cmd = New OleDbCommand(query_string, Connection)
                    cmd.Parameters.AddWithValue("@item", item)
                    rdr = cmd.ExecuteReader

                    While rdr.Read
                        If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                            If rdr("command") = "end_cmd" Then
                                cmd_help += vbCrLf & "carriage return"
                            Else
                                cmd_help += vbCrLf & rdr("command")
                            End If
                            cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                        End If
                    End While
                    rdr.Close()
                ElseIf (UBound(cmd_typed_split) > 6) Then
                    ' More words follow, so an ambiguous prefix is resolved only by a row whose
                    ' command equals word 6 exactly.
                    cmd = New OleDbCommand(query_string, Connection)
                    cmd.Parameters.AddWithValue("@item", item)
                    rdr = cmd.ExecuteReader
                    While rdr.Read
                        If rdr("command") = cmd_typed_split(6) Then
                            commands(5) = rdr("command")
                            cmdindex(6) = rdr("cmd_index")
                            If rdr("nextlevel") = True Then
                                check_help_commandinseventhlevel_withoutspace(rdr("leaf_stmt"))
                            End If
                            Exit While
                        End If
                    End While
                    rdr.Close()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Placeholder fallback for word 6. Like the others, it accepts only the first placeholder the
    ''' validator passes and records the typed word in commands(5).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinsixthlevel_withoutspace()

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        Dim item As String = "<%"
        cmd = New OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & item & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) ", Connection)
        rdr = cmd.ExecuteReader
        While rdr.Read
            Dim tmp As String = rdr("command")
            Dim tmp_cmdtyped As String = cmd_typed_split(6)
            If (identfier_syntax_validate(tmp, tmp_cmdtyped)) Then
                commands(5) = cmd_typed_split(6)
                If (rdr("nextlevel") = True And UBound(cmd_typed_split) > 6) Then
                    cmdindex(6) = rdr("cmd_index")
                    check_help_commandinseventhlevel_withoutspace(rdr("leaf_stmt"))
                End If
                If (UBound(cmd_typed_split) = 6) Then
                    If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                        If rdr("command") = "end_cmd" Then
                            cmd_help += vbCrLf & "carriage return"
                        Else
                            cmd_help += vbCrLf & rdr("command")
                        End If
                        cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                    End If
                End If
                If (rdr("nextlevel") = False And UBound(cmd_typed_split) > 6) Then
                End If

                Exit While
            End If
        End While
        rdr.Close()

    End Sub
    ''' <summary>
    ''' Resolves word 7 against commands7 with the same zero, one and many branches. It hands on to
    ''' the eighth level when the chosen row has children and more words follow.
    ''' </summary>
    Private Sub check_help_commandinseventhlevel_withoutspace(ByVal leaf_stmt As Boolean)

        Dim item As String = cmd_typed_split(7) & "%"
        Dim query_string As String = ""
        ' Counts the rows of the first query pass; it starts at zero so that no match selects the
        ' placeholder fallback.
        Dim total_count As Integer = 0

        If (leaf_stmt = False Or cmd_typed_split(0) <> "edit") Then

            query_string = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "

            Dim cmd As OleDbCommand = New OleDbCommand(query_string, Connection)
            cmd.Parameters.AddWithValue("@item", item)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader

            While rdr.Read
                total_count = total_count + 1
            End While
            rdr.Close()

            ' Zero matches: word 7 is tried against placeholders by the seventh-level
            ' angle-bracket routine.
            If (total_count = 0) Then
                anglebrac_checkfor_helpcmdinseventhlevel_withoutspace()
            ElseIf (total_count = 1) Then
                cmd = New OleDbCommand(query_string, Connection)
                cmd.Parameters.AddWithValue("@item", item)
                rdr = cmd.ExecuteReader
                rdr.Read()

                ' Records word 7's resolved keyword in commands(6) and its row in cmdindex(7),
                ' keeping the one-position offset.
                commands(6) = rdr("command")
                cmdindex(7) = rdr("cmd_index")
                If (rdr("nextlevel") = True And UBound(cmd_typed_split) > 7) Then
                    cmdindex(7) = rdr("cmd_index")
                    ' leaf_stmt is reused to carry the chosen row's flag down to the eighth level.
                    leaf_stmt = rdr("leaf_stmt")

                    check_help_commandineighthlevel_withoutspace(leaf_stmt)
                ElseIf (rdr("nextlevel") = False And UBound(cmd_typed_split) > 7) Then

                ElseIf (UBound(cmd_typed_split) = 7) Then
                    If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                        If rdr("command") = "end_cmd" Then
                            cmd_help += vbCrLf & "carriage return"
                        Else
                            cmd_help += vbCrLf & rdr("command")
                        End If
                        cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                    End If

                End If
                rdr.Close()
            ElseIf (total_count > 1) Then
                ' Multiple matches are listed only when word 7 is the last word; otherwise a
                ' keyword typed in full is taken and followed down.
                If (UBound(cmd_typed_split) = 7) Then
                    ' Word 7 is the last word, so each prefix match that passes the leaf filter is
                    ' appended to cmd_help.
                    cmd = New OleDbCommand(query_string, Connection)
                    cmd.Parameters.AddWithValue("@item", item)
                    rdr = cmd.ExecuteReader

                    While rdr.Read
                        If (rdr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                            If rdr("command") = "end_cmd" Then
                                cmd_help += vbCrLf & "carriage return"
                            Else
                                cmd_help += vbCrLf & rdr("command")
                            End If
                            cmd_help += Space(40 - Len(rdr("command"))) & rdr("command_desc")
                        End If
                    End While
                    rdr.Close()
                ElseIf (UBound(cmd_typed_split) > 7) Then
                    cmd = New OleDbCommand(query_string, Connection)
                    cmd.Parameters.AddWithValue("@item", item)
                    rdr = cmd.ExecuteReader
                    While rdr.Read
                        ' This is a whole-word comparison, so a word that is only a prefix of
                        ' several keywords resolves to none of them and nothing is recorded.
                        If rdr("command") = cmd_typed_split(7) Then
                            commands(6) = rdr("command")
                            cmdindex(7) = rdr("cmd_index")
                            If rdr("nextlevel") = True Then
                                check_help_commandineighthlevel_withoutspace(rdr("leaf_stmt"))
                            End If
                            Exit While
                        End If
                    End While
                    rdr.Close()
                End If
            End If
        End If

    End Sub
End Module
