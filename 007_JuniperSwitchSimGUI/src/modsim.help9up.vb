' Builds the "Possible completions" help text for the deepest words of a typed command (levels
' nine to eleven) by walking a tree of database tables, commands1 to commands11, through OleDb.
' Each row's ref holds its parent's cmd_index, and the nested subqueries tie every ancestor to the
' cmdindex value already chosen for that level, so cmdindex(1) to cmdindex(n-1) must be set before
' level n is queried. Word k of cmd_typed_split is matched against table commandsk, first as a
' typed prefix and, when nothing matches, against placeholder rows whose command starts with "<",
' which are checked by identfier_syntax_validate. Results accumulate in the shared cmd_help
' string, which Help_CmdMiddle resets and finally copies into cmd_status.
Imports System.Data.OleDb


Partial Module modsim



    ''' <summary>
    ''' Runs when word 9 matched no literal level-9 command: it tries each placeholder row under the
    ''' chosen level-8 entry and acts on the first one whose pattern accepts the typed word. Because
    ''' it reads cmd_typed_split(9), the split must hold at least ten words.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinninethlevel(ByVal cmd_typed As String)

        Dim comm1 As OleDbCommand
        Dim record1 As OleDbDataReader
        Dim cmd_db, cmd_typed1 As String
        ' "<%" selects only rows whose command begins with "<", meaning the placeholder entries,
        ' not literal keywords.
        Dim cmd As String = "<%"
        Dim display_text As String = ""

        ' Without wildcards, each "cmd_index like" clause acts as an exact match, so the chain
        ' narrows results to children of the one path already resolved at levels 1 to 8.
        comm1 = New OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & CStr(cmd) & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) ", Connection)
        record1 = comm1.ExecuteReader
        Do While record1.Read
            cmd_db = record1("command")
            cmd_typed1 = cmd_typed_split(9)
            ' Candidates are tried in reader order. The first placeholder that validates ends the
            ' loop through one of the branches below, and rows that fail validation are skipped.
            If (identfier_syntax_validate(cmd_db, cmd_typed1)) Then
                ' The typed value, not the placeholder name, is stored, so commands(k-1) always
                ' holds what the user entered for word k.
                commands(8) = cmd_typed_split(9)
                ' A placeholder with no children while more words follow means the input runs past
                ' the end of the tree, so nothing is added to the help.
                If (record1("nextlevel") = False And UBound(cmd_typed_split) >= 10) Then
                    Exit Do
                ElseIf (record1("nextlevel") = True And UBound(cmd_typed_split) = 9) Then
                    cmdindex(9) = record1("cmd_index")
                    Dim leaf_stmt As Boolean = record1("leaf_stmt")
                    Dim nextcmd_same_hierarchy As Boolean = record1("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forninethlevel(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)
                    Exit Do
                ElseIf (record1("nextlevel") = False And UBound(cmd_typed_split) = 9) Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & display_text
                    Exit Do
                ElseIf (record1("nextlevel") = True) Then
                    cmdindex(9) = record1("cmd_index")
                    Dim leaf_stmt As Boolean = record1("leaf_stmt")
                    check_help_commandintenthlevel(cmd_typed, leaf_stmt)
                    Exit Do
                End If
            End If
        Loop
        record1.Close()
    End Sub

    ''' <summary>
    ''' Lists every child of cmdindex(9) from commands10, sorted by name, one per line with its
    ''' description. It appends to cmd_help and also returns it, so the caller's assignment leaves
    ''' the text unchanged.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forninethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim command As OleDbCommand
        Dim record As OleDbDataReader
        Dim display_text As String = ""

        ' The whole table is read and filtered row by row below on ref, not in SQL.
        command = New OleDbCommand("SELECT * From commands10 order by commands10.command ", Connection)
        record = command.ExecuteReader

        ' In edit mode, a non-leaf entry that does not continue at the same level can itself be
        ' submitted, so "carriage return" is offered ahead of the child list.
        If (leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False) Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & display_text
        End If

        Do While record.Read
            ' In edit mode, leaf statements are left out of the list; in other modes, every child
            ' is shown.
            If (record("ref") = cmdindex(9) And (record("leaf_stmt") = False Or (cmd_typed_split(0) <> "edit"))) Then
                ' The row named "end_cmd" marks that the command may end here and is shown as
                ' "carriage return".
                If (record("command") = "end_cmd") Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & record("command")
                End If
                ' Pads to column 40 from the name's length; for example, a 12-character name gets
                ' 28 spaces before its description.
                cmd_help = cmd_help & Space(40 - Len(record("command"))) & record("command_desc")
            End If
        Loop
        record.Close()
        Return cmd_help
    End Function

    ''' <summary>
    ''' Resolves word 10 against commands10 under cmdindex(9). It does nothing in edit mode when the
    ''' level-9 entry is a leaf statement, since leaves take no further keywords there.
    ''' </summary>
    Private Sub check_help_commandintenthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)

        Dim record As OleDbDataReader
        ' The trailing "%" turns the typed word into a prefix match. An empty word, from a
        ' trailing space, becomes just "%" and matches every child.
        Dim cmd As String = cmd_typed_split(10) & "%"
        Dim sqlstr As String = ""
        Dim command As OleDbCommand
        Dim display_text As String = ""
        If (leaf_stmt = False Or (cmd_typed_split(0) <> "edit")) Then
            sqlstr = "SELECT * From commands10 WHERE commands10.command like '" & CStr(cmd) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "
            command = New OleDbCommand(sqlstr, Connection)
            record = command.ExecuteReader
            ' The reader is consumed only to count matches; the query is run again below to read
            ' the single row, because this reader has been closed.
            Dim recordcount As Integer
            Do While record.Read
                recordcount = recordcount + 1
            Loop
            record.Close()
            ' No prefix match falls back to the placeholder rows. With two or more matches the
            ' prefix is ambiguous, so neither branch runs and no completion is added.
            If (recordcount = 0) Then
                anglebrac_checkfor_helpcmdintenthlevel(cmd_typed)
            ElseIf (recordcount = 1) Then
                command = New OleDbCommand(sqlstr, Connection)
                record = command.ExecuteReader
                record.Read()
                commands(9) = record("command")
                cmdindex(10) = record("cmd_index")
                ' This is the same four-way choice as at level nine: go deeper, stop with a
                ' carriage return, list children, or add nothing when a leaf is followed by extra
                ' words.
                If (record("nextlevel") = True And UBound(cmd_typed_split) > 10) Then
                    cmdindex(10) = record("cmd_index")
                    Dim leaf_stmt1 As Boolean = record("leaf_stmt")
                    check_help_commandineleventhlevel(cmd_typed, leaf_stmt1)
                ElseIf (record("nextlevel") = False And UBound(cmd_typed_split) = 10) Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & display_text
                ElseIf (record("nextlevel") = True And UBound(cmd_typed_split) = 10) Then
                    Dim leaf_stmt1 As Boolean = record("leaf_stmt")
                    Dim nextcmd_same_hierarchy As Boolean = record("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_fortenthlevel(cmd_typed, leaf_stmt1, nextcmd_same_hierarchy)
                ElseIf (record("nextlevel") = False And UBound(cmd_typed_split) > 10) Then
                End If
                record.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves word 11 against commands11 under cmdindex(10). At this depth, a single prefix match
    ''' yields only "carriage return", whatever the row's nextlevel value, because no deeper table
    ''' is queried.
    ''' </summary>
    Private Sub check_help_commandineleventhlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)

        Dim record As OleDbDataReader
        Dim cmd As String = cmd_typed_split(11) & "%"
        Dim sqlstr As String = ""
        Dim command As OleDbCommand
        Dim display_text As String = ""
        If (leaf_stmt = False Or (cmd_typed_split(0) <> "edit")) Then
            sqlstr = "SELECT * From commands11 WHERE commands11.command like '" & CStr(cmd) & "' and ref in (Select commands10.cmd_index from commands10 where commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) "
            command = New OleDbCommand(sqlstr, Connection)
            record = command.ExecuteReader
            Dim recordcount As Integer
            Do While record.Read
                recordcount = recordcount + 1
            Loop
            record.Close()
            ' As at level ten, zero matches try the placeholders, and more than one match adds
            ' nothing.
            If (recordcount = 0) Then
                anglebrac_checkfor_helpcmdineleventhlevel(cmd_typed)
            ElseIf (recordcount = 1) Then
                command = New OleDbCommand(sqlstr, Connection)
                record = command.ExecuteReader
                record.Read()
                commands(10) = record("command")
                cmd_help = cmd_help & vbCrLf & "carriage return"
                cmd_help = cmd_help & display_text
                record.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works the same as the level-nine listing, but lists the children of cmdindex(10) from
    ''' commands11.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_fortenthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim command As OleDbCommand
        Dim record As OleDbDataReader
        Dim display_text As String = ""

        command = New OleDbCommand("SELECT * From commands11 order by commands11.command ", Connection)
        record = command.ExecuteReader

        ' Offers "carriage return" first for an edit-mode non-leaf entry that does not continue at
        ' the same level.
        If (leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False) Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & display_text
        End If

        Do While record.Read
            ' Filtering on ref in code picks out the children of the level-10 entry; in edit mode,
            ' leaf statements are dropped.
            If (record("ref") = cmdindex(10) And (record("leaf_stmt") = False Or (cmd_typed_split(0) <> "edit"))) Then
                If (record("command") = "end_cmd") Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & record("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(record("command"))) & record("command_desc")
            End If
        Loop
        record.Close()
        Return cmd_help
    End Function

    ''' <summary>
    ''' Tries the level-11 placeholders under cmdindex(10) when word 11 matched no literal command.
    ''' It only ever adds "carriage return", for a childless placeholder given as the last word.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineleventhlevel(ByVal cmd_typed As String)

        Dim comm As OleDbCommand
        Dim record As OleDbDataReader
        Dim cmd_db, cmd_typed1 As String
        Dim cmd As String = "<%"
        Dim display_text As String = ""

        comm = New OleDbCommand("SELECT * From commands11 WHERE commands11.command like '" & CStr(cmd) & "' and ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) ", Connection)
        record = comm.ExecuteReader
        Do While record.Read
            cmd_db = record("command")
            cmd_typed1 = cmd_typed_split(11)
            If (identfier_syntax_validate(cmd_db, cmd_typed1)) Then
                commands(10) = cmd_typed_split(11)
                ' Here UBound >= 12 means words follow the deepest level handled, so the walk
                ' stops silently.
                If (record("nextlevel") = False And UBound(cmd_typed_split) >= 12) Then
                    Exit Do
                ElseIf (record("nextlevel") = True And UBound(cmd_typed_split) = 11) Then
                    Exit Do
                ElseIf (record("nextlevel") = False And UBound(cmd_typed_split) = 11) Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & display_text
                    Exit Do
                End If
            End If
        Loop
        record.Close()
    End Sub

    ''' <summary>
    ''' Tries the level-10 placeholders under cmdindex(9) for word 10, mirroring the level-nine
    ''' version.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintenthlevel(ByVal cmd_typed As String)

        Dim comm As OleDbCommand
        Dim record As OleDbDataReader
        Dim cmd_db, cmd_typed1 As String
        Dim cmd As String = "<%"
        Dim display_text As String = ""

        comm = New OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & CStr(cmd) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) ", Connection)
        record = comm.ExecuteReader
        Do While record.Read
            cmd_db = record("command")
            cmd_typed1 = cmd_typed_split(10)
            If (identfier_syntax_validate(cmd_db, cmd_typed1)) Then
                commands(9) = cmd_typed_split(10)
                ' A placeholder with children while more words follow matches none of these
                ' branches, so the loop goes on to the next placeholder row instead of descending.
                If (record("nextlevel") = False And UBound(cmd_typed_split) >= 11) Then
                    Exit Do
                ElseIf (record("nextlevel") = True And UBound(cmd_typed_split) = 10) Then
                    cmdindex(10) = record("cmd_index")
                    Dim leaf_stmt As Boolean = record("leaf_stmt")
                    Dim nextcmd_same_hierarchy As Boolean = record("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_fortenthlevel(cmd_typed, leaf_stmt, nextcmd_same_hierarchy)
                    Exit Do
                ElseIf (record("nextlevel") = False And UBound(cmd_typed_split) = 10) Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & display_text
                    Exit Do
                End If
            End If
        Loop
        record.Close()
    End Sub

    ''' <summary>
    ''' Entry point for help requested partway through a command. It resets the shared state, splits
    ''' the input into words and starts the level walk at word 1, so cmd_typed_banner needs at least
    ''' two space-separated words on that path.
    ''' </summary>
    Public Sub Help_CmdMiddle(ByVal cmd_typed_banner As String, ByVal cmd_typed As String)
        ' This header doubles as the "nothing found" marker tested at the end.
        cmd_help = vbCrLf & "Possible completions:"
        Dim cmd_stmt_userinput_arry() As String
        Dim x As Integer
        cmd_response = ""
        ' Clears the typed words left from an earlier request so that stale values do not carry
        ' into this walk.
        For x = 0 To 9
            commands(x) = ""
        Next
        ' In "om" mode, the "omcmd " prefix makes the first word select the branch of the tree
        ' used for that mode.
        If (mode = "om") Then
            cmd_typed_banner = "omcmd " & cmd_typed_banner
        End If
        ' Doubling single quotes keeps the typed text from ending the single-quoted SQL literals
        ' built from it. A "[" would open a character list in a LIKE pattern, so it is written
        ' "[[]", which matches it literally, before any pattern is built.
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''")
        cmd_typed_banner = Replace(cmd_typed_banner, "[", "[[]")
        ' Splitting on single spaces means two spaces in a row yield an empty word, and an empty
        ' word prefix-matches everything.
        cmd_typed_split = Split(cmd_typed_banner, " ")
        cmd_stmt_userinput_arry = Split(cmd_typed_banner, " ")
        ' In "cm" mode, a request without a space is handed to the first-level help, flagged
        ' through Hlp_CmdMid, and the walk below is skipped.
        If (mode = "cm") Then
            If (InStr(cmd_typed, " ") = 0) Then
                Hlp_CmdMid = True
                Help_Conf_FirstLevel(cmd_typed)
                Exit Sub
            End If
        End If
        check_help_commandinfirstlevel_withoutspace(cmd_stmt_userinput_arry(1))
        cmd_status = cmd_help
        ' If no level appended anything, cmd_help still equals the header, so a "not available"
        ' line is added instead.
        If (cmd_status = vbCrLf & "Possible completions:") Then
            cmd_status = cmd_status & vbCrLf & "Commands Not Available"
        End If
    End Sub

End Module
