' Builds the "?" help text for the fourth, fifth and sixth words of a typed command by walking a
' hierarchy of command tables (commands1 to commands6), where each row's ref points at its
' parent's cmd_index. Each level's check routine first matches the typed word as a prefix against
' literal keywords, and falls back to placeholder rows whose command starts with "<" when nothing
' matches. Once a word is resolved, it either descends to the next level, appends a "carriage
' return" line, or lists the child rows of the next table. The routines share the split words, the
' resolved keywords (commands), the resolved row indexes (cmdindex) and the accumulated cmd_help
' text. cmdindex(1) to cmdindex(N-1) must already be set before level N runs, because every query
' restricts rows to that parent chain.
Imports System.Data.OleDb
Partial Module modsim

    ''' <summary>
    ''' Resolves word 4 of the split input, which is its fifth word. Help is produced only when
    ''' exactly one keyword matches; two or more prefix matches fall through every branch and add
    ''' nothing.
    ''' </summary>
    Private Sub check_help_commandinfourthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)

        ' A prefix pattern, so a partial word matches: for example a typed word "in" becomes "in%"
        ' and also matches "interfaces".
        Dim cmd_typed_search As String = cmd_typed_split(4) & "%"
        Dim SQLst As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim cmd_count As Integer
        Dim hlp_cmd As String = ""

        ' In edit mode, a parent flagged as a leaf statement offers no further help at this level.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Only the typed word is passed as a parameter. The parent indexes are cmd_index
            ' values read from earlier rows and are spliced in as literals; the nested IN clauses
            ' tie the candidate to the exact parent chain at levels 1 to 3.
            SQLst =
                "SELECT * From commands4 WHERE commands4.command like ?" &
                " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & _
                "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) &
                "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))"
            cmd = New OleDbCommand(SQLst, Connection)
            ' OleDb binds "?" placeholders by position, so the "@command" name only labels the
            ' value.
            cmd.Parameters.AddWithValue("@command", cmd_typed_search)
            dr = cmd.ExecuteReader
            ' The reader is forward-only and gives no row count, so the rows are counted here and
            ' the query is run again below to read the single match.
            While dr.Read
                cmd_count = cmd_count + 1
            End While
            dr.Close()
            ' No keyword matched, so the word may instead be a user-supplied value for a "<...>"
            ' placeholder.
            If cmd_count = 0 Then
                anglebrac_checkfor_helpcmdinfourthlevel(cmd_typed)
            ElseIf cmd_count = 1 Then
                ' The command is rebuilt and run again because the counting reader has already
                ' been consumed and closed.
                cmd = New OleDbCommand(SQLst, Connection)
                cmd.Parameters.AddWithValue("@command", cmd_typed_search)
                dr = cmd.ExecuteReader
                dr.Read()
                ' commands is offset by one from cmdindex: the word at level 4 is stored in
                ' commands(3), while its row index goes into cmdindex(4), which the fifth-level
                ' queries use as their parent.
                commands(3) = dr.Item("command")
                cmdindex(4) = dr.Item("cmd_index")
                ' More words follow this one and the keyword has children, so resolution continues
                ' with word 5.
                If dr.Item("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmdindex(4) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    check_help_commandinfifthlevel(cmd_typed, leaf_stmt)
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = 4 Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & hlp_cmd
                ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) = 4 Then
                    Dim nextcmd_same_hrchy As Boolean
                    leaf_stmt = dr.Item("leaf_stmt")
                    nextcmd_same_hrchy = dr.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forfourthlevel(cmd_typed, leaf_stmt, nextcmd_same_hrchy)
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) > 4 Then
                End If
                dr.Close()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Tries each "&lt;...&gt;" placeholder under the same parent chain, checking it with
    ''' identfier_syntax_validate against the typed word. The first placeholder that validates
    ''' decides the result in three of its four branches.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfourthlevel(ByVal cmd_typed As String)

        ' "<%" matches every row whose command begins with "<", meaning a placeholder for a value
        ' rather than a literal keyword.
        Dim angl_bra As String = "<%"
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim leaf_stmt As Boolean
        Dim hlp_cmd As String = ""

        cmd = New OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & angl_bra & "' and ref in" &
                           "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) &
                           "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) &
                           "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) ", Connection)
        dr = cmd.ExecuteReader

        While dr.Read
            Dim cmd_string As String = dr.Item("command")
            Dim cmd_preceding = cmd_typed_split(4)
            ' The row's placeholder text is compared with what the user typed; rows that do not
            ' validate are skipped, and the loop moves on to the next placeholder.
            If identfier_syntax_validate(cmd_string, cmd_preceding) = True Then
                ' The typed value itself, not the placeholder text, is recorded as the resolved
                ' word.
                commands(3) = cmd_typed_split(4)
                ' A value that takes no children but is followed by more words stops the search
                ' without adding help.
                If dr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 5 Then
                    Exit While
                ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) = 4 Then
                    Dim nextcmd_same_hrchy As Boolean
                    cmdindex(4) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    nextcmd_same_hrchy = dr.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forfourthlevel(cmd_typed, leaf_stmt, nextcmd_same_hrchy)
                    Exit While
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = 4 Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & hlp_cmd
                    Exit While
                ElseIf dr.Item("nextlevel") = True Then
                    cmdindex(4) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    check_help_commandinfifthlevel(cmd_typed, leaf_stmt)
                End If
            End If
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Lists the children of the level-4 row held in cmdindex(4), one per line, with descriptions
    ''' aligned at column 41. It appends to the shared cmd_help and returns the whole accumulated
    ''' text, which callers assign back to cmd_help.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forfourthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim hlp_cmd As String = ""
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader

        ' Every commands5 row is read in alphabetical order and filtered in code by ref, so the
        ' output stays sorted by command name.
        cmd = New OleDbCommand("SELECT * From commands5 order by commands5.command ", Connection)
        dr = cmd.ExecuteReader()

        ' In edit mode, when the typed text contains a space and the next command is not in the
        ' same hierarchy, an extra "carriage return" line is put before the children so the user
        ' can also stop at this point.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & hlp_cmd
        End If
        While dr.Read
            ' Children flagged as leaf statements are hidden only in edit mode; in every other
            ' mode all children of cmdindex(4) are shown.
            If dr.Item("ref") = cmdindex(4) And (dr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                ' "end_cmd" marks that the command may end here, and it is shown to the user as
                ' "carriage return".
                If dr.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & dr.Item("command")
                End If
                ' The padding is measured from the stored command name, not the displayed text.
                ' "unit" (4 characters) gets 36 spaces, so its description starts at column 41.
                ' "end_cmd" (7 characters) gets 33 spaces after the 15-character "carriage
                ' return", so its description starts at column 49. A name longer than 40
                ' characters makes Space receive a negative number, which raises an exception.
                cmd_help = cmd_help & Space((40 - Len(dr.Item("command")))) & dr.Item("command_desc")
            End If
        End While
        dr.Close()
        ' The text returned is the whole shared cmd_help, including anything added before this
        ' call.
        Return cmd_help
    End Function

    ''' <summary>
    ''' Same resolution as level 4, applied to word 5 against commands5. On success it stores
    ''' commands(4) and cmdindex(5), and it needs cmdindex(1) to cmdindex(4) from earlier levels.
    ''' </summary>
    Private Sub check_help_commandinfifthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)


        Dim cmd_typed_search As String = cmd_typed_split(5) & "%"
        Dim SQLst As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim cmd_count As Integer
        Dim hlp_cmd As String = ""

        ' The query is built before the edit/leaf check but is only run when that check passes.
        SQLst = "SELECT * From commands5 WHERE commands5.command like ?" &
               " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) &
               "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) &
               "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) &
               "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            cmd = New OleDbCommand(SQLst, Connection)
            cmd.Parameters.AddWithValue("@command", cmd_typed_search)
            dr = cmd.ExecuteReader
            While dr.Read
                cmd_count = cmd_count + 1
            End While
            dr.Close()
            ' With no keyword match, the word is tried as a placeholder value.
            If cmd_count = 0 Then
                anglebrac_checkfor_helpcmdinfifthlevel(cmd_typed)
            ElseIf cmd_count = 1 Then
                cmd = New OleDbCommand(SQLst, Connection)
                cmd.Parameters.AddWithValue("@command", cmd_typed_search)
                dr = cmd.ExecuteReader
                dr.Read()
                ' A single match is read again from a fresh reader, as at level 4, because the
                ' counting pass consumed the first one.
                commands(4) = dr.Item("command")
                cmdindex(5) = dr.Item("cmd_index")
                If dr.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    ' The status is set to not-found before descending, so a deeper level that
                    ' resolves nothing leaves this message in place.
                    cmd_status = "Command Not Found"
                    check_help_commandinsixthlevel(cmd_typed, leaf_stmt)
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & hlp_cmd
                ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) = 5 Then
                    Dim nextcmd_same_hrchy As Boolean
                    leaf_stmt = dr.Item("leaf_stmt")
                    nextcmd_same_hrchy = dr.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forfifthlevel(cmd_typed, leaf_stmt, nextcmd_same_hrchy)
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) > 5 Then
                End If
                dr.Close()
            End If

        End If


    End Sub

    ''' <summary>
    ''' Placeholder fallback for word 5, matching commands5 rows that begin with "&lt;" under the
    ''' parent chain ending at cmdindex(4).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfifthlevel(ByVal cmd_typed As String)

        Dim angl_bra As String = "<%"
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim leaf_stmt As Boolean
        Dim hlp_cmd As String = ""

        cmd = New OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & angl_bra &
                       "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) &
                       "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) &
                       "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) &
                       "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) ", Connection)

        dr = cmd.ExecuteReader

        While dr.Read
            Dim cmd_string As String = dr.Item("command")
            Dim cmd_preceding = cmd_typed_split(5)
            ' Only placeholders whose syntax accepts the typed word are considered; commands(4)
            ' then holds the raw typed value.
            If identfier_syntax_validate(cmd_string, cmd_preceding) = True Then
                commands(4) = cmd_typed_split(5)

                If dr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then
                    Exit While
                ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) = 5 Then
                    Dim nextcmd_same_hrchy As Boolean
                    cmdindex(5) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    nextcmd_same_hrchy = dr.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forfifthlevel(cmd_typed, leaf_stmt, nextcmd_same_hrchy)
                    Exit While
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & hlp_cmd
                    Exit While
                ElseIf dr.Item("nextlevel") = True Then
                    cmdindex(5) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    check_help_commandinsixthlevel(cmd_typed, leaf_stmt)

                End If
            End If
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Lists the children of cmdindex(5) from commands6, using the same edit-mode filtering,
    ''' "end_cmd" display and 40-column alignment as the fourth-level listing.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forfifthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim hlp_cmd As String = ""
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader

        cmd = New OleDbCommand("SELECT * From commands6 order by commands6.command ", Connection)
        dr = cmd.ExecuteReader()

        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & hlp_cmd
        End If
        While dr.Read
            ' The filter is applied per row in code, so every commands6 row is scanned whatever
            ' the parent is.
            If dr.Item("ref") = cmdindex(5) And (dr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                If dr.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & dr.Item("command")
                End If
                cmd_help = cmd_help & Space((40 - Len(dr.Item("command")))) & dr.Item("command_desc")
            End If
        End While
        dr.Close()
        Return cmd_help
    End Function

    ''' <summary>
    ''' Resolves word 6 against commands6, using the parent chain cmdindex(1) to cmdindex(5). It
    ''' records commands(5) and cmdindex(6), then descends, ends or lists children using the same
    ''' rules as the lower levels.
    ''' </summary>
    Private Sub check_help_commandinsixthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim cmd_typed_search As String = cmd_typed_split(6) & "%"
        Dim SQLst As String
        Dim cmd_count As Integer
        Dim hlp_cmd As String = ""
        ' The IN nesting is five deep here, one level per ancestor table, and the typed prefix is
        ' still the only parameter.
        SQLst = "SELECT * From commands6 WHERE commands6.command like ?" &
               " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " &
               " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) &
               "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) &
               "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) &
               "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            cmd = New OleDbCommand(SQLst, Connection)
            cmd.Parameters.AddWithValue("@command", cmd_typed_search)
            dr = cmd.ExecuteReader
            While dr.Read
                cmd_count = cmd_count + 1
            End While
            dr.Close()
            If cmd_count = 0 Then
                anglebrac_checkfor_helpcmdinsixthlevel(cmd_typed)
            ElseIf cmd_count = 1 Then
                cmd = New OleDbCommand(SQLst, Connection)
                cmd.Parameters.AddWithValue("@command", cmd_typed_search)
                dr = cmd.ExecuteReader
                dr.Read()
                commands(5) = dr.Item("command")
                cmdindex(6) = dr.Item("cmd_index")
                ' More words follow a keyword that has children, so resolution continues at level
                ' 7 with cmdindex(6) as the parent.
                If dr.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    check_help_commandinseventhlevel(cmd_typed, leaf_stmt)
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & hlp_cmd
                ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    Dim nextcmd_same_hrchy As Boolean
                    cmdindex(6) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    nextcmd_same_hrchy = dr.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forsixthlevel(cmd_typed, leaf_stmt, nextcmd_same_hrchy)
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) > 6 Then
                End If
                dr.Close()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Placeholder fallback for word 6 against commands6. Unlike levels 4 and 5, descending to
    ''' level 7 also leaves the loop, so the first placeholder that validates settles the result in
    ''' every branch.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinsixthlevel(ByVal cmd_typed As String)

        Dim angl_bra As String = "<%"
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim leaf_stmt As Boolean
        Dim hlp_cmd As String = ""

        cmd = New OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & angl_bra & "' and ref in" &
                               "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " &
                               " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) &
                               "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) &
                               "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) &
                               "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) ", Connection)
        dr = cmd.ExecuteReader

        While dr.Read
            Dim cmd_string As String = dr.Item("command")
            Dim cmd_preceding = cmd_typed_split(6)
            If identfier_syntax_validate(cmd_string, cmd_preceding) = True Then
                commands(5) = cmd_typed_split(6)
                If dr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 7 Then
                    Exit While
                ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    Dim nextcmd_same_hrchy As Boolean
                    cmdindex(6) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    nextcmd_same_hrchy = dr.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forsixthlevel(cmd_typed, leaf_stmt, nextcmd_same_hrchy)
                    Exit While
                ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & hlp_cmd
                    Exit While
                ElseIf dr.Item("nextlevel") = True Then
                    cmdindex(6) = dr.Item("cmd_index")
                    leaf_stmt = dr.Item("leaf_stmt")
                    check_help_commandinseventhlevel(cmd_typed, leaf_stmt)
                    Exit While
                End If
            End If
        End While
        dr.Close()
    End Sub

End Module
