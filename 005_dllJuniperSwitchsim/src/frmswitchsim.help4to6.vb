' Builds help text for a partly typed command line by matching its words at indexes 4, 5 and 6 of
' cmd_typed_split against the commands4, commands5 and commands6 tables, where each row points to
' its parent row through ref and cmd_index. Each check_help_commandin…level method counts prefix
' matches for its word under the parent chain held in cmdindex. When nothing matches, it falls
' back to rows whose command starts with '<'. On a single match it records the row in commands and
' cmdindex, then either descends a level, appends a "carriage return" line, or lists the child
' rows through a check_nextlevelhelpcommand method. All text is appended to the shared cmd_help
' and is never reset here. cmdindex(1) to cmdindex(3) must already hold the earlier levels'
' matches, because every query filters on them.
Imports System.Data.OleDb

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the fourth-level commands that can follow the third-level match. It scans all of
    ''' commands4 in name order and keeps rows whose ref equals cmdindex(3). It appends each kept
    ''' row to cmd_help and returns the accumulated cmd_help.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forthirdlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean)
        Dim Cmd_comp As New OleDbCommand("SELECT * From commands4 order by commands4.command ", con)
        Dim reader As OleDbDataReader = Cmd_comp.ExecuteReader
        Dim cr As String = ""

        ' In edit mode, when a space has been typed, the current command is not a leaf, and no
        ' sibling-level command follows, a "carriage return" choice is offered ahead of the child
        ' list.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help += (vbCrLf + "carriage return")
            cmd_help += cr

        End If
        
        Do While reader.Read()
            ' In edit mode, leaf-statement children are left out. For any other first word, every
            ' child of cmdindex(3) is listed.
            If reader("ref") = cmdindex(3) And (reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                ' An "end_cmd" row marks that the command may end here, so it is shown as
                ' "carriage return" instead of its raw name.
                If reader("command") = "end_cmd" Then
                    cmd_help += (vbCrLf + "carriage return")

                Else
                    cmd_help += (vbCrLf & reader("command"))
                End If
                ' Pads the name column to width 40 based on the stored command length. For
                ' example, "interfaces" (10 characters) gets 30 spaces. "end_cmd" is padded by 33
                ' spaces, so after the 15-character "carriage return" its description starts at
                ' column 48. A name over 40 characters gives Space a negative count, which raises
                ' an error.
                cmd_help += (Space(40 - Len(reader("command"))) & reader("command_desc"))

            End If
        Loop
        reader.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Resolves the word at index 4 against commands4 and decides whether to descend, offer
    ''' "carriage return", or list the next level's choices.
    ''' </summary>
    Private Sub check_help_commandinfourthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        ' The trailing % turns the typed word into a prefix pattern, so an abbreviation such as
        ' "int" matches every command starting with "int".
        Dim composition2 As String = cmd_typed_split(4) & "%"
        Dim Command_searching As String

        ' The nested IN subqueries restrict the candidates to rows whose parent chain is exactly
        ' the third, second and first level already matched. The indexes are placed into the SQL
        ' text, while the typed prefix goes through the ? parameter.
        Command_searching = "SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))"
        Dim cr As String = ""
        Dim nextlevel As Boolean
        Dim matchedcommand As Integer
        ' In edit mode, a leaf statement takes no further words, so nothing is added at this
        ' level.
        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then
        Else
            Dim Cmd_Command As New OleDbCommand(Command_searching, con)
            Cmd_Command.Parameters.AddWithValue("@command", composition2)
            Dim reader As OleDbDataReader = Cmd_Command.ExecuteReader

            ' The first reader only counts matches. A data reader is forward-only, so the query is
            ' run again below to read the single row.
            Do While reader.Read()
                matchedcommand += 1
            Loop
            reader.Close()
            ' No prefix match means the word may be a user-supplied value, so the rows starting
            ' with '<' under the same parent are tried instead. Two or more matches (an ambiguous
            ' prefix) add nothing.
            If matchedcommand = 0 Then
                anglebrac_checkfor_helpcmdinfourthlevel(cmd_typed)


            ElseIf matchedcommand < 2 And matchedcommand = 1 Then


                Dim Cmd_Command2 As New OleDbCommand(Command_searching, con)
                Cmd_Command2.Parameters.AddWithValue("@command", composition2)
                reader = Cmd_Command2.ExecuteReader
                reader.Read()
                ' Stores the full command name from the table, not the typed abbreviation,
                ' together with its index. The next level's subqueries use that index.
                commands(3) = reader("command")
                cmdindex(4) = reader("cmd_index")
                ' UBound above 4 means more words follow. For example, six typed words give UBound
                ' 5, so the fifth level is searched with word 5.
                If reader("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmdindex(4) = reader("cmd_index")
                    leaf_stmt = reader("leaf_stmt")
                    check_help_commandinfifthlevel(cmd_typed, leaf_stmt)

                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) = 4 Then

                    ' A command that is the last typed word and has no deeper level is complete,
                    ' so only "carriage return" is offered.
                    cmd_help += (vbCrLf + "carriage return")

                    cmd_help += cr
                ElseIf reader("nextlevel") = True And UBound(cmd_typed_split) = 4 Then
                    ' The command is the last typed word but has children, so its commands5
                    ' children are listed. The returned value is cmd_help itself with the list
                    ' appended.
                    leaf_stmt = reader("leaf_stmt")
                    Dim nxtcmdhrchy As Boolean = reader("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forfourthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)

                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) > 4 Then

                End If
                ' The other outcome, no deeper level while more words were typed, appends nothing.
                reader.Close()

            End If
        End If


    End Sub
    ''' <summary>
    ''' Matches word 4 against value rows (commands starting with '&lt;') under the current parent
    ''' chain. Each row is checked with identfier_syntax_validate against the typed word.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfourthlevel(ByVal cmd_typed As String)
        Dim anglebracket As String = "<%"
        Dim matchcmd, trimcmd As String
        Dim leaf_stmt As Boolean
        Dim cr As String = ""
        Dim nxtcmdhrchy As Boolean
        Dim reader As OleDbDataReader
        Dim Command_searching As String
        Command_searching = "SELECT * From commands4 WHERE commands4.command like '" & anglebracket & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "
        Dim Cmd_Command As New OleDbCommand(Command_searching, con)
        reader = Cmd_Command.ExecuteReader
        Do While reader.Read()
            matchcmd = reader("command")
            trimcmd = cmd_typed_split(4)
            If identfier_syntax_validate(matchcmd, trimcmd) Then
                ' The typed value itself is stored, since the row's name is only a pattern for it.
                commands(3) = cmd_typed_split(4)
                ' Extra words after a command with no deeper level leave the loop without adding
                ' help.
                If reader("nextlevel") = False And UBound(cmd_typed_split) >= 5 Then
                    Exit Do
                ElseIf reader("nextlevel") = True And UBound(cmd_typed_split) = 4 Then
                    cmdindex(4) = reader("cmd_index")
                    leaf_stmt = reader("leaf_stmt")
                    nxtcmdhrchy = reader("nextcmd_same_hierarchy")

                    cmd_help = check_nextlevelhelpcommand_forfourthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)
                    Exit Do

                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) = 4 Then
                    cmd_help += (vbCrLf + "carriage return")
                    cmd_help += cr
                    Exit Do

                ElseIf reader("nextlevel") = True Then
                    cmdindex(4) = reader("cmd_index")
                    leaf_stmt = reader("leaf_stmt")

                    check_help_commandinfifthlevel(cmd_typed, leaf_stmt)
                End If
            End If
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Same listing as the third-level version, but over commands5 and filtered by the fourth-level
    ''' match in cmdindex(4).
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forfourthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim Cmd_comp As New OleDbCommand("SELECT * From commands5 order by commands5.command ", con)
        Dim reader As OleDbDataReader = Cmd_comp.ExecuteReader
        Dim cr As String = ""

        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help += (vbCrLf + "carriage return")
            cmd_help += cr

        End If
        Do While reader.Read()
            ' Edit mode hides leaf-statement children, while any other first word lists every
            ' child of cmdindex(4).
            If reader("ref") = cmdindex(4) And (reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                If reader("command") = "end_cmd" Then
                    cmd_help += (vbCrLf + "carriage return")
                Else
                    cmd_help += (vbCrLf & reader("command"))
                End If
                ' The name column is 40 wide, computed from the stored name, so "end_cmd" rows pad
                ' by 33 spaces after "carriage return".
                cmd_help += (Space(40 - Len(reader("command"))) & reader("command_desc"))


            End If
        Loop
        reader.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Fifth-level counterpart of the fourth-level search. It uses word 5, commands5, and a parent
    ''' chain four levels deep from cmdindex(4) down to cmdindex(1).
    ''' </summary>
    Private Sub check_help_commandinfifthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim comp3 As String = cmd_typed_split(5) & "%"
        Dim reader As OleDbDataReader
        Dim Cmd_comp As OleDbCommand
        Dim cr As String = ""
        Dim nxtcmdhrchy As Boolean

        Dim Command_searching As String
        Dim matchedcommand As Integer
        Command_searching = "SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "
        ' In edit mode, a leaf statement accepts no further words, so nothing is added.
        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then
        Else

            Cmd_comp = New OleDbCommand(Command_searching, con)
            Cmd_comp.Parameters.AddWithValue("@command", comp3)
            reader = Cmd_comp.ExecuteReader
            ' Counts prefix matches only. One match continues, zero matches tries the '<' rows,
            ' and several matches add nothing.
            matchedcommand = 0
            Do While reader.Read()
                matchedcommand += 1
            Loop
            reader.Close()

            If matchedcommand = 0 Then
                anglebrac_checkfor_helpcmdinfifthlevel(cmd_typed)


            ElseIf matchedcommand < 2 And matchedcommand = 1 Then

                Dim Cmd_Command2 As New OleDbCommand(Command_searching, con)
                Cmd_Command2.Parameters.AddWithValue("@command", comp3)
                reader = Cmd_Command2.ExecuteReader
                reader.Read()
                ' Stores the full table name and the index that the sixth-level query filters on.
                commands(4) = reader("command")
                cmdindex(5) = reader("cmd_index")
                If reader("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = reader("cmd_index")
                    leaf_stmt = reader("leaf_stmt")
                    ' cmd_status is set before descending, so it stays at this value unless the
                    ' sixth level changes it.
                    cmd_status = "Command Not Found"
                    check_help_commandinsixthlevel(cmd_typed, leaf_stmt)

                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) = 5 Then

                    cmd_help += (vbCrLf + "carriage return")
                    cmd_help += cr
                ElseIf reader("nextlevel") = True And UBound(cmd_typed_split) = 5 Then
                    leaf_stmt = reader("leaf_stmt")
                    nxtcmdhrchy = reader("nextcmd_same_hierarchy")
                    ' Word 5 is the last one and the command has children, so its commands6
                    ' children are listed.
                    cmd_help = check_nextlevelhelpcommand_forfifthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)


                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) > 5 Then

                End If
                reader.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Value-row fallback for word 5. It has the same branch order as the fourth-level version and
    ''' stops at the first row that validates, except when descending further.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfifthlevel(ByVal cmd_typed As String)
        Dim anglebracket As String = "<%"
        Dim matchcmd, trimcmd As String
        Dim leaf_stmt, nxtcmdhrchy As Boolean
        Dim cr As String = ""


        Dim Command_searching As String
        Command_searching = "SELECT * From commands5 WHERE commands5.command like '" & anglebracket & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "
        Dim Cmd_Command As New OleDbCommand(Command_searching, con)
        Dim reader As OleDbDataReader
        reader = Cmd_Command.ExecuteReader
        Do While reader.Read()
            matchcmd = reader("command")
            trimcmd = cmd_typed_split(5)
            If identfier_syntax_validate(matchcmd, trimcmd) Then
                ' The typed value is kept as the command for this level.
                commands(4) = cmd_typed_split(5)

                If reader("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then
                    Exit Do
                ElseIf reader("nextlevel") = True And UBound(cmd_typed_split) = 5 Then
                    cmdindex(5) = reader("cmd_index")
                    leaf_stmt = reader("leaf_stmt")
                    nxtcmdhrchy = reader("nextcmd_same_hierarchy")

                    cmd_help = check_nextlevelhelpcommand_forfifthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)

                    Exit Do

                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    cmd_help += (vbCrLf + "carriage return")
                    cmd_help += cr
                    Exit Do

                ElseIf reader("nextlevel") = True Then
                    cmdindex(5) = reader("cmd_index")
                    leaf_stmt = reader("leaf_stmt")
                    check_help_commandinsixthlevel(cmd_typed, leaf_stmt)
                End If
            End If
        Loop
        reader.Close()
    End Sub
    ''' <summary>
    ''' Lists commands6 children of the fifth-level match in cmdindex(5), using the same name column
    ''' and edit-mode filtering as the other levels.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forfifthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim Cmd_comp As New OleDbCommand("SELECT * From commands6 order by commands6.command ", con)
        Dim reader As OleDbDataReader = Cmd_comp.ExecuteReader
        Dim cr As String = ""
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help += (vbCrLf + "carriage return")
            cmd_help += cr

        End If
        Do While reader.Read()
            ' Leaf-statement children are excluded only when the first typed word is "edit".
            If reader("ref") = cmdindex(5) And (reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If reader("command") = "end_cmd" Then
                    cmd_help += (vbCrLf + "carriage return")
                Else
                    cmd_help += (vbCrLf & reader("command"))
                End If
                cmd_help += (Space(40 - Len(reader("command"))) & reader("command_desc"))
            End If

        Loop
        reader.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Sixth-level search with word 6 against commands6, filtered by the five-level parent chain.
    ''' On one match with more words typed, it hands off to the seventh level.
    ''' </summary>
    Private Sub check_help_commandinsixthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim comp4 As String = cmd_typed_split(6) & "%"
        Dim reader As OleDbDataReader
        Dim Cmd_comp As OleDbCommand
        Dim matchedcommand As Integer
        Dim slash As String = ""
        Dim nxtcmdhrchy As Boolean

        Dim Command_searching As String
        Command_searching = "SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "
        ' In edit mode, a leaf statement ends the search with no added help.
        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then

        Else
            Cmd_comp = New OleDbCommand(Command_searching, con)
            Cmd_comp.Parameters.AddWithValue("@command", comp4)
            reader = Cmd_comp.ExecuteReader
            Do While reader.Read()
                matchedcommand += 1
            Loop
            reader.Close()

            ' Zero prefix matches fall back to the '<' value rows for this level, and several
            ' matches add nothing.
            If matchedcommand = 0 Then

                anglebrac_checkfor_helpcmdinsixthlevel(cmd_typed)


            ElseIf matchedcommand < 2 And matchedcommand = 1 Then

                Dim Cmd_Command2 As New OleDbCommand(Command_searching, con)
                Cmd_Command2.Parameters.AddWithValue("@command", comp4)
                reader = Cmd_Command2.ExecuteReader
                reader.Read()
                ' Records the matched name and index. The index is read again in the branches
                ' below, which leaves it unchanged.
                commands(5) = reader("command")
                cmdindex(6) = reader("cmd_index")

                If reader("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = reader("cmd_index")
                    leaf_stmt = reader("leaf_stmt")
                    ' Turns word 7 into a prefix pattern in the shared array before the seventh
                    ' level reads it, so the stored word keeps its trailing % afterwards.
                    cmd_typed_split(7) += "%"
                    check_help_commandinseventhlevel(cmd_typed, leaf_stmt)
                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) = 6 Then

                    ' The command is complete at the last typed word, so only "carriage return" is
                    ' offered.
                    cmd_help += (vbCrLf + "carriage return")
                    cmd_help += slash
                ElseIf reader("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    cmdindex(6) = reader("cmd_index")
                    leaf_stmt = reader("leaf_stmt")
                    nxtcmdhrchy = reader("nextcmd_same_hierarchy")
                    ' The last typed word has children, so the sixth-level listing is appended to
                    ' cmd_help.
                    cmd_help = check_nextlevelhelpcommand_forsixthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)


                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) > 6 Then

                End If
                reader.Close()

            End If
        End If
    End Sub

End Class
