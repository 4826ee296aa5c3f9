' Builds context help text for a partly typed command line whose last word is a prefix. It walks a
' hierarchy of database tables, commands1 through commands4, one level per typed word. Each level
' takes the word at its own index in cmd_typed_split and counts the rows in its table whose
' command starts with that word and whose parent is the row chosen at the level above. With
' several matches on the last word it appends them all to cmd_help. With exactly one match it
' records the choice in commands and cmdindex, then either prints it or descends to the next
' level. With none it tries that level's placeholder rows, whose names begin with an angle
' bracket; every level relies on the cmd_index stored by the level above.
Imports System.Threading.Thread
Imports System.Data.OleDb
Partial Module modsim
    ''' <summary>
    ''' Wraps a query on the shared Connection with one positional parameter per value. OleDb binds
    ''' "?" markers by position, so values must be passed in the same order as their markers appear
    ''' in select_str.
    ''' </summary>
    Private Function new_help_command(ByVal select_str As String, ByVal ParamArray values() As Object) As OleDbCommand
        Dim command As New OleDbCommand(select_str, Connection)
        For Each value As Object In values
            command.Parameters.AddWithValue("?", value)
        Next
        Return command
    End Function
    ''' <summary>
    ''' Handles the first level; the UBound checks against 1 show that this level's word sits at
    ''' index 1 of cmd_typed_split. Results go into cmd_help, commands(0) and cmdindex(1).
    ''' </summary>
    Private Sub check_help_commandinfirstlevel_withoutspace(ByVal cmdtyped As String)

        Dim matchcount As Integer
        ' The trailing % makes LIKE a prefix match, so "sh" matches every command that starts with
        ' "sh".
        cmdtyped = cmdtyped & "%"
        Dim select_str As String = "SELECT * From commands1 WHERE command like ? and commandmode = ? and ref = ?"
        ' Values follow marker order: prefix, command mode, device reference. A mode of Nothing is
        ' sent as an empty string.
        Dim command As OleDbCommand = new_help_command(select_str, cmdtyped, If(mode, ""), dev_used_ind)
        Dim reader As OleDbDataReader = command.ExecuteReader
        ' A data reader is forward-only and gives no row count, so this pass only counts matches;
        ' the branches below run the same query again to read the rows.
        While reader.Read()
            matchcount += 1
        End While
        reader.Close()

        ' No first-level command starts with the typed text, so no help text is added.
        If matchcount = 0 Then
            Exit Sub
        ElseIf matchcount >= 2 Then
            ' UBound of 1 means the word being completed is the last one typed, so every candidate
            ' is listed; when more words follow an ambiguous first word, nothing is appended.
            If UBound(cmd_typed_split) = 1 Then
                command = new_help_command(select_str, cmdtyped, If(mode, ""), dev_used_ind)
                reader = command.ExecuteReader
                While reader.Read()
                    ' Rows flagged leaf_stmt are hidden only when the first typed token is "edit";
                    ' in every other case each matching row is shown.
                    If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        ' The end_cmd row stands for ending the command and is shown as "carriage
                        ' return".
                        If reader("command") = "end_cmd" Then
                            cmd_help &= vbCrLf & "carriage return"
                        Else
                            cmd_help &= vbCrLf & reader("command")
                        End If
                        ' Pads the name to 40 characters so the descriptions line up. A 5-letter
                        ' command gets 35 spaces; for end_cmd the length of "carriage return" (15)
                        ' is used, giving 25.
                        cmd_help &= Space(40 - Len(If(reader("command") = "end_cmd", "carriage return", CStr(reader("command"))))) & reader("command_desc")
                    End If
                End While
                reader.Close()

            ElseIf UBound(cmd_typed_split) > 2 Then


            End If



        ElseIf matchcount = 1 Then
            ' Exactly one match: the query runs again and its single row is read.
            command = new_help_command(select_str, cmdtyped, If(mode, ""), dev_used_ind)
            reader = command.ExecuteReader
            reader.Read()

            ' The second level uses cmdindex(1) to limit its rows to children of this match.
            commands(0) = reader("command")
            cmdindex(1) = reader("cmd_index")

            ' Descends only when the row has child commands and at least one more word was typed
            ' after this one.
            If reader("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                cmdindex(1) = reader("cmd_index")
                Dim leaf_stmt As Boolean = reader("leaf_stmt")

                check_help_commandinseclevel_withoutspace(leaf_stmt)
            ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) > 1 Then


            ElseIf UBound(cmd_typed_split) = 1 Then

                If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                    If reader("command") = "end_cmd" Then
                        cmd_help &= vbCrLf & "carriage return"
                    Else
                        cmd_help &= vbCrLf & reader("command")
                    End If
                    ' Here the padding uses the length of the stored name, so for end_cmd (7
                    ' characters) 33 spaces follow "carriage return".
                    cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                End If

            End If


            reader.Close()

        End If
    End Sub
    ''' <summary>
    ''' Second level, reached only after a unique first-level match. When the parent's leaf_stmt is
    ''' set and the first token is "edit", the whole level is skipped and nothing is appended.
    ''' </summary>
    Private Sub check_help_commandinseclevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim matchcount As Integer
        ' This level's word is at index 2, turned into a prefix pattern.
        Dim cmdtyped As String = cmd_typed_split(2) & "%"
        Dim select_str As String = ""
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then


            ' Children are found through ref: the subquery yields the commands1 cmd_index matching
            ' cmdindex(1), whose value carries no wildcard, so only rows under the first-level
            ' match are counted.
            select_str = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?) "
            Dim command As OleDbCommand = new_help_command(select_str, cmdtyped, CStr(cmdindex(1)))
            Dim reader As OleDbDataReader = command.ExecuteReader
            While reader.Read()
                matchcount += 1
            End While
            reader.Close()

            ' No child name starts with the typed text, so the word may be a value such as a name
            ' or number, and the placeholder rows are tried instead.
            If matchcount = 0 Then
                Call anglebrac_checkfor_helpcmdinseclevel_withoutspace()

                Exit Sub
            ElseIf matchcount >= 2 Then
                command = new_help_command(select_str, cmdtyped, CStr(cmdindex(1)))
                reader = command.ExecuteReader
                ' Several children match: they are listed only if this is the last word; with more
                ' words after it nothing is appended.
                If UBound(cmd_typed_split) = 2 Then
                    While reader.Read()
                        If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If reader("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & reader("command")
                            End If
                            cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                        End If
                    End While
                    reader.Close()
                ElseIf UBound(cmd_typed_split) > 2 Then
                    reader.Close()

                End If


            ElseIf matchcount = 1 Then
                command = new_help_command(select_str, cmdtyped, CStr(cmdindex(1)))
                reader = command.ExecuteReader
                reader.Read()
                ' Records the unique second-level choice; cmdindex(2) is what the third level's
                ' query binds.
                commands(1) = reader("command")
                cmdindex(2) = reader("cmd_index")

                ' Same descent rule as the first level, now requiring words beyond index 2.
                If reader("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                    cmdindex(2) = reader("cmd_index")
                    leaf_stmt = CBool(reader("leaf_stmt"))
                    Call check_help_commandinthirdlevel_withoutspace(leaf_stmt)
                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) > 2 Then

                ElseIf UBound(cmd_typed_split) = 2 Then
                    If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If reader("command") = "end_cmd" Then
                            cmd_help &= vbCrLf & "carriage return"
                        Else
                            cmd_help &= vbCrLf & reader("command")
                        End If
                        cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                    End If
                End If
                reader.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fallback for the second level when the typed word matches no command name. Each child of
    ''' cmdindex(1) whose name begins with "&lt;" is a placeholder, and identfier_syntax_validate
    ''' decides whether the typed word fits it. The first placeholder that accepts the word wins, so
    ''' when several accept it, the order in which rows come back decides which one is used.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseclevel_withoutspace()
        Dim reader As OleDbDataReader
        Dim command As OleDbCommand
        ' Selects names that start with an angle bracket; the typed word is not part of this
        ' query.
        Dim angleBracCmds As String = "<%"
        command = new_help_command("SELECT * From commands2 WHERE command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?) ", angleBracCmds, CStr(cmdindex(1)))
        reader = command.ExecuteReader
        While reader.Read()
            Dim cmd As String = reader("command")
            Dim cmdtyped As String = cmd_typed_split(2)
            ' Only the True case is handled, so rejected placeholders are skipped and the loop
            ' moves on.
            Select Case identfier_syntax_validate(cmd, cmdtyped)
                Case True
                    ' The user's typed value, not the placeholder name, is stored as the
                    ' second-level command.
                    commands(1) = cmd_typed_split(2)
                    ' With more words typed, records the placeholder's cmd_index and goes on to
                    ' the third level.
                    If reader("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                        cmdindex(2) = reader("cmd_index")
                        Dim leaf_stmt As Boolean = reader("leaf_stmt")
                        Call check_help_commandinthirdlevel_withoutspace(leaf_stmt)
                    End If

                    ' With this word last, the placeholder row itself is shown, printing its name
                    ' and description.
                    If UBound(cmd_typed_split) = 2 Then
                        If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If reader("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & reader("command")
                            End If
                            cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                        End If

                    End If
                    If reader("nextlevel") = False And UBound(cmd_typed_split) > 2 Then

                    End If
                    ' Stops at the first accepting placeholder; if none accepts, cmd_help is left
                    ' unchanged.
                    Exit While
            End Select
        End While
        reader.Close()

    End Sub
    ''' <summary>
    ''' Third level, with the same shape as the second: word at index 3, table commands3, children
    ''' of cmdindex(2), and a fallback to the third-level placeholder search.
    ''' </summary>
    Private Sub check_help_commandinthirdlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim matchcount As Integer
        Dim cmdtyped As String = cmd_typed_split(3) & "%"
        Dim select_str As String = ""

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            ' The nested subqueries tie the match to both chosen parents: ref must equal
            ' cmdindex(2), and that commands2 row's ref must be cmdindex(1).
            select_str = "SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)) "
            ' Values follow marker order: the prefix first, then the nearest parent, cmdindex(2),
            ' before cmdindex(1).
            Dim command As OleDbCommand = new_help_command(select_str, cmdtyped, CStr(cmdindex(2)), CStr(cmdindex(1)))
            Dim reader As OleDbDataReader = command.ExecuteReader
            While reader.Read()
                matchcount += 1
            End While
            reader.Close()

            If matchcount = 0 Then
                Call anglebrac_checkfor_helpcmdinthirdlevel_withoutspace()

                Exit Sub
            ElseIf matchcount >= 2 Then
                ' An ambiguous third word is listed only when it is the last one typed.
                If UBound(cmd_typed_split) = 3 Then
                    command = new_help_command(select_str, cmdtyped, CStr(cmdindex(2)), CStr(cmdindex(1)))
                    reader = command.ExecuteReader
                    While reader.Read()
                        If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If reader("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & reader("command")
                            End If
                            cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                        End If
                    End While
                    reader.Close()
                ElseIf UBound(cmd_typed_split) > 3 Then

                End If


            ElseIf matchcount = 1 Then
                command = new_help_command(select_str, cmdtyped, CStr(cmdindex(2)), CStr(cmdindex(1)))
                reader = command.ExecuteReader
                reader.Read()
                ' The fourth level's query depends on cmdindex(3) set here.
                commands(2) = reader("command")
                cmdindex(3) = reader("cmd_index")

                ' Descends when the row has children and words remain beyond index 3.
                If reader("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                    cmdindex(3) = reader("cmd_index")
                    leaf_stmt = CBool(reader("leaf_stmt"))
                    Call check_help_commandinfourthlevel_withoutspace(CBool(reader("leaf_stmt")))
                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) > 3 Then

                ElseIf UBound(cmd_typed_split) = 3 Then
                    If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If reader("command") = "end_cmd" Then
                            cmd_help &= vbCrLf & "carriage return"
                        Else
                            cmd_help &= vbCrLf & reader("command")
                        End If
                        cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                    End If

                End If
                reader.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Placeholder fallback for the third level. It searches rows under cmdindex(2) and cmdindex(1)
    ''' whose names start with "&lt;" and stops at the first row the validator accepts.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirdlevel_withoutspace()
        Dim reader As OleDbDataReader
        Dim command As OleDbCommand
        Dim angleBracCmds As String = "<%"

        ' Parameters are the "<%" pattern, then cmdindex(2) and cmdindex(1), in the order of the
        ' subquery markers.
        command = new_help_command("SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)) ", angleBracCmds, CStr(cmdindex(2)), CStr(cmdindex(1)))
        reader = command.ExecuteReader
        While reader.Read()
            Dim cmd As String = reader("command")
            Dim cmdtyped As String = cmd_typed_split(3)
            Select Case identfier_syntax_validate(cmd, cmdtyped)
                Case True
                    ' Stores the typed value itself as the third-level command.
                    commands(2) = cmd_typed_split(3)
                    If reader("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                        cmdindex(3) = reader("cmd_index")
                        Call check_help_commandinfourthlevel_withoutspace(CBool(reader("leaf_stmt")))
                    End If
                    If UBound(cmd_typed_split) = 3 Then
                        If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If reader("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & reader("command")
                            End If
                            cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                        End If
                    End If
                    If reader("nextlevel") = False And UBound(cmd_typed_split) > 3 Then

                    End If

                    Exit While
            End Select
        End While
        reader.Close()

    End Sub
    ''' <summary>
    ''' Fourth level: word at index 4, table commands4, under the parent chain cmdindex(3),
    ''' cmdindex(2), cmdindex(1). A unique match that has children, with more words typed, hands off
    ''' to the fifth level.
    ''' </summary>
    Private Sub check_help_commandinfourthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim cmdtyped As String = cmd_typed_split(4) & "%"
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim select_str As String = ""

        Dim matchcount As Integer = 0


        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then


            ' Three nested subqueries follow the parent chain from commands3 back to commands1.
            select_str = "SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))) "
            ' The four markers are bound as the prefix, cmdindex(3), cmdindex(2), cmdindex(1).
            command = new_help_command(select_str, cmdtyped, CStr(cmdindex(3)), CStr(cmdindex(2)), CStr(cmdindex(1)))
            reader = command.ExecuteReader
            While reader.Read()
                matchcount += 1
            End While
            reader.Close()

            If matchcount = 0 Then
                ' No name matches the fourth word, so placeholder rows are tried; the branches
                ' below are exclusive, so nothing else runs afterwards.
                Call anglebrac_checkfor_helpcmdinfourthlevel_withoutspace()
            ElseIf matchcount >= 2 Then
                If UBound(cmd_typed_split) = 4 Then
                    command = new_help_command(select_str, cmdtyped, CStr(cmdindex(3)), CStr(cmdindex(2)), CStr(cmdindex(1)))
                    reader = command.ExecuteReader
                    While reader.Read()
                        If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If reader("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & reader("command")
                            End If
                            cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                        End If
                    End While
                    reader.Close()
                ElseIf UBound(cmd_typed_split) > 4 Then

                End If


            ElseIf matchcount = 1 Then
                command = new_help_command(select_str, cmdtyped, CStr(cmdindex(3)), CStr(cmdindex(2)), CStr(cmdindex(1)))
                reader = command.ExecuteReader
                reader.Read()
                ' Keeps the fourth-level choice in commands(3) and cmdindex(4) for the deeper
                ' level.
                commands(3) = reader("command")
                cmdindex(4) = reader("cmd_index")
                If reader("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmdindex(4) = reader("cmd_index")
                    leaf_stmt = CBool(reader("leaf_stmt"))
                    Call check_help_commandinfifthlevel_withoutspace(leaf_stmt)
                ElseIf reader("nextlevel") = False And UBound(cmd_typed_split) > 4 Then

                ElseIf UBound(cmd_typed_split) = 4 Then
                    ' The fourth word is the last one typed, so the single match is shown with the
                    ' same hiding rule and 40-column layout.
                    If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If reader("command") = "end_cmd" Then
                            cmd_help &= vbCrLf & "carriage return"
                        Else
                            cmd_help &= vbCrLf & reader("command")
                        End If
                        cmd_help &= Space(40 - Len(reader("command"))) & reader("command_desc")
                    End If

                End If
                reader.Close()
            End If

        End If

    End Sub

End Module
