' Builds the help text for words at positions 7, 8 and 9 of a typed command by matching them
' against the commands7, commands8 and commands9 tables. The word at each position is first
' matched by prefix, and the match is restricted to the path already resolved in cmdindex(1)
' onward. When that finds nothing, the word is checked against placeholder rows whose command
' starts with "<". A single match stores its name in commands and its index in cmdindex, then
' either moves on to the next word or lists the next level's children into cmd_help. The
' module-level values cmd_typed_split, cmdindex, commands, cmd_help, cmd_status and Connection
' carry state between calls, so each level relies on the levels before it having filled cmdindex.
Imports System.Data.OleDb
Imports System.Array

Imports JuniperSwitchSimGUI.JuniperSwitchSimGUI
Imports JuniperSwitchSimGUI.Conversion_Operation
Imports System.Runtime.InteropServices
Imports JuniperSwitchSimGUI.modsim
Partial Module modsim

    '*****************************************command level 7 check for help
    Private Function check_nextlevelhelpcommand_forsixthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        ' Appends to the shared cmd_help every commands7 row whose ref equals cmdindex(6), so the
        ' child list of the resolved level-6 command, and returns the whole accumulated text.
        Dim com As OleDbCommand
        Dim rd As OleDbDataReader
        Dim cr As String = ""

        ' The whole table is read and filtered row by row below, and the ORDER BY makes the
        ' listing alphabetical by command name.
        com = New OleDbCommand("SELECT * From commands7 order by commands7.command ", Connection)
        rd = com.ExecuteReader()
        ' In edit mode, when the command is not a leaf, contains a space and has no next command
        ' in the same hierarchy, a "carriage return" entry is listed before the children.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help += vbCrLf & "carriage return"
            cmd_help += cr
        End If

        Do While (rd.Read() = True)
            ' Leaf rows are hidden when the first word is "edit" and shown in any other mode.
            If rd("ref") = cmdindex(6) And (rd("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                ' The "end_cmd" marker row is shown to the user as "carriage return".
                If rd("command") = "end_cmd" Then
                    cmd_help += vbCrLf & "carriage return"
                Else
                    cmd_help += vbCrLf & rd("command")
                End If
                ' Pads the description to start after a 40-character column: "interface" (9
                ' characters) gets 31 spaces before its description.
                cmd_help += Space(40 - Len(rd("command"))) & rd("command_desc")

            End If
        Loop
        rd.Close()


        ' The value returned is the shared cmd_help itself, so callers that assign it back to
        ' cmd_help keep any text appended earlier.
        Return cmd_help
    End Function

    '*****************************************************command level 7 check for help command and other under seventh level command
    Private Sub check_help_commandinseventhlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        ' The trailing "%" turns the typed word into a prefix match, so "ad" becomes "ad%" and
        ' matches every level-7 command that starts with "ad".
        Dim cmd_to_check As String = cmd_typed_split(7) & "%"
        Dim cmd_sqlcheck As String = ""
        Dim com As OleDbCommand
        Dim rd As OleDbDataReader
        Dim cmd_help_nxtlvl As String = ""

        ' The nested IN subqueries accept only a commands7 row whose chain of ref values leads
        ' back through the exact indexes resolved for levels 1 to 6. Only the typed word goes in
        ' as a parameter, and the stored indexes are spliced in as literals.
        cmd_sqlcheck = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From " &
            "commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
            " like " & "'" & cmdindex(5) & "' " & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) &
            "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index " &
            " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "

        ' In edit mode, a command already marked as a leaf takes no further words, so nothing is
        ' looked up.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            com = New OleDbCommand(cmd_sqlcheck, Connection)
            com.Parameters.AddWithValue("?", cmd_to_check)
            rd = com.ExecuteReader()
            ' The rows are counted by reading them through, because the reader gives no row count
            ' up front.
            Dim rec_cnt As Integer
            Do While (rd.Read() = True)
                rec_cnt += 1
            Loop
            rd.Close()
            ' Zero matches fall back to placeholder rows. Because zero is handled first, "Is < 2"
            ' means exactly one match. Two or more prefix matches leave cmd_help unchanged.
            Select Case rec_cnt
                Case 0
                    ' The status is set before the placeholder check and remains as the result if
                    ' no placeholder row accepts the word.
                    cmd_status = "syntax error, expecting <identifier>."
                    anglebrac_checkfor_helpcmdinseventhlevel(cmd_typed)
                Case Is < 2
                    ' The query is run again because the counting reader has already been read to
                    ' the end and closed.
                    com = New OleDbCommand(cmd_sqlcheck, Connection)
                    com.Parameters.AddWithValue("?", cmd_to_check)
                    rd = com.ExecuteReader()
                    rd.Read()
                    ' commands is filled one slot below cmdindex: the full name of the word at
                    ' position 7 goes to commands(6), and its index goes to cmdindex(7), which the
                    ' deeper queries read.
                    commands(6) = rd("command")
                    cmdindex(7) = rd("cmd_index")
                    ' UBound(cmd_typed_split) > 7 means more words follow position 7, so the next
                    ' word is resolved. UBound = 7 means the word at position 7 is the last one
                    ' typed, so help is built for it.
                    If rd("nextlevel") = True And UBound(cmd_typed_split) > 7 Then

                        cmdindex(7) = rd("cmd_index")
                        leaf_stmt = rd("leaf_stmt")

                        ' Moves on to match the word at position 8 against commands8 under the
                        ' index just stored.
                        check_help_commandineighthlevel(cmd_typed, leaf_stmt)
                    ElseIf rd("nextlevel") = False And UBound(cmd_typed_split) = 7 Then

                        ' The word at position 7 is the last one typed and has no further level,
                        ' so the only help entry offered is "carriage return".
                        cmd_help += vbCrLf & "carriage return"
                        cmd_help += cmd_help_nxtlvl

                    ElseIf rd("nextlevel") = True And UBound(cmd_typed_split) = 7 Then

                        ' The word at position 7 is the last one typed and has children, so the
                        ' commands8 rows under it are listed.
                        leaf_stmt = rd("leaf_stmt")
                        Dim nxtcmdhrchy As Boolean = rd("nextcmd_same_hierarchy")

                        cmd_help = check_nextlevelhelpcommand_forseventhlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)

                    ElseIf rd("nextlevel") = False And UBound(cmd_typed_split) > 7 Then

                    End If
                    ' When the row has no next level but more words follow, no branch runs and the
                    ' reader is simply closed.
                    rd.Close()
            End Select

        End If

    End Sub
    ''' <summary>
    ''' Called when no command at position 7 matched by prefix. It tries each placeholder row under
    ''' the resolved path in turn until identfier_syntax_validate accepts the typed word.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseventhlevel(ByVal cmd_typed As String)
        Dim com As OleDbCommand
        Dim rd As OleDbDataReader
        ' "<%" selects only rows whose command text begins with "<", which are the placeholder
        ' entries of this level.
        Dim anglbrac_comd As String = "<%"
        Dim sql_cmd, identifier As String
        Dim leaf_stmt As Boolean
        Dim nxthrchy As Boolean
        Dim cmd_help_nxtlvl As String = ""

        ' It uses the same ancestor chain as the prefix query, but the placeholder pattern is a
        ' literal, so no parameter is bound.
        com = New OleDbCommand("SELECT * From commands7 WHERE commands7.command like " & "'" & anglbrac_comd & "' and ref in(SELECT commands6.cmd_index From " &
            "commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
            " like " & "'" & cmdindex(5) & "' " & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) &
            "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index " &
            " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))", Connection)
        rd = com.ExecuteReader()

        Do While (rd.Read = True)

            sql_cmd = rd("command")
            identifier = cmd_typed_split(7)

            ' Each placeholder row is tested against the typed word. Every branch leaves the
            ' loop on the first accepted row.
            If identfier_syntax_validate(sql_cmd, identifier) = True Then
                ' The typed value, not the placeholder text, is recorded as the command at this
                ' position.
                commands(6) = cmd_typed_split(7)
                ' A placeholder with no next level followed by further words ends the search
                ' without adding any help.
                If rd("nextlevel") = False And UBound(cmd_typed_split) >= 8 Then
                    Exit Do
                ElseIf rd("nextlevel") = True And UBound(cmd_typed_split) = 7 Then

                    ' The placeholder row's index becomes the parent for listing its commands8
                    ' children.
                    cmdindex(7) = rd("cmd_index")
                    leaf_stmt = rd("leaf_stmt")
                    nxthrchy = rd("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forseventhlevel(cmd_typed, leaf_stmt, nxthrchy)
                    Exit Do

                ElseIf rd("nextlevel") = False And UBound(cmd_typed_split) = 7 Then

                    ' The placeholder is the last word typed and has no further level, so only
                    ' "carriage return" is offered.
                    cmd_help += vbCrLf & "carriage return"
                    cmd_help += cmd_help_nxtlvl
                    Exit Do

                ElseIf rd("nextlevel") = True Then

                    ' More words follow the placeholder, so the word at position 8 is resolved
                    ' under this row's index.
                    cmdindex(7) = rd("cmd_index")
                    leaf_stmt = rd("leaf_stmt")
                    check_help_commandineighthlevel(cmd_typed, leaf_stmt)
                    Exit Do

                End If
            End If

        Loop
        ' If no row accepted the word, cmd_help is left as it was and the caller's syntax-error
        ' status stands.
        rd.Close()
    End Sub
    ''' <summary>
    ''' Lists the commands8 children of cmdindex(7) into cmd_help, using the same edit-mode prefix,
    ''' leaf filter, "end_cmd" rendering and 40-column padding as the level-7 lister.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseventhlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim com As OleDbCommand
        Dim rd As OleDbDataReader
        Dim cr As String = ""

        ' The full commands8 table is read in command order and filtered in the loop by ref.
        com = New OleDbCommand("SELECT * From commands8 order by commands8.command ", Connection)
        rd = com.ExecuteReader()
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help += vbCrLf & "carriage return"
            cmd_help += cr
        End If

        Do While (rd.Read() = True)
            ' A row is kept only when its ref equals cmdindex(7), which handle_help set to the
            ' resolved or placeholder row at position 7.
            If rd("ref") = cmdindex(7) And (rd("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If rd("command") = "end_cmd" Then
                    cmd_help += vbCrLf & "carriage return"
                Else
                    cmd_help += vbCrLf & rd("command")
                End If
                ' The description is padded to the same 40-character column as the other levels.
                cmd_help += Space(40 - Len(rd("command"))) & rd("command_desc")

            End If
        Loop
        rd.Close()


        Return cmd_help
    End Function

    ''' <summary>
    ''' Resolves the word at position 8 in the same way as the level-7 check. Its query adds
    ''' commands7 to the ancestor chain and reads cmdindex(1) through cmdindex(7).
    ''' </summary>
    Private Sub check_help_commandineighthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        ' The word is matched by prefix, as at position 7.
        Dim cmd_to_check As String = cmd_typed_split(8) & "%"
        Dim cmd_sqlcheck As String = ""
        Dim com As OleDbCommand
        Dim rd As OleDbDataReader
        Dim cmd_help_nxtlvl As String = ""

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' This ancestor chain is one level deeper than at level 7, so every index from 1 to 7
            ' must already be set.
            cmd_sqlcheck = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From " &
            "commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
            " like " & "'" & cmdindex(5) & "'" & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) &
            "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index " &
            " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "

            com = New OleDbCommand(cmd_sqlcheck, Connection)
            com.Parameters.AddWithValue("?", cmd_to_check)
            rd = com.ExecuteReader()
            Dim rec_cnt As Integer
            Do While (rd.Read() = True)
                rec_cnt += 1
            Loop
            rd.Close()
            ' As before, 0 leads to the placeholder check, exactly 1 is resolved, and 2 or more
            ' add nothing.
            Select Case rec_cnt
                Case 0
                    cmd_status = "syntax error, expecting <identifier>."
                    anglebrac_checkfor_helpcmdineighthlevel(cmd_typed)
                Case Is < 2
                    com = New OleDbCommand(cmd_sqlcheck, Connection)
                    com.Parameters.AddWithValue("?", cmd_to_check)
                    rd = com.ExecuteReader()
                    rd.Read()
                    ' The name goes to commands(7) and the index to cmdindex(8), keeping the same
                    ' one-slot offset.
                    commands(7) = rd("command")
                    cmdindex(8) = rd("cmd_index")
                    ' Continues to position 9 only when this row has a next level and more words
                    ' were typed.
                    If rd("nextlevel") = True And UBound(cmd_typed_split) > 8 Then

                        cmdindex(8) = rd("cmd_index")
                        leaf_stmt = rd("leaf_stmt")

                        check_help_commandinninethlevel(cmd_typed, leaf_stmt)

                    ElseIf rd("nextlevel") = False And UBound(cmd_typed_split) = 8 Then

                        ' The word at position 8 is the last one typed and the command ends here,
                        ' so only "carriage return" is listed.
                        cmd_help += vbCrLf & "carriage return"
                        cmd_help += cmd_help_nxtlvl

                    ElseIf rd("nextlevel") = True And UBound(cmd_typed_split) = 8 Then

                        leaf_stmt = rd("leaf_stmt")
                        Dim nxtcmdhrchy As Boolean = rd("nextcmd_same_hierarchy")

                        ' Lists the commands9 rows under cmdindex(8).
                        cmd_help = check_nextlevelhelpcommand_foreighthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)


                    ElseIf rd("nextlevel") = False And UBound(cmd_typed_split) > 8 Then

                    End If
                    rd.Close()
            End Select

        End If

    End Sub
    ''' <summary>
    ''' Placeholder fallback for the word at position 8, which works like the level-7 version but
    ''' against commands8.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineighthlevel(ByVal cmd_typed As String)
        Dim com As OleDbCommand
        Dim rd As OleDbDataReader
        Dim anglbrac_comd As String = "<%"
        Dim sql_cmd, identifier As String
        Dim leaf_stmt As Boolean
        Dim nxthrchy As Boolean
        Dim cmd_help_nxtlvl As String = ""

        ' The "<" pattern is embedded literally, and the ancestor indexes 1 to 7 restrict which
        ' placeholder rows are tried.
        com = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like " & "'" & anglbrac_comd & "' and ref in(SELECT commands7.cmd_index From " &
            "commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index" &
            " like " & "'" & cmdindex(5) & "' " & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) &
            "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index " &
            " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", Connection)
        rd = com.ExecuteReader()

        Do While (rd.Read = True)

            sql_cmd = rd("command")
            identifier = cmd_typed_split(8)

            If identfier_syntax_validate(sql_cmd, identifier) = True Then
                ' The user's own text at position 8 is recorded, not the placeholder.
                commands(7) = cmd_typed_split(8)
                ' A placeholder with no next level followed by more words stops without adding
                ' help.
                If rd("nextlevel") = False And UBound(cmd_typed_split) >= 9 Then
                    Exit Do
                ElseIf rd("nextlevel") = True And UBound(cmd_typed_split) = 8 Then

                    ' Records the placeholder's index so that its commands9 children can be
                    ' listed.
                    cmdindex(8) = rd("cmd_index")
                    leaf_stmt = rd("leaf_stmt")
                    nxthrchy = rd("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_foreighthlevel(cmd_typed, leaf_stmt, nxthrchy)
                    Exit Do

                ElseIf rd("nextlevel") = False And UBound(cmd_typed_split) = 8 Then

                    cmd_help += vbCrLf & "carriage return"
                    cmd_help += cmd_help_nxtlvl
                    Exit Do

                ElseIf rd("nextlevel") = True Then

                    ' More words follow, so resolution continues at position 9 under this
                    ' placeholder.
                    cmdindex(8) = rd("cmd_index")
                    leaf_stmt = rd("leaf_stmt")
                    check_help_commandinninethlevel(cmd_typed, leaf_stmt)
                    Exit Do

                End If
            End If

        Loop
        ' No accepted row leaves cmd_help unchanged.
        rd.Close()
    End Sub
    ''' <summary>
    ''' Lists the commands9 children of cmdindex(8) into cmd_help, with the same edit-mode prefix,
    ''' filtering and column padding as the other listers.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_foreighthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim com As OleDbCommand
        Dim rd As OleDbDataReader
        Dim cr As String = ""

        com = New OleDbCommand("SELECT * From commands9 order by commands9.command ", Connection)
        rd = com.ExecuteReader()
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help += vbCrLf & "carriage return"
            cmd_help += cr
        End If

        Do While (rd.Read() = True)
            ' Only rows under cmdindex(8) are kept, and leaf rows are left out in edit mode.
            If rd("ref") = cmdindex(8) And (rd("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If rd("command") = "end_cmd" Then
                    cmd_help += vbCrLf & "carriage return"
                Else
                    cmd_help += vbCrLf & rd("command")
                End If
                ' For example, "vlan" (4 characters) is followed by 36 spaces before its
                ' description.
                cmd_help += Space(40 - Len(rd("command"))) & rd("command_desc")

            End If
        Loop
        rd.Close()

        Return cmd_help
    End Function

    ''' <summary>
    ''' Resolves the word at position 9 against commands9 under the path held in cmdindex(1) through
    ''' cmdindex(8).
    ''' </summary>
    Private Sub check_help_commandinninethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        ' The word at position 9 becomes a prefix pattern.
        Dim cmd_to_check As String = cmd_typed_split(9) & "%"
        Dim cmd_sqlcheck As String = ""
        Dim com As OleDbCommand
        Dim rd As OleDbDataReader
        Dim cmd_help_nxtlvl As String = ""

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' This is the deepest ancestor chain shown. It checks every level from 8 back to 1
            ' before a commands9 row can match.
            cmd_sqlcheck = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From " &
            "commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index" &
            " like " & "'" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) &
            "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index" &
            " From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index" &
            " like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "

            com = New OleDbCommand(cmd_sqlcheck, Connection)
            com.Parameters.AddWithValue("?", cmd_to_check)
            rd = com.ExecuteReader()
            Dim rec_cnt As Integer
            Do While (rd.Read() = True)
                rec_cnt += 1
            Loop
            rd.Close()
            Select Case rec_cnt
                ' Unlike levels 7 and 8, no syntax-error status is set here before the placeholder
                ' check.
                Case 0
                    anglebrac_checkfor_helpcmdinninethlevel(cmd_typed)
                ' Exactly one match is resolved, and several matches add nothing to cmd_help.
                Case Is < 2
                    com = New OleDbCommand(cmd_sqlcheck, Connection)
                    com.Parameters.AddWithValue("?", cmd_to_check)
                    rd = com.ExecuteReader()
                    rd.Read()
                    ' The name goes to commands(8) and the index to cmdindex(9), which the
                    ' tenth-level check and the ninth-level lister take as their parent.
                    commands(8) = rd("command")
                    cmdindex(9) = rd("cmd_index")
                    ' Continues to check_help_commandintenthlevel only when more words follow
                    ' position 9 and this row has a next level.
                    If rd("nextlevel") = True And UBound(cmd_typed_split) > 9 Then

                        cmdindex(9) = rd("cmd_index")
                        leaf_stmt = rd("leaf_stmt")

                        check_help_commandintenthlevel(cmd_typed, leaf_stmt)

                    ElseIf rd("nextlevel") = False And UBound(cmd_typed_split) = 9 Then

                        ' The word at position 9 is the last one typed and has no further level,
                        ' so "carriage return" is the only entry offered.
                        cmd_help += vbCrLf & "carriage return"
                        cmd_help += cmd_help_nxtlvl

                    ElseIf rd("nextlevel") = True And UBound(cmd_typed_split) = 9 Then

                        leaf_stmt = rd("leaf_stmt")
                        Dim nxtcmdhrchy As Boolean = rd("nextcmd_same_hierarchy")

                        ' The children of the matched row are listed by
                        ' check_nextlevelhelpcommand_forninethlevel, whose result replaces
                        ' cmd_help.
                        cmd_help = check_nextlevelhelpcommand_forninethlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)


                    ElseIf rd("nextlevel") = False And UBound(cmd_typed_split) > 9 Then

                    End If
                    ' The reader opened for the single match is closed here after any branch,
                    ' including the case where no branch applies.
                    rd.Close()
            End Select

        End If

    End Sub

End Module
