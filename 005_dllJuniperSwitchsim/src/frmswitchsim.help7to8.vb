' Builds the simulator's help listing for the sixth to eighth words of a typed command by walking
' a tree of tables, commands6 to commands9, in which each row points to its parent row through
' ref. Word k of cmd_typed_split is looked up in table commandsk under the parents already fixed
' in cmdindex(1) to cmdindex(k-1). A match stores the row's cmd_index in cmdindex(k) and the word
' in commands(k-1). The seventh- and eighth-level check methods match a word by prefix and fall
' back to their anglebrac_ partner when no keyword matches. Each path then does one of three
' things: it descends a level while more words follow, lists the next level's children through a
' check_nextlevelhelpcommand_for… function when the word is the last one, or offers "carriage
' return" when the command can end there. All text is appended to the shared cmd_help string, so
' cmdindex for the earlier levels must be filled before these methods run.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles word 6 when it must be a typed value rather than a keyword, using the placeholder
    ''' rows of commands6 under the parents in cmdindex(1) to cmdindex(5).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinsixthlevel(ByVal cmd_typed As String)

        Dim anglebracreader As OleDbDataReader
        Dim anglebraccmd As OleDbCommand
        Dim anglebraccheck As String
        Dim anglebracparam As String
        Dim anglebracskipopt As Boolean
        Dim anglebracredirectopt As Boolean
        Dim anglebracgroupsyntax As String


        ' With the % wildcard, LIKE selects only rows whose command text starts with "<", which
        ' are the placeholder entries rather than fixed keywords.
        anglebraccheck = "<" + "%"
        anglebracgroupsyntax = ""
        ' Each cmdindex value is pasted in without wildcards, so each nested LIKE works as an
        ' equality test on the parent chain from cmdindex(5) back to cmdindex(1).
        anglebraccmd = New OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & anglebraccheck & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) ", con)
        anglebracreader = anglebraccmd.ExecuteReader

        ' Rows are tried in reader order. The first row that identfier_syntax_validate accepts
        ' decides the outcome, because every branch leaves the loop. If no row is accepted,
        ' cmd_help stays as it was.
        While anglebracreader.Read
            anglebracparam = anglebracreader("command")

            If identfier_syntax_validate(anglebracparam, cmd_typed_split(6)) = True Then
                ' The typed value itself is kept, because the row's command text is only a
                ' placeholder.
                commands(5) = cmd_typed_split(6)
                ' UBound is the index of the last word, so 7 or more means further words follow a
                ' placeholder that has no children. The loop ends with nothing added to the help.
                If anglebracreader("nextlevel") = False And UBound(cmd_typed_split) >= 7 Then
                    Exit While
                ElseIf anglebracreader("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    ' Word 6 is the last word and the row has children, so its index is recorded
                    ' for the lister to filter commands7 by ref.
                    cmdindex(6) = anglebracreader("cmd_index")
                    anglebracskipopt = anglebracreader("leaf_stmt")
                    anglebracredirectopt = anglebracreader("nextcmd_same_hierarchy")
                    ' The function appends to cmd_help and also returns it, so this assignment
                    ' keeps the text it added.
                    cmd_help = check_nextlevelhelpcommand_forsixthlevel(cmd_typed, anglebracskipopt, anglebracredirectopt)

                    Exit While
                ElseIf anglebracreader("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    ' Word 6 is the last word and there are no children, so the command can be
                    ' ended here and only the carriage return entry is offered.
                    ' anglebracgroupsyntax is set to "" above, so the next line adds nothing.
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                    cmd_help = cmd_help + anglebracgroupsyntax
                    Exit While
                ElseIf anglebracreader("nextlevel") = True Then

                    ' The remaining case is a row with children while more words follow (UBound is
                    ' at least 7 once word 6 has been read), so the method descends to the seventh
                    ' level with this row as parent.
                    cmdindex(6) = anglebracreader("cmd_index")
                    anglebracskipopt = anglebracreader("leaf_stmt")
                    check_help_commandinseventhlevel(cmd_typed, anglebracskipopt)
                    Exit While


                End If

            End If

        End While

        anglebracreader.Close()
    End Sub
    ''' <summary>
    ''' Appends the children of the sixth-level row in cmdindex(6) to cmd_help as a two-column list
    ''' and returns the result.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forsixthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim nxtlvlreader As OleDbDataReader
        Dim nxtlvlcmd As OleDbCommand
        Dim groupsyntax As String
        groupsyntax = ""
        ' The whole commands7 table is read in command order and filtered by parent inside the
        ' loop, which keeps the listing alphabetical.
        nxtlvlcmd = New OleDbCommand("SELECT * From commands7 order by commands7.command ", con)
        nxtlvlreader = nxtlvlcmd.ExecuteReader

        ' When the first word is "edit", the line holds more than one word, and the row is neither
        ' a leaf_stmt nor flagged by nextcmd_same_hierarchy, "carriage return" is listed before
        ' the children.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And (InStr(cmd_typed, " ") <> 0) And nxtcmdhrchy = False Then
            cmd_help = cmd_help + vbCrLf + "carriage return"
            cmd_help = cmd_help + groupsyntax
        End If

        While nxtlvlreader.Read = True
            ' Only children of cmdindex(6) are listed. When the first word is "edit", children
            ' flagged leaf_stmt are hidden.
            If nxtlvlreader("ref") = cmdindex(6) And (nxtlvlreader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                ' An end_cmd child marks that the command may end at this point, and it is shown
                ' as "carriage return" instead of its name.
                If nxtlvlreader("command") = "end_cmd" Then

                    cmd_help = cmd_help + vbCrLf + "carriage return"

                Else

                    cmd_help = cmd_help + vbCrLf & nxtlvlreader("command")

                End If

                ' The padding is worked out from the stored command length, so a 9-character name
                ' gets 31 spaces and its description starts after 40 characters.
                cmd_help = cmd_help + Space(40 - Len(nxtlvlreader("command"))) & nxtlvlreader("command_desc")
            End If

        End While
        nxtlvlreader.Close()
        check_nextlevelhelpcommand_forsixthlevel = cmd_help
    End Function

    ''' <summary>
    ''' Matches word 7 as a keyword in commands7 under the parents in cmdindex(1) to cmdindex(6),
    ''' then descends, lists children or offers a line end.
    ''' </summary>
    Private Sub check_help_commandinseventhlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)

        ' The trailing % turns the lookup into a prefix match, so abbreviations count. For
        ' example, "int%" matches both "interface" and "internal", which gives two rows.
        Dim commandcheck As String = cmd_typed_split(7) + "%"
        Dim cmdquery As String = ""
        Dim valuesreader As OleDbDataReader
        Dim identifiercount As Integer
        Dim groupsyntax As String = ""


        ' The typed word goes through the single ? parameter, while the ancestor indexes are
        ' pasted into the text as in the placeholder queries.
        cmdquery = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "


        ' In edit mode, a parent flagged leaf_stmt stops the lookup, and nothing is appended.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            Dim valuescmd As New OleDbCommand(cmdquery, con)
            ' OleDb binds parameters by position, so the name "@command" only labels the single ?
            ' in the query.
            valuescmd.Parameters.AddWithValue("@command", commandcheck)
            valuesreader = valuescmd.ExecuteReader
            ' This pass only counts the matches and uses up the reader, which is why the query is
            ' run a second time below to read the row.
            While valuesreader.Read()
                identifiercount = identifiercount + 1
            End While
            valuesreader.Close()
            ' When no keyword matches, the status is set to the identifier error first, and then
            ' placeholder rows are tried for the same word.
            If identifiercount = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                anglebrac_checkfor_helpcmdinseventhlevel(cmd_typed)
            ElseIf identifiercount < 2 Then
                If identifiercount = 1 Then
                    Dim scmd As New OleDbCommand(cmdquery, con)
                    scmd.Parameters.AddWithValue("@command", commandcheck)
                    valuesreader = scmd.ExecuteReader
                    valuesreader.Read()
                    ' The full stored name is kept, so an abbreviation typed as "interf" is
                    ' recorded as "interface" in commands(6).
                    commands(6) = valuesreader("command")
                    cmdindex(7) = valuesreader("cmd_index")
                    ' The row has children and more words follow, so the method continues at the
                    ' eighth level with this row as parent.
                    If valuesreader("nextlevel") = True And UBound(cmd_typed_split) > 7 Then

                        cmdindex(7) = valuesreader("cmd_index")
                        leaf_stmt = valuesreader("leaf_stmt")
                        check_help_commandineighthlevel(cmd_typed, leaf_stmt)


                    ElseIf valuesreader("nextlevel") = False And UBound(cmd_typed_split) = 7 Then

                        ' This is the last word and the row has no children, so only the line end
                        ' is offered. groupsyntax is "" here.
                        cmd_help = cmd_help + vbCrLf + "carriage return"
                        cmd_help = cmd_help + groupsyntax


                    ElseIf valuesreader("nextlevel") = True And UBound(cmd_typed_split) = 7 Then

                        ' This is the last word and the row has children, so commands8 is listed.
                        ' redirectleaf decides whether "carriage return" is shown first in edit
                        ' mode.
                        leaf_stmt = valuesreader("leaf_stmt")
                        Dim redirectleaf As Boolean
                        redirectleaf = valuesreader("nextcmd_same_hierarchy")
                        cmd_help = check_nextlevelhelpcommand_forseventhlevel(cmd_typed, leaf_stmt, redirectleaf)

                    ElseIf valuesreader("nextlevel") = False And UBound(cmd_typed_split) > 7 Then

                    End If

                    ' The reader stays open through the nested calls above and is closed only
                    ' after they return.
                    valuesreader.Close()

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Seventh-level counterpart of the placeholder search. It validates word 7 against the "&lt;"
    ''' rows of commands7 under cmdindex(1) to cmdindex(6) and records the value in commands(6).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseventhlevel(ByVal cmd_typed As String)

        Dim anglebracreader As OleDbDataReader
        Dim anglebraccmd As OleDbCommand
        Dim anglebraccheck As String
        Dim anglebracparam As String
        Dim anglebracskipopt As Boolean
        Dim anglebracredirectopt As Boolean
        Dim anglebracgroupsyntax As String


        anglebraccheck = "<" + "%"
        anglebracgroupsyntax = ""
        anglebraccmd = New OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & anglebraccheck & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))", con)
        anglebracreader = anglebraccmd.ExecuteReader

        While anglebracreader.Read
            anglebracparam = anglebracreader("command")

            ' Only a placeholder row whose syntax check accepts word 7 is used, and the first such
            ' row ends the loop.
            If identfier_syntax_validate(anglebracparam, cmd_typed_split(7)) = True Then
                commands(6) = cmd_typed_split(7)
                ' The placeholder has no children but words follow, so nothing is added.
                If anglebracreader("nextlevel") = False And UBound(cmd_typed_split) >= 8 Then
                    Exit While
                ElseIf anglebracreader("nextlevel") = True And UBound(cmd_typed_split) = 7 Then
                    ' Word 7 is the last word and has children, so commands8 is listed under this
                    ' row's index.
                    cmdindex(7) = anglebracreader("cmd_index")
                    anglebracskipopt = anglebracreader("leaf_stmt")
                    anglebracredirectopt = anglebracreader("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forseventhlevel(cmd_typed, anglebracskipopt, anglebracredirectopt)

                    Exit While
                ElseIf anglebracreader("nextlevel") = False And UBound(cmd_typed_split) = 7 Then
                    ' Word 7 is the last word and there are no children, so only the line end is
                    ' offered.
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                    cmd_help = cmd_help + anglebracgroupsyntax
                    Exit While
                ElseIf anglebracreader("nextlevel") = True Then

                    ' The row has children and at least word 8 exists, so the method continues at
                    ' the eighth level.
                    cmdindex(7) = anglebracreader("cmd_index")
                    anglebracskipopt = anglebracreader("leaf_stmt")
                    check_help_commandineighthlevel(cmd_typed, anglebracskipopt)
                    Exit While


                End If

            End If

        End While

        anglebracreader.Close()
    End Sub
    ''' <summary>
    ''' Appends the children of the seventh-level row in cmdindex(7), read from commands8, to
    ''' cmd_help and returns the result. The formatting rules match the sixth-level lister.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseventhlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim nxtlvlreader As OleDbDataReader
        Dim nxtlvlcmd As OleDbCommand
        Dim groupsyntax As String
        groupsyntax = ""
        nxtlvlcmd = New OleDbCommand("SELECT * From commands8 order by commands8.command ", con)
        nxtlvlreader = nxtlvlcmd.ExecuteReader

        ' Edit mode with more than one word, a parent that is not a leaf_stmt, and no
        ' nextcmd_same_hierarchy flag puts "carriage return" at the top of the list.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And (InStr(cmd_typed, " ") <> 0) And nxtcmdhrchy = False Then
            cmd_help = cmd_help + vbCrLf + "carriage return"
            cmd_help = cmd_help + groupsyntax
        End If

        While nxtlvlreader.Read = True
            ' Only rows under cmdindex(7) are listed, and leaf_stmt rows are left out when the
            ' first word is "edit".
            If nxtlvlreader("ref") = cmdindex(7) And (nxtlvlreader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If nxtlvlreader("command") = "end_cmd" Then

                    cmd_help = cmd_help + vbCrLf + "carriage return"

                Else

                    cmd_help = cmd_help + vbCrLf & nxtlvlreader("command")

                End If

                ' Descriptions line up after 40 characters counted from the stored name, so a
                ' 4-character name gets 36 spaces.
                cmd_help = cmd_help + Space(40 - Len(nxtlvlreader("command"))) & nxtlvlreader("command_desc")
            End If

        End While
        nxtlvlreader.Close()
        check_nextlevelhelpcommand_forseventhlevel = cmd_help
    End Function

    ''' <summary>
    ''' Matches word 8 by prefix in commands8 under cmdindex(1) to cmdindex(7), and works like the
    ''' seventh-level check one level deeper.
    ''' </summary>
    Private Sub check_help_commandineighthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)

        Dim commandcheck As String = cmd_typed_split(8) + "%"
        Dim cmdquery As String = ""
        Dim valuesreader As OleDbDataReader
        Dim identifiercount As Integer
        Dim groupsyntax As String = ""


        ' Unlike the seventh level, the query is built only when the lookup will run. An edit-mode
        ' leaf_stmt parent still ends the method with no output.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            cmdquery = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
            Dim valuescmd As New OleDbCommand(cmdquery, con)
            valuescmd.Parameters.AddWithValue("@command", commandcheck)
            valuesreader = valuescmd.ExecuteReader
            ' The count is reset explicitly before the matches are counted, because the reader is
            ' used up by counting.
            identifiercount = 0
            While valuesreader.Read()
                identifiercount = identifiercount + 1
            End While
            valuesreader.Close()
            ' No keyword matches, so the status error is set and the eighth-level placeholder
            ' search runs next.
            If identifiercount = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                anglebrac_checkfor_helpcmdineighthlevel(cmd_typed)

            ElseIf identifiercount < 2 Then
                If identifiercount = 1 Then
                    Dim scmd As New OleDbCommand(cmdquery, con)
                    scmd.Parameters.AddWithValue("@command", commandcheck)
                    valuesreader = scmd.ExecuteReader
                    valuesreader.Read()
                    ' The matched full name goes into commands(7), and its index is recorded as
                    ' the parent for the ninth level.
                    commands(7) = valuesreader("command")
                    cmdindex(8) = valuesreader("cmd_index")
                    ' Further words follow a row with children, so the ninth-level check takes
                    ' over with this row's leaf_stmt flag.
                    If valuesreader("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                        cmdindex(8) = valuesreader("cmd_index")
                        leaf_stmt = valuesreader("leaf_stmt")
                        check_help_commandinninethlevel(cmd_typed, leaf_stmt)
                    ElseIf valuesreader("nextlevel") = False And UBound(cmd_typed_split) = 8 Then

                        ' Word 8 ends the line and has no children, so only "carriage return" is
                        ' offered.
                        cmd_help = cmd_help + vbCrLf + "carriage return"
                        cmd_help = cmd_help + groupsyntax
                    ElseIf valuesreader("nextlevel") = True And UBound(cmd_typed_split) = 8 Then
                        ' Word 8 ends the line and has children, so commands9 is listed under
                        ' cmdindex(8).
                        leaf_stmt = valuesreader("leaf_stmt")
                        Dim redirectleaf As Boolean
                        redirectleaf = valuesreader("nextcmd_same_hierarchy")
                        cmd_help = check_nextlevelhelpcommand_foreighthlevel(cmd_typed, leaf_stmt, redirectleaf)

                    ElseIf valuesreader("nextlevel") = False And UBound(cmd_typed_split) > 8 Then

                    End If

                    valuesreader.Close()

                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Eighth-level placeholder search. It accepts word 8 through identfier_syntax_validate against
    ''' the "&lt;" rows of commands8 and records the value in commands(7).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineighthlevel(ByVal cmd_typed As String)

        Dim anglebracreader As OleDbDataReader
        Dim anglebraccmd As OleDbCommand
        Dim anglebraccheck As String
        Dim anglebracparam As String
        Dim anglebracskipopt As Boolean
        Dim anglebracredirectopt As Boolean
        Dim anglebracgroupsyntax As String

        anglebraccheck = "<" + "%"
        anglebracgroupsyntax = ""
        anglebraccmd = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & anglebraccheck & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", con)
        anglebracreader = anglebraccmd.ExecuteReader

        While anglebracreader.Read
            anglebracparam = anglebracreader("command")

            If identfier_syntax_validate(anglebracparam, cmd_typed_split(8)) = True Then
                commands(7) = cmd_typed_split(8)
                ' There are no children while word 9 or later exists, so the loop ends with no
                ' help.
                If anglebracreader("nextlevel") = False And UBound(cmd_typed_split) >= 9 Then
                    Exit While
                ElseIf anglebracreader("nextlevel") = True And UBound(cmd_typed_split) = 8 Then
                    ' Word 8 is the last word and has children, so their listing comes from
                    ' commands9.
                    cmdindex(8) = anglebracreader("cmd_index")
                    anglebracskipopt = anglebracreader("leaf_stmt")
                    anglebracredirectopt = anglebracreader("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_foreighthlevel(cmd_typed, anglebracskipopt, anglebracredirectopt)

                    Exit While
                ElseIf anglebracreader("nextlevel") = False And UBound(cmd_typed_split) = 8 Then
                    ' Word 8 ends the line and there are no children, so the line end is the only
                    ' entry.
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                    cmd_help = cmd_help + anglebracgroupsyntax
                    Exit While
                ElseIf anglebracreader("nextlevel") = True Then

                    ' The row has children and more words follow, so the ninth-level check
                    ' continues with this row as parent.
                    cmdindex(8) = anglebracreader("cmd_index")
                    anglebracskipopt = anglebracreader("leaf_stmt")

                    check_help_commandinninethlevel(cmd_typed, anglebracskipopt)
                    Exit While


                End If

            End If

        End While

        anglebracreader.Close()
    End Sub
    ''' <summary>
    ''' Appends the children of cmdindex(8), read from commands9 in command order, to cmd_help and
    ''' returns the result.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_foreighthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim nxtlvlreader As OleDbDataReader
        Dim nxtlvlcmd As OleDbCommand
        Dim groupsyntax As String
        groupsyntax = ""
        nxtlvlcmd = New OleDbCommand("SELECT * From commands9 order by commands9.command ", con)
        nxtlvlreader = nxtlvlcmd.ExecuteReader

        ' The same edit-mode rule as the other listers decides whether "carriage return" leads the
        ' list.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And (InStr(cmd_typed, " ") <> 0) And nxtcmdhrchy = False Then
            cmd_help = cmd_help + vbCrLf + "carriage return"
            cmd_help = cmd_help + groupsyntax
        End If

        While nxtlvlreader.Read = True
            ' Rows belonging to other parents are skipped, as are leaf_stmt rows when the first
            ' word is "edit".
            If nxtlvlreader("ref") = cmdindex(8) And (nxtlvlreader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If nxtlvlreader("command") = "end_cmd" Then

                    cmd_help = cmd_help + vbCrLf + "carriage return"

                Else

                    cmd_help = cmd_help + vbCrLf & nxtlvlreader("command")

                End If

                ' This pads each entry to 40 characters, so a 10-character name is followed by 30
                ' spaces before its description.
                cmd_help = cmd_help + Space(40 - Len(nxtlvlreader("command"))) & nxtlvlreader("command_desc")
            End If

        End While
        nxtlvlreader.Close()
        check_nextlevelhelpcommand_foreighthlevel = cmd_help
    End Function

End Class
