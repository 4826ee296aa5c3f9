' Builds the help text for the fifth, sixth and seventh typed words of a command line by walking a
' tree of command tables in an OLE DB database, where each commandsN row points through its ref
' column to the cmd_index of its parent row in commandsN-1. Each level method takes the typed word
' as a prefix. When that word is the last one typed, it lists the matching candidates into the
' shared cmd_help string. Otherwise it records the matched row in the shared commands and cmdindex
' arrays and calls the next level's method. When no command name matches, a companion method tries
' the placeholder rows whose names start with "<". cmdindex must already hold the keys for levels
' one through four before the fifth-level method runs, because every query filters on them.
Imports System
Imports System.Data.OleDb

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Matches cmd_typed_split(5) against commands5. leaf_stmt is the leaf flag of the row matched
    ''' one level up. When it is set and the first word is "edit", the method does nothing, so a
    ''' leaf reached in edit mode offers no further words.
    ''' </summary>
    Private Sub check_help_commandinfifthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim CMD As String
        Dim com As OleDbCommand
        Dim ib As OleDbDataReader
        Dim cmddata As String
        Dim cmd_validate_count As Integer
        ' The trailing % turns the LIKE into a prefix match, so a typed "de" becomes "de%" and
        ' matches every command name starting with "de".
        cmddata = cmd_typed_split(5) + "%"

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' The nested IN subqueries keep only the commands5 rows whose parent chain runs
            ' through cmdindex(4) down to cmdindex(1), so only children of the path already chosen
            ' are returned.
            CMD = "SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "
            com = New OleDbCommand(CMD, con)
            ' OLE DB binds parameters by position, so the name given here has no effect; the text
            ' holds a single ? placeholder.
            com.Parameters.AddWithValue("?", cmddata)
            ' OleDbDataReader gives no row count up front, so this first pass only counts the
            ' matches, and each branch below runs the query again to read the rows.
            ib = com.ExecuteReader
            Do While ib.Read
                cmd_validate_count = cmd_validate_count + 1
            Loop
            ib.Close()

            ' With no prefix match, the word may be a free value such as a name or number, so it
            ' is checked against the placeholder rows instead.
            If cmd_validate_count = 0 Then
                anglebrac_checkfor_helpcmdinfifthlevel_withoutspace()
            ElseIf cmd_validate_count >= 2 Then

                ' With several matches, every candidate is listed as help if this is the last
                ' typed word; otherwise the word must equal one candidate exactly to go deeper.
                If UBound(cmd_typed_split) = 5 Then
                    com = New OleDbCommand(CMD, con)
                    com.Parameters.AddWithValue("?", cmddata)
                    ib = com.ExecuteReader
                    Do While ib.Read
                        ' In edit mode, rows flagged leaf_stmt are left out of the list; with any
                        ' other first word, every matching row is shown.
                        If ib("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            ' The end_cmd row is shown to the user as "carriage return".
                            If ib("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ib("command")
                            End If
                            ' Pads the name out to 40 characters before the description. For
                            ' "disable" (7 characters), Space gets 33, so the description starts
                            ' after column 40.
                            cmd_help = cmd_help & Space(40 - Len(ib("command"))) & ib("command_desc")
                        End If

                    Loop
                    ib.Close()
                Else
                    com = New OleDbCommand(CMD, con)
                    com.Parameters.AddWithValue("?", cmddata)
                    ib = com.ExecuteReader
                    Do While ib.Read
                        ' An ambiguous prefix is accepted only when it equals a command name in
                        ' full. If none does, the loop ends with nothing recorded and no help
                        ' added.
                        If ib("command") = cmd_typed_split(5) Then
                            ' commands is offset by one from cmdindex: the word at this level goes
                            ' to commands(4), and its row key goes to cmdindex(5), which the
                            ' sixth-level query filters on.
                            commands(4) = ib("command")
                            cmdindex(5) = ib("cmd_index")
                            If ib("nextlevel") = True Then
                                Call check_help_commandinsixthlevel_withoutspace(ib("leaf_stmt"))
                            End If
                            ' Stops at the first exact match, after any deeper level has already
                            ' appended its help.
                            Exit Do
                        End If
                    Loop
                    ib.Close()
                End If


            ElseIf cmd_validate_count = 1 Then
                com = New OleDbCommand(CMD, con)
                com.Parameters.AddWithValue("?", cmddata)
                ib = com.ExecuteReader
                ' The counting pass found exactly one row, so Read is called without checking its
                ' result.
                ib.Read()
                commands(4) = ib("command")
                cmdindex(5) = ib("cmd_index")
                ' Descends only when the row allows a next level and more words were typed. The
                ' row's own leaf flag is passed on to gate the next level.
                If ib("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = ib("cmd_index")
                    leaf_stmt = ib("leaf_stmt")
                    Call check_help_commandinsixthlevel_withoutspace(leaf_stmt)
                ElseIf ib("nextlevel") = False And UBound(cmd_typed_split) > 5 Then
                ElseIf UBound(cmd_typed_split) = 5 Then
                    ' As the last word, the single match is listed even if only part of it was
                    ' typed, so "desc" alone shows the full "description" entry and its text.
                    If ib("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If ib("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & ib("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(ib("command"))) & ib("command_desc")
                    End If
                End If
                ib.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fallback used when no command name starts with the typed word. It fetches the commands5 rows
    ''' under the same parent path whose names begin with "&lt;", and takes the first one that
    ''' identfier_syntax_validate accepts for the typed word.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfifthlevel_withoutspace()
        Dim cmddata As String
        cmddata = "<%"
        Dim CMD As String = "SELECT * From commands5 WHERE commands5.command like '" & cmddata & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "

        Dim com As OleDbCommand = New OleDbCommand(CMD, con)
        Dim ib As OleDbDataReader = com.ExecuteReader
        Dim cmdstring As String
        Dim typedword As String
        Do While ib.Read
            cmdstring = ib("command")
            typedword = cmd_typed_split(5)
            If identfier_syntax_validate(cmdstring, typedword) = True Then
                ' The typed text, not the placeholder name, is stored as this level's word, while
                ' cmdindex(5) takes the placeholder row's key.
                commands(4) = cmd_typed_split(5)
                ' Descent and listing exclude each other: descent needs more words after this one,
                ' and listing needs this word to be the last.
                If ib("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = ib("cmd_index")
                    Call check_help_commandinsixthlevel_withoutspace(ib("leaf_stmt"))
                End If
                If UBound(cmd_typed_split) = 5 Then
                    If ib("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If ib("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & ib("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(ib("command"))) & ib("command_desc")
                    End If
                End If
                If ib("nextlevel") = False And UBound(cmd_typed_split) > 5 Then

                End If
                ' Only the first accepted placeholder is used; if none is accepted, the method
                ' appends nothing.
                Exit Do
            End If
        Loop
        ib.Close()
    End Sub

    ''' <summary>
    ''' Works like the fifth level one step deeper. It matches cmd_typed_split(6) in commands6 under
    ''' the path cmdindex(1) to cmdindex(5), records into commands(5) and cmdindex(6), and continues
    ''' to check_help_commandinseventhlevel_withoutspace.
    ''' </summary>
    Private Sub check_help_commandinsixthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim CMD As String = ""
        Dim com As OleDbCommand
        Dim ib As OleDbDataReader
        Dim cmddata As String
        Dim cmd_validate_count As Integer
        ' Each caller in this class reaches this method only when UBound(cmd_typed_split) is above
        ' 5, so index 6 exists.
        cmddata = cmd_typed_split(6) + "%"

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Has one more nested filter than the fifth-level query, on cmdindex(5).
            CMD = "SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))"
            com = New OleDbCommand(CMD, con)
            com.Parameters.AddWithValue("?", cmddata)
            ib = com.ExecuteReader
            Do While ib.Read
                cmd_validate_count = cmd_validate_count + 1
            Loop
            ib.Close()

            ' With no prefix match, the word goes to the placeholder check against commands6.
            If cmd_validate_count = 0 Then
                anglebrac_checkfor_helpcmdinsixthlevel_withoutspace()
            ElseIf cmd_validate_count >= 2 Then

                ' Listing happens only when index 6 is the last word; with more words, the exact
                ' name is needed to go deeper.
                If UBound(cmd_typed_split) = 6 Then
                    com = New OleDbCommand(CMD, con)
                    com.Parameters.AddWithValue("?", cmddata)
                    ib = com.ExecuteReader
                    Do While ib.Read
                        If ib("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If ib("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ib("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(ib("command"))) & ib("command_desc")
                        End If

                    Loop
                    ib.Close()
                Else
                    com = New OleDbCommand(CMD, con)
                    com.Parameters.AddWithValue("?", cmddata)
                    ib = com.ExecuteReader
                    Do While ib.Read
                        ' An exact name is needed here, so a prefix shared by two commands cannot
                        ' lead past this level.
                        If ib("command") = cmd_typed_split(6) Then
                            commands(5) = ib("command")
                            cmdindex(6) = ib("cmd_index")
                            If ib("nextlevel") = True Then
                                Call check_help_commandinseventhlevel_withoutspace(ib("leaf_stmt"))
                            End If
                            Exit Do
                        End If
                    Loop
                    ib.Close()
                End If


            ElseIf cmd_validate_count = 1 Then
                com = New OleDbCommand(CMD, con)
                com.Parameters.AddWithValue("?", cmddata)
                ib = com.ExecuteReader
                ib.Read()
                commands(5) = ib("command")
                cmdindex(6) = ib("cmd_index")
                ' cmdindex(6) is already set at this point, which the seventh-level query needs
                ' because it filters on that key.
                If ib("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = ib("cmd_index")
                    leaf_stmt = ib("leaf_stmt")
                    Call check_help_commandinseventhlevel_withoutspace(leaf_stmt)
                ElseIf ib("nextlevel") = False And UBound(cmd_typed_split) > 6 Then
                ElseIf UBound(cmd_typed_split) = 6 Then
                    ' A single match is listed only for the last word, and leaf rows are hidden
                    ' when the first word is "edit".
                    If ib("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If ib("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & ib("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(ib("command"))) & ib("command_desc")
                    End If
                End If
                ib.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Placeholder fallback for the sixth level. It mirrors the fifth-level fallback, using
    ''' commands6, cmd_typed_split(6) and a parent path that also includes cmdindex(5).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinsixthlevel_withoutspace()
        Dim cmddata As String
        cmddata = "<%"
        Dim CMD As String = "SELECT * From commands6 WHERE commands6.command like '" & cmddata & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "

        Dim com As OleDbCommand = New OleDbCommand(CMD, con)
        Dim ib As OleDbDataReader = com.ExecuteReader
        Dim cmdstring As String
        Dim typedword As String
        Do While ib.Read
            cmdstring = ib("command")
            typedword = cmd_typed_split(6)
            ' Rows are tried in the order the reader returns them, and the first one the validator
            ' accepts wins.
            If identfier_syntax_validate(cmdstring, typedword) = True Then
                commands(5) = cmd_typed_split(6)
                If ib("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    ' The placeholder row's key becomes the parent filter for the seventh level.
                    cmdindex(6) = ib("cmd_index")
                    Call check_help_commandinseventhlevel_withoutspace(ib("leaf_stmt"))
                End If
                ' Help for the placeholder is added only when index 6 is the last word, giving its
                ' "<...>" name and description.
                If UBound(cmd_typed_split) = 6 Then
                    If ib("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If ib("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & ib("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(ib("command"))) & ib("command_desc")
                    End If
                End If
                If ib("nextlevel") = False And UBound(cmd_typed_split) > 6 Then

                End If
                Exit Do
            End If
        Loop
        ib.Close()
    End Sub

    ''' <summary>
    ''' Works like the seventh level of the same scheme. It matches cmd_typed_split(7) in commands7
    ''' under cmdindex(1) to cmdindex(6), lists candidates when it is the last word, or records
    ''' commands(6) and cmdindex(7) and calls check_help_commandineighthlevel_withoutspace.
    ''' </summary>
    Private Sub check_help_commandinseventhlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim CMD As String = ""
        Dim com As OleDbCommand
        Dim ib As OleDbDataReader
        Dim cmddata As String
        Dim cmd_validate_count As Integer = 0
        ' Each caller in this class reaches this method only when UBound(cmd_typed_split) is above
        ' 6, so index 7 exists.
        cmddata = cmd_typed_split(7) + "%"

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Six nested filters tie the result to the full path chosen through levels one to six.
            CMD = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
            com = New OleDbCommand(CMD, con)
            com.Parameters.AddWithValue("?", cmddata)
            ib = com.ExecuteReader
            Do While ib.Read
                cmd_validate_count = cmd_validate_count + 1
            Loop
            ib.Close()

            ' With no prefix match, the word is handed to
            ' anglebrac_checkfor_helpcmdinseventhlevel_withoutspace.
            If cmd_validate_count = 0 Then
                anglebrac_checkfor_helpcmdinseventhlevel_withoutspace()
            ElseIf cmd_validate_count >= 2 Then

                ' With two or more matches and index 7 as the last word, every candidate is
                ' appended in reader order.
                If UBound(cmd_typed_split) = 7 Then
                    com = New OleDbCommand(CMD, con)
                    com.Parameters.AddWithValue("?", cmddata)
                    ib = com.ExecuteReader
                    Do While ib.Read
                        If ib("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If ib("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ib("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(ib("command"))) & ib("command_desc")
                        End If

                    Loop
                    ib.Close()
                Else
                    com = New OleDbCommand(CMD, con)
                    com.Parameters.AddWithValue("?", cmddata)
                    ib = com.ExecuteReader
                    Do While ib.Read
                        ' Only a full-name match records the row and may go on to the eighth
                        ' level.
                        If ib("command") = cmd_typed_split(7) Then
                            commands(6) = ib("command")
                            cmdindex(7) = ib("cmd_index")
                            If ib("nextlevel") = True Then
                                Call check_help_commandineighthlevel_withoutspace(ib("leaf_stmt"))
                            End If
                            Exit Do
                        End If
                    Loop
                    ib.Close()
                End If


            ElseIf cmd_validate_count = 1 Then
                com = New OleDbCommand(CMD, con)
                com.Parameters.AddWithValue("?", cmddata)
                ib = com.ExecuteReader
                ' Exactly one row was counted, so this single Read lands on it.
                ib.Read()
                commands(6) = ib("command")
                cmdindex(7) = ib("cmd_index")
                ' cmdindex(7) holds this row's key before the eighth-level call, which filters on
                ' it.
                If ib("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = ib("cmd_index")
                    leaf_stmt = ib("leaf_stmt")
                    Call check_help_commandineighthlevel_withoutspace(leaf_stmt)
                ElseIf ib("nextlevel") = False And UBound(cmd_typed_split) > 7 Then
                ElseIf UBound(cmd_typed_split) = 7 Then
                    ' As at the other levels, a lone match is listed when it is the last word
                    ' unless it is a leaf row in edit mode.
                    If ib("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If ib("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & ib("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(ib("command"))) & ib("command_desc")
                    End If
                End If
                ib.Close()
            End If
        End If
    End Sub
End Class
