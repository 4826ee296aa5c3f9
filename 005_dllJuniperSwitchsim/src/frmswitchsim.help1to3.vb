Imports System.Data.OleDb
Imports dllJuniperSwitchsim.modswitchsim
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form
    Private Sub check_help_commandinfirstlevel(ByVal cmdtyped As String, ByVal cmd_typed As String)
        'check the first level commands
        Dim identifier_value, querystring As String, leaf_stmt As Boolean, nxtcmdhierarchy As Boolean, commandcnt As Integer = 0
        identifier_value = ""
        ' The trailing "%" makes LIKE a prefix match, so a partly typed word matches every command
        ' that starts with it.
        cmdtyped = cmdtyped + "%"
        ' OleDb binds "?" placeholders by position, not by name, so the AddWithValue calls below
        ' must stay in this order: command first, then commandmode.
        querystring = "SELECT * From commands1 WHERE command like ? and commandmode = ? and ref=" & dev_used_ind & ""
        Dim cmd As New OleDb.OleDbCommand(querystring, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        ' A mode of Nothing is sent as an empty string.
        cmd.Parameters.AddWithValue("@commandmode", If(mode, ""))
        Dim rs As OleDbDataReader = cmd.ExecuteReader

        Do While rs.Read
            'there should be only one command with this command=cmdtyped....however if there is more than one then it lands an issue because of switch between simulators
            'the else if answers the help question for the request typed. if just return adds a carriage return and returns to the ?
            commandcnt = commandcnt + 1
        Loop
        rs.Close()
        ' Help is built only when the prefix matches exactly one first-level command. Zero or
        ' several matches add nothing to cmd_help.
        If commandcnt = 1 Then
            ' The query is run again because the counting reader was read to its end and closed.
            Dim cmd5 As New OleDb.OleDbCommand(querystring, con)
            cmd5.Parameters.AddWithValue("@command", cmdtyped)
            cmd5.Parameters.AddWithValue("@commandmode", If(mode, ""))
            rs = cmd5.ExecuteReader
            rs.Read()
            commands(0) = rs("Command")
            cmdindex(1) = rs("cmd_index")
            ' Index 0 of cmd_typed_split is the leading word, compared with "edit" below. UBound =
            ' 1 means the line ends at the first-level word, and UBound > 1 means deeper words
            ' follow.
            If rs("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                'next level command should be accessed
                cmdindex(1) = rs("cmd_index")
                ' In edit mode a leaf first-level command is not descended into.
                If rs("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                    check_help_commandinseclevel(cmd_typed)

                End If
            ElseIf rs("nextlevel") = False And UBound(cmd_typed_split) = 1 Then
                'means there is next level,,need to fetch the commands of that specific level automatically and display it on the screen and comeback again to the top after displaying
                If rs("leaf_stmt") = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And rs("nextcmd_same_hierarchy") = False Then
                    'for the leaf command help should be displayed carriage returnm equal to type
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                    cmd_help = cmd_help + identifier_value
                End If
                ' In "om" mode a command without a next level always ends with a carriage return
                ' line.
                If mode = "om" Then
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                    cmd_help = cmd_help + identifier_value
                End If
            ElseIf rs("nextlevel") = True And UBound(cmd_typed_split) = 1 Then
                'next level helps are displayed only when the cmd_typed_split is location 1 after 0
                leaf_stmt = rs("leaf_stmt")
                nxtcmdhierarchy = rs("nextcmd_same_hierarchy")
                cmd_help = fetch_nextlevelcommand1(cmd_typed, leaf_stmt, nxtcmdhierarchy)

            ElseIf rs("nextlevel") = False And UBound(cmd_typed_split) > 1 Then 'no next level to be displayed 

            End If
            rs.Close()
        End If
    End Sub
    ''' <summary>
    ''' All of commands2 is read, sorted by command, and rows are kept only if their ref equals
    ''' cmdindex(1). The text is appended to cmd_help and returned, and the caller assigns it back,
    ''' so earlier help lines are kept.
    ''' </summary>
    Private Function fetch_nextlevelcommand1(ByVal cmd_typed As String, ByVal leafstmt As Boolean, ByVal nxtcmdhr As Boolean) As String
        Dim rs As OleDbDataReader, key_scroll As String = ""
        Dim cmd9 As New OleDb.OleDbCommand("SELECT * From commands2 order by commands2.command ", con)
        rs = cmd9.ExecuteReader
        ' In edit mode, a non-leaf command typed after a space that is not followed by a
        ' same-hierarchy command gets a carriage return line ahead of the keyword list.
        If (leafstmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhr = False) Then
            cmd_help = cmd_help + vbCrLf + "carriage return"
            cmd_help = cmd_help + key_scroll
        End If
        Do While rs.Read
            If rs("ref") = cmdindex(1) And (rs("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                ' An "end_cmd" row stands for "the command may end here" and is shown as carriage
                ' return.
                If rs("command") = "end_cmd" Then
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                Else
                    cmd_help = cmd_help + vbCrLf & rs("command")
                End If
                ' Space pads the command to a 40-character column before its description, so a
                ' 12-character command gets 28 spaces. Space raises an ArgumentException when its
                ' argument is negative, so command names must not exceed 40 characters. A null
                ' description prints as nothing.
                cmd_help = cmd_help + Space(40 - Len(rs("command"))) & IIf(IsDBNull(rs("command_desc")), "", rs("command_desc"))
            End If
        Loop
        rs.Close()
        fetch_nextlevelcommand1 = cmd_help
    End Function
    Private Sub check_help_commandinseclevel(ByVal cmd_typed As String)
        Dim org_cmd As String = cmd_typed_split(2) + "%", cmd6 As OleDb.OleDbCommand, querystring2 As String, rs As OleDbDataReader, leaf_stmt As Boolean, next_hierarchy As Boolean, cnt As Integer = 0
        Dim key_scroll As String = ""
        ' The nested select limits second-level rows to children of the first-level command in
        ' cmdindex(1).
        querystring2 = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        cmd6 = New OleDb.OleDbCommand(querystring2, con)
        cmd6.Parameters.AddWithValue("@command", org_cmd)
        rs = cmd6.ExecuteReader
        Do While rs.Read
            'there should be only one command with this command=cmdtyped....however if there is more than one then it lands an issue because of switch between simulators
            'the else if answers the help question for the request typed. if just return adds a carriage return and returns to the ?
            cnt = cnt + 1
        Loop
        rs.Close()
        ' When no keyword matches the second word, it is treated as a value for an angle-bracket
        ' placeholder.
        If cnt = 0 Then
            anglebrac_checkfor_helpcmdinseclevel(cmd_typed)
        ElseIf cnt < 2 Then 'if cnt = 1
            If cnt = 1 Then 'for the second level the ? is increased by 1 in cmb(cmb1.selectedindex +1) and cmdindex(2)
                Dim cmd11 As New OleDb.OleDbCommand(querystring2, con)
                cmd11.Parameters.AddWithValue("@command", org_cmd)
                rs = cmd11.ExecuteReader
                rs.Read()
                commands(1) = rs("command")
                ' cmdindex(2) is what the third-level queries and listings filter on.
                cmdindex(2) = rs("cmd_index") 'for command at second level also the cmd index is incremented
                leaf_stmt = rs("leaf_stmt")
                next_hierarchy = rs("nextcmd_same_hierarchy")
                'For the nextlevel true command which were displayed for the edit/show command
                If rs("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                    'next level command should be accessed
                    'get the next level commands and execute this routine
                    check_help_commandinthirdlevel(cmd_typed, leaf_stmt)

                ElseIf rs("nextlevel") = False And UBound(cmd_typed_split) = 2 Then
                    'means there is next level ,but the hierarchy completes
                    'displays the carriage return for the lower level commands
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                    cmd_help = cmd_help + key_scroll
                ElseIf rs("nextlevel") = True And UBound(cmd_typed_split) = 2 Then
                    'for next hierarccy commands which has children to be displayed
                    cmd_help = check_nextlevelhelpcommand_forseclevel1(cmd_typed, leaf_stmt, next_hierarchy)
                ElseIf rs("nextlevel") = False And UBound(cmd_typed_split) > 2 Then
                End If
                rs.Close()
            End If
        End If
    End Sub


    Private Sub anglebrac_checkfor_helpcmdinseclevel(ByVal cmd_typed As String)
        Dim querystring2 As String, rs As OleDbDataReader, cmd2 As OleDb.OleDbCommand
        ' "<%" selects every placeholder row whose command begins with "<".
        Dim ang_cmd As String = "<%"
        Dim key_scroll As String = ""
        querystring2 = "SELECT * From commands2 WHERE command like '" & ang_cmd & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        cmd2 = New OleDb.OleDbCommand(querystring2, con)
        rs = cmd2.ExecuteReader
        Dim Command_identifier As String, identifier_value As String, leaf_stmt As Boolean, next_hierarchy As Boolean
        Do While rs.Read
            Command_identifier = rs("command")
            identifier_value = cmd_typed_split(2)
            ' Placeholders are tried in reader order. The first one whose syntax accepts the typed
            ' value decides the help, and most branches then leave the loop.
            If identfier_syntax_validate(Command_identifier, identifier_value) = True Then 'validating the syntax of the identifier of the commands
                commands(1) = cmd_typed_split(2)
                ' The placeholder takes no further words but more were typed, so there is nothing
                ' to list.
                If rs("nextlevel") = False And UBound(cmd_typed_split) >= 3 Then
                    'next command should be examined no further as the command is executed
                    Exit Do
                Else
                    If rs("nextlevel") = True And UBound(cmd_typed_split) = 2 Then
                        cmdindex(2) = rs("cmd_index") 'for command at second level also the cmd index is incremented

                        leaf_stmt = rs("leaf_stmt")
                        next_hierarchy = rs("nextcmd_same_hierarchy")
                        cmd_help = check_nextlevelhelpcommand_forseclevel(cmd_typed, leaf_stmt, next_hierarchy, identifier_value)
                        Exit Do
                    ElseIf rs("nextlevel") = False And UBound(cmd_typed_split) = 2 Then
                        cmd_help = cmd_help + vbCrLf + "carriage return"
                        cmd_help = cmd_help + key_scroll
                        Exit Do
                    ElseIf rs("nextlevel") = True Then
                        cmdindex(2) = rs("cmd_index") 'for command at second level also the cmd index is incremented
                        leaf_stmt = rs("leaf_stmt")
                        check_help_commandinthirdlevel(cmd_typed, leaf_stmt)
                    End If

                End If
            End If
        Loop
        rs.Close()
    End Sub
    ''' <summary>
    ''' Lists the children of cmdindex(2) from commands3 after a second-level identifier value
    ''' matched a placeholder.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseclevel(ByVal cmd_typed As String, ByVal leafstmt As Boolean, ByVal nxtcmdhrchy As Boolean, ByVal identifier_value As String) As String
        Dim rs As OleDbDataReader, cmd8 As OleDb.OleDbCommand, key_scroll As String = "", split_id() As String, new_id As String = ""
        cmd8 = New OleDb.OleDbCommand("SELECT * From commands3 order by commands3.command ", con)
        rs = cmd8.ExecuteReader
        If (leafstmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False) Then
            cmd_help = cmd_help + vbCrLf + "carriage return"
            cmd_help = cmd_help + key_scroll
        End If
        Do While rs.Read
            split_id = Split(identifier_value, "-")
            ' For a value such as "ab-1", new_id becomes "ab". Without a "-", new_id stays "" and
            ' the third branch below never applies.
            If UBound(split_id) > 0 Then
                new_id = Trim(split_id(0))
            End If
            ' Leaf rows are listed only outside edit, and non-leaf rows only when
            ' nextcmd_same_hierarchy is set or new_id is "se".
            If (rs("ref") = cmdindex(2) And rs("leaf_stmt") = True) And cmd_typed_split(0) <> "edit" Then
                If rs("command") = "end_cmd" Then
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                Else
                    cmd_help = cmd_help + vbCrLf & rs("command")
                End If
                cmd_help = cmd_help + Space(40 - Len(rs("command"))) & IIf(IsDBNull(rs("command_desc")), "", rs("command_desc"))
            ElseIf (rs("ref") = cmdindex(2) And rs("leaf_stmt") = False And rs("nextcmd_same_hierarchy") = True) Then
                If rs("command") = "end_cmd" Then
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                Else
                    cmd_help = cmd_help + vbCrLf & rs("command")
                End If
                cmd_help = cmd_help + Space(40 - Len(rs("command"))) & IIf(IsDBNull(rs("command_desc")), "", rs("command_desc"))
            ElseIf (rs("ref") = cmdindex(2) And rs("leaf_stmt") = False And new_id = "se") Then
                If rs("command") = "end_cmd" Then
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                Else
                    cmd_help = cmd_help + vbCrLf & rs("command")
                End If
                cmd_help = cmd_help + Space(40 - Len(rs("command"))) & rs("command_desc")
            End If
        Loop
        rs.Close()
        check_nextlevelhelpcommand_forseclevel = cmd_help
    End Function
    ''' <summary>
    ''' Lists the children of cmdindex(2) after a second-level keyword matched. Leaf rows are
    ''' skipped only in edit mode.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseclevel1(ByVal cmd_typed As Object, ByVal leaf_stmt As Object, ByVal nxtcmdhrchy As Object) As String
        Dim rs As OleDbDataReader, cmd8 As OleDb.OleDbCommand, key_scroll As String = ""
        cmd8 = New OleDb.OleDbCommand("SELECT * From commands3 order by commands3.command ", con)
        rs = cmd8.ExecuteReader
        If (leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False) Then
            cmd_help = cmd_help + vbCrLf + "carriage return"
            cmd_help = cmd_help + key_scroll
        End If
        Do While rs.Read
            If (rs("ref") = cmdindex(2) And (rs("leaf_stmt") = False Or cmd_typed_split(0) <> "edit")) Then
                If rs("command") = "end_cmd" Then
                    cmd_help = cmd_help + vbCrLf + "carriage return"
                Else
                    cmd_help = cmd_help + vbCrLf & rs("command")
                End If
                cmd_help = cmd_help + Space(40 - Len(rs("command"))) & rs("command_desc")

            End If
        Loop
        rs.Close()
        check_nextlevelhelpcommand_forseclevel1 = cmd_help
    End Function
    Private Sub check_help_commandinthirdlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        ' Callers reach this only when UBound(cmd_typed_split) is at least 3, so index 3 exists.
        Dim org_cmd As String = cmd_typed_split(3) + "%", cmd6 As OleDb.OleDbCommand, querystring2 As String, rs As OleDbDataReader, nextcmd_hrchy As Boolean
        Dim cnt As Integer = 0, key_scroll As String = ""
        ' In edit mode a leaf second-level command gets no third-level help.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Third-level rows must hang under cmdindex(2), which must itself hang under
            ' cmdindex(1).
            querystring2 = "SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "

            cmd6 = New OleDb.OleDbCommand(querystring2, con)
            cmd6.Parameters.AddWithValue("@command", org_cmd)
            rs = cmd6.ExecuteReader
            Do While rs.Read
                'there should be only one command with this command=cmdtyped....however if there is more than one then it lands an issue because of switch between simulators
                'the else if answers the help question for the request typed. if just return adds a carriage return and returns to the ?
                cnt = cnt + 1
            Loop
            rs.Close()
            If cnt = 0 Then
                'check if the identifier values are present in the next level command for the already executed command to get the feedback
                anglebrac_checkfor_helpcmdinthirdlevel(cmd_typed)
            ElseIf cnt < 2 Then 'if cnt = 1
                If cnt = 1 Then 'for the third level the ? is increased by 2 in cmb(cmb1.selectedindex +2) and cmdindex(3)
                    Dim cmd11 As New OleDb.OleDbCommand(querystring2, con)
                    cmd11.Parameters.AddWithValue("@command", org_cmd)
                    rs = cmd11.ExecuteReader
                    rs.Read()
                    commands(2) = rs("command")
                    ' cmdindex(3) is kept for the fourth-level lookup.
                    cmdindex(3) = rs("cmd_index")
                    leaf_stmt = rs("leaf_stmt")
                    nextcmd_hrchy = rs("nextcmd_same_hierarchy")
                    If rs("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                        'next level command should be accessed
                        check_help_commandinfourthlevel(cmd_typed, leaf_stmt)
                    ElseIf rs("nextlevel") = False And UBound(cmd_typed_split) = 3 Then
                        'means there is next level ,but the hierarchy completes,sho conf module
                        'displays the carriage return for the lower level commands
                        cmd_help = cmd_help + vbCrLf + "carriage return"
                        cmd_help = cmd_help + key_scroll
                    ElseIf rs("nextlevel") = True And UBound(cmd_typed_split) = 3 Then
                        cmd_help = check_nextlevelhelpcommand_forthirdlevel(cmd_typed, leaf_stmt, nextcmd_hrchy)
                    ElseIf rs("nextlevel") = False And UBound(cmd_typed_split) > 3 Then
                    End If
                    rs.Close()
                End If
            End If
        End If
    End Sub
    Private Sub anglebrac_checkfor_helpcmdinthirdlevel(ByVal cmd_typed As String)
        Dim querystring2 As String, rs As OleDbDataReader, cmd2 As OleDb.OleDbCommand
        Dim ang_cmd As String = "<%", key_scroll As String = ""
        querystring2 = "SELECT * From commands3 WHERE commands3.command like '" & ang_cmd & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
        cmd2 = New OleDb.OleDbCommand(querystring2, con)
        rs = cmd2.ExecuteReader
        Dim Command_identifier As String, identifier_value As String, nextcmd_hrchy As Boolean, leaf_stmt As Boolean
        Do While rs.Read
            Command_identifier = rs("command")
            identifier_value = cmd_typed_split(3)
            If identfier_syntax_validate(Command_identifier, identifier_value) = True Then 'validating the syntax of the identifier of the commands
                commands(2) = cmd_typed_split(3)
                ' The identifier completes the command but further words follow it, so no help is
                ' given.
                If rs("nextlevel") = False And UBound(cmd_typed_split) >= 4 Then
                    'next command should be examined no further as the command is executed
                    Exit Do
                Else
                    If rs("nextlevel") = True And UBound(cmd_typed_split) = 3 Then
                        cmdindex(3) = rs("cmd_index")
                        leaf_stmt = rs("leaf_stmt")
                        nextcmd_hrchy = rs("nextcmd_same_hierarchy")
                        cmd_help = check_nextlevelhelpcommand_forthirdlevel(cmd_typed, leaf_stmt, nextcmd_hrchy)
                        Exit Do
                    ElseIf rs("nextlevel") = False And UBound(cmd_typed_split) = 3 Then
                        'command is expecting an identifier but no further alphanumeric values are there so carraige return is returned
                        cmd_help = cmd_help + vbCrLf + "carriage return"
                        cmd_help = cmd_help + key_scroll
                        Exit Do
                    ElseIf rs("nextlevel") = True Then
                        cmdindex(3) = rs("cmd_index")
                        leaf_stmt = rs("leaf_stmt")
                        check_help_commandinfourthlevel(cmd_typed, leaf_stmt)
                    End If


                End If
            End If
        Loop
        rs.Close()
    End Sub

End Class
