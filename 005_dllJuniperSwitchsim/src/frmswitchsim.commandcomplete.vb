Imports System.Data.OleDb 'MSacess provider


Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    Private Sub cmdnetwdgm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnetwdgm.Click

        Dim frmdgm As New frmNetdgm
        frmdgm.ShowDialog()
        If gblnnetdgmclose = False Then
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            ' Assigning SelectedText over the whole text leaves the caret after the added prompt,
            ' ready for typing.
            txtconsole.SelectedText = txtconsole.Text + vbNewLine + cli_prompt
            txtconsole.Focus()
        Else
            If gblnnetdgmclose = True Then
                ' The flag is cleared here so that the next time the diagram closes it starts from
                ' False.
                gblnnetdgmclose = False
                txtconsole.Focus()
            End If
        End If

    End Sub

    'this function partially completes commands with a space in between them
    Public Function command_complete(ByVal cmd_typed_banner As String, ByVal cmd_typed As String) As String

        Dim status As String = "Command Not Found"
        cmd_response = ""
        Dim cmd_strcomplete As String
        Dim cmd_typed_split2() As String
        Dim cmd_typed_split1() As String
        Dim cmd_strcompl3 As String
        Dim i As Integer = 0

        ' Slots 0 to 9 are cleared, so commands and cmdindex must hold at least ten elements. Each
        ' level fills its own slot, and the queries read the slots of the levels above.
        Do Until i > 9
            'first clear all command parts array and index array
            commands(i) = ""
            cmdindex(i) = 0
            i = i + 1
        Loop

        'check if command is executed in operational mode, append omcmd prefix to cmd_typed_banner 
        If mode = "om" Then
            cmd_typed_banner = "omcmd " + cmd_typed_banner
        End If

        status = ""

        ' Doubling the quote stops a typed ' from ending the SQL string literal. Every typed word
        ' ends up inside the LIKE literals below.
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''") 'replace all ' character with ''

        cmd_typed_split = Split(cmd_typed_banner, " ")

        ' cmd_edit keeps the banner's first word after the prefix is added. In "om" mode it is
        ' therefore "omcmd", never "edit".
        cmd_edit = cmd_typed_split(0)
        ' The choice is made on cmd_typed rather than the banner. A single typed word goes to
        ' Cmd_Fill_Level1 even in "om" mode, where the banner carries the prefix.
        If InStr(cmd_typed, " ") = 0 Then
            'first level full or partially typed commands
            If procto_fillfirstlevelcommand(cmd_typed) Then
                status = Cmd_Fill_Level1(cmd_typed)
            Else
                status = "Command Not Found"
            End If
        Else
            ' Word 0 of the banner is dropped, so matching starts from the second word.
            cmd_typed_banner = cmd_typed_split(1)
            For i = 2 To UBound(cmd_typed_split)
                cmd_typed_banner = cmd_typed_banner + " " + cmd_typed_split(i)
            Next
            cmd_strcomplete = cmd_typed_banner
            If InStr(cmd_strcomplete, "[") Then 'command contains []

                cmd_typed_split2 = Split(cmd_typed_banner, "[")

                If InStr(cmd_strcomplete, "]") Then ' right bracket found

                    cmd_typed_split1 = Split(cmd_typed_split2(1), "]")
                    ' Spaces inside the bracketed list become "SPACE", so the list stays one word
                    ' when split on spaces. Example: "a [b c]" gives "a bSPACEc". Only the first
                    ' bracket pair is handled.
                    cmd_strcompl3 = Replace(cmd_typed_split1(0), " ", "SPACE")
                    cmd_strcomplete = cmd_typed_split2(0) + cmd_strcompl3 + " " + cmd_typed_split1(1)
                    cmd_strcomplete = RTrim(cmd_strcomplete)
                Else ' right bracket not yet found            
                    ' Without a closing bracket, the brackets are removed and the words are
                    ' matched separately.
                    cmd_strcomplete = Replace(cmd_strcomplete, "[", "")
                    cmd_strcomplete = Replace(cmd_strcomplete, "]", "")
                End If
                cmd_typed_split2 = Split(cmd_strcomplete, " ")
                cmd_typed_split = Split(cmd_strcomplete, " ")

                ' Example: "set system host" splits into three words, UBound 2, so cmd_typed_words
                ' is 1. A level N descends when the count reaches N and probes the next, partial
                ' word when the count equals N - 1.
                cmd_typed_words = UBound(cmd_typed_split) - 1 'minus 1 to account for the command mode

            Else 'no [] in the command

                cmd_typed_split = Split(cmd_typed_banner, " ")
                cmd_typed_split2 = Split(cmd_typed_banner, " ")
                cmd_typed_words = UBound(cmd_typed_split) - 1 'minus 1 to account for the command mode
            End If

            ' Only the first remaining word is matched here. The deeper levels read
            ' cmd_typed_split, cmd_typed_words and cmdindex from fields, so all three must be set
            ' before this call.
            status = check_commandin_firstlevel(cmd_typed_split(0))

        End If
        Return status


    End Function
    Private Function check_commandin_firstlevel(ByVal cmdtyped As String) As String

        Dim status As String
        Dim reader As OleDbDataReader
        Dim command_count As Integer = 0

        cmdtyped = cmdtyped + "%"  'this is require to work with "like" clause as % represents zero or more characters in a ms access query

        ' mode and dev_used_ind restrict the first level to the current mode and device.
        ' dev_used_ind is appended without quotes, so it is compared as a number.
        Dim sql As String = "SELECT * From commands1 WHERE command like '" + cmdtyped _
                            + "' and commandmode = '" + mode + "' and ref=" & dev_used_ind

        Dim cmd As New OleDbCommand(sql, con)

        reader = cmd.ExecuteReader()
        ' 1: Get The Count of Read data
        While reader.Read()
            command_count += 1

        End While
        reader.Close()
        If command_count = 0 Then
            status = "Command Not Found"
        Else

            ' Matching is by prefix, so a complete word is still ambiguous when another command
            ' starts with it: "show" and "shows" both match "show%".
            If command_count >= 2 Then
                status = "Ambigiuos Command"
            Else

                If command_count = 1 Then

                    ' The same query runs a second time because the first pass only counted rows.
                    ' With exactly one match this run reads that row, so the table must not change
                    ' between the two runs.
                    Dim cmd1 As New OleDbCommand(sql, con)
                    reader = cmd1.ExecuteReader()
                    reader.Read()
                    status = ""
                    commands(0) = reader("command")
                    cmdindex(0) = reader("cmd_index")
                    ' nextlevel marks a row that has children. Together with the word count it
                    ' decides whether to match the next word fully, probe it as a partial word, or
                    ' stop.
                    If reader("nextlevel") = True And cmd_typed_words >= 1 Then
                        status = "Command Not Found"

                        status = check_commandin_secondlevel()
                    Else
                        ' On this path status is never assigned, so the function returns Nothing
                        ' rather than a message.
                        If reader("nextlevel") = False And cmd_typed_words >= 0 Then

                            'check next command fields in the same command level
                        Else
                            If reader("nextlevel") = True And cmd_typed_words = 0 Then
                                status = check_nextcommandin_seclevel()
                            Else
                                If UBound(cmd_typed_split) = 0 Then
                                    ' A single remaining word completes to the full command text
                                    ' here. The same "edit" leaf rule applies as at the deeper
                                    ' levels.
                                    status = "Command Not Found"
                                    'If the entire command is fulfilled in the first level, but nextlevel field is marked true

                                    If reader("leaf_stmt") = False Or CStr(cmd_edit) <> "edit" Then status = reader("command")
                                End If
                            End If
                        End If
                    End If

                    reader.Close()

                End If
            End If
        End If

        Return status
    End Function

    Private Function check_nextcommandin_seclevel() As String
        Dim status As String
        Dim commandtyped As String
        ' "<%" picks the rows whose text starts with "<", which are the identifier placeholders.
        ' The typed word is checked against each one, and the first whose syntax fits gives
        ' "Identifier".
        Dim brac_left As String = "<%"
        Dim b As String

        Dim counter As Integer
        Dim reader As OleDbDataReader

        'first search for any command in the second level with the next command (first usable command followed after a space)
        Dim cmdtyped As String = cmd_typed_split(1) + "%" 'try to match all commands in the next level that start with the character

        'commands2 command are always unique as they use the reference of commands1 in the ref 
        'field this property is used in the query below. So the next command
        'search will only happen at the correct spot. This query picks all commands under the branch of the first level command.
        Dim sql1 As String = "SELECT * From commands2 WHERE commands2.command like '" + cmdtyped + "' and " _
                    + "ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "') "

        ' This runs only when cmd_typed_words is 0, i.e. UBound 1, so cmd_typed_split(1) exists.
        Dim cmd As New OleDbCommand(sql1, con)
        reader = cmd.ExecuteReader()
        counter = 0 'reset counter

        While reader.Read()
            counter += 1
        End While
        reader.Close()

        If counter = 0 Then
            status = "Command Not Found"

            'no matching command found at second level so try '<' at the first command after space
            Dim sql As String = "SELECT * From commands2 WHERE commands2.command like '" + brac_left + "' and " _
                                     + "ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')"

            Dim cmd2 As New OleDbCommand(sql, con)
            reader = cmd2.ExecuteReader()

            While reader.Read() 'go through all the command that start with the cmdtyped and search if any command has the identifier syntax right

                commandtyped = reader("command")

                b = cmd_typed_split(1)
                If identfier_syntax_validate(commandtyped, b) Then
                    status = "Identifier"
                    Exit While
                Else
                    'No syntax match, do nothing
                End If
            End While

            reader.Close()

        Else

            If counter >= 2 Then
                status = "Ambigiuos Command"
            Else

                If counter = 1 Then

                    Dim cmd1 As New OleDbCommand(sql1, con)
                    reader = cmd1.ExecuteReader()
                    reader.Read()
                    status = "Command Not Found"
                    ' The result is the full command text, which completes the partial word. The
                    ' exception is a leaf statement typed after "edit", which stays not found.
                    If reader("leaf_stmt") = False Or CStr(cmd_edit) <> "edit" Then status = reader("command")
                    reader.Close()
                End If
            End If
        End If
        Return status
    End Function

    Private Function check_commandin_secondlevel() As String

        Dim status As String
        Dim cmdtyped_sec As String
        Dim counter As Integer
        Dim reader As OleDbDataReader

        'do the same for the second level

        'sql1 is for second level commands searches
        cmdtyped_sec = cmd_typed_split(1) + "%"

        Dim sql1 As String = "SELECT * From commands2 WHERE commands2.command like '" + cmdtyped_sec + "' and " _
                            + "ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')"

        Dim cmd1 As New OleDbCommand(sql1, con)
        reader = cmd1.ExecuteReader()

        counter = 0
        While reader.Read()
            counter = counter + 1
        End While
        reader.Close()

        If counter = 0 Then  'no command in second level found

            ' Only cmd_status is set here. The value returned comes from the identifier search.
            cmd_status = "Command Not Found"
            'Search for <commandtype first ie identifiers
            status = anglebrac_checkfor_seclevel()

        Else

            If counter >= 2 Then 'more than one second level command found
                ' cmd_status records the ambiguity, and the same text is returned as status.
                cmd_status = "Ambigiuos Command"
                status = "Ambigiuos Command"
            Else

                'only one second level command found
                cmd_status = ""

                Dim cmd2 As New OleDbCommand(sql1, con)
                reader = cmd2.ExecuteReader()

                reader.Read()
                commands(1) = reader("command")
                cmdindex(1) = reader("cmd_index")

                'search for third command and complete the command as validate the command entered
                If reader("nextlevel") = True And cmd_typed_words >= 2 Then

                    status = check_commandin_thirdlevel()
                Else
                    If reader("nextlevel") = False And cmd_typed_words >= 1 Then
                        'check next command fields in the same command level

                    Else
                        If reader("nextlevel") = True And cmd_typed_words = 1 Then
                            status = check_nextcommandin_thirdlevel()
                        End If

                    End If

                End If

                reader.Close()
            End If

        End If
        Return status

    End Function

    Private Function anglebrac_checkfor_seclevel() As String
        Dim command_2 As String
        Dim reader As OleDbDataReader
        Dim commandtyped As String
        Dim status As String

        Dim brac_left As String = "<%"
        Dim sql As String = "SELECT * From commands2 WHERE commands2.command like '" + brac_left + "' and " _
                            + "ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')"

        Dim cmd2 As New OleDbCommand(sql, con)
        reader = cmd2.ExecuteReader()

        While reader.Read() 'go through all the command that start with the cmdtyped and search if any command has the identifier syntax right

            commandtyped = reader("command")
            command_2 = cmd_typed_split(1)
            If identfier_syntax_validate(commandtyped, command_2) Then ' search all array to look for the matching syntax

                If reader("nextlevel") = True And cmd_typed_words >= 2 Then
                    ' reader(0) is the row's first column, and it is stored where cmd_index goes
                    ' on the other paths. The first column of commands2 therefore has to stay
                    ' cmd_index.
                    cmdindex(1) = reader(0)
                    cmd_status = "Command Not Found"
                    status = check_commandin_thirdlevel()

                Else 'syntax matches and words Entered <=2, The third command word can be a white space
                    If reader("nextlevel") = False And cmd_typed_words >= 1 Then
                        'check next command fields in the same command level

                    Else
                        If reader("nextlevel") = True And cmd_typed_words = 1 Then
                            cmdindex(1) = reader(0)
                            status = check_nextcommandin_thirdlevel()
                        End If
                    End If
                End If
                ' The loop stops at the first placeholder whose syntax fits, even when the word
                ' count sends nothing deeper. Later placeholders are never tried.
                Exit While
            End If
        End While
        reader.Close()

        Return status
    End Function

    Private Function check_nextcommandin_thirdlevel() As String
        Dim status As String
        Dim commandtyped As String
        Dim brac_left As String = "<%"
        Dim counter As Integer
        Dim reader As OleDbDataReader
        Dim command_3 As String

        ' Each level's ref points at its parent's cmd_index, so the nested IN clauses keep the
        ' search inside the branch chosen above. cmdindex(0) and cmdindex(1) must already be set.
        ' cmd_typed_split(2) exists because callers arrive here only when cmd_typed_words is 1,
        ' which means UBound is 2.
        Dim sql1 As String = "SELECT * From commands3 WHERE commands3.command like '" + cmd_typed_split(2) + "%' and " _
                   + "ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) _
                   & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))"

        Dim cmd As New OleDbCommand(sql1, con)
        reader = cmd.ExecuteReader()
        counter = 0 'reset counter

        While reader.Read()
            counter += 1
        End While
        reader.Close()

        If counter = 0 Then
            status = "Command Not Found"

            'no matching command found at third level so try '<' at the next command after space
            Dim sql As String = "SELECT * From commands3 WHERE commands3.command like '" + brac_left + "' and " _
                        + "ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) _
                        & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))"

            Dim cmd2 As New OleDbCommand(sql, con)
            reader = cmd2.ExecuteReader()

            While reader.Read() 'go through all the command that start with the cmdtyped and search if any command has the identifier syntax right
                commandtyped = reader("command")

                command_3 = cmd_typed_split(2)
                If identfier_syntax_validate(commandtyped, command_3) Then ' identgifier syntax correct
                    status = "Identifier"
                    Exit While
                Else
                    'No syntax match, do nothing
                End If
            End While
            reader.Close()
        Else

            If counter >= 2 Then
                status = "Ambigiuos Command"
            Else

                If counter = 1 Then

                    Dim cmd1 As New OleDbCommand(sql1, con)
                    reader = cmd1.ExecuteReader()
                    reader.Read()
                    status = "Command Not Found"
                    If reader("leaf_stmt") = False Or CStr(cmd_edit) <> "edit" Then status = reader("command")
                    reader.Close()
                End If
            End If
        End If
        Return status
    End Function
    Private Function check_commandin_thirdlevel() As String
        Dim status As String
        Dim reader As OleDbDataReader
        Dim cmdtyped_sec As String
        Dim counter As Integer

        ' This runs only when cmd_typed_words is at least 2, so cmd_typed_split(2) exists.
        cmdtyped_sec = cmd_typed_split(2) + "%"

        Dim sql1 As String = "SELECT * From commands3 WHERE commands3.command like '" + cmdtyped_sec + "' and " _
                  + "ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) _
                  & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))"

        Dim cmd1 As New OleDbCommand(sql1, con)
        reader = cmd1.ExecuteReader()

        counter = 0
        While reader.Read()
            counter = counter + 1
        End While
        reader.Close()

        If counter = 0 Then
            cmd_status = "Command Not Found"
            status = anglebrac_checkfor_thirdlevel()

        Else
            If counter >= 2 Then
                ' As at the second level, cmd_status is set here and the same text is returned
                ' as status.
                cmd_status = "Ambigiuos Command"
                status = "Ambigiuos Command"

            Else
                If counter = 1 Then
                    cmd_status = "Command Not Found"

                    Dim cmd2 As New OleDbCommand(sql1, con)
                    reader = cmd2.ExecuteReader()

                    reader.Read()
                    commands(2) = reader("command")
                    cmdindex(2) = reader("cmd_index")
                    If reader("nextlevel") = True And cmd_typed_words >= 3 Then

                        status = "Command Not Found"
                        status = check_commandin_fourthlevel()
                    Else
                        If reader("nextlevel") = False And cmd_typed_words >= 2 Then
                            'check next command fields in the same command level

                        Else
                            If reader("nextlevel") = True And cmd_typed_words = 2 Then
                                status = check_nextcommandin_fourthlevel()
                            End If
                        End If
                    End If

                    reader.Close()
                End If
            End If

        End If

        Return status


    End Function

    Private Function anglebrac_checkfor_thirdlevel() As String
        Dim command_3 As String
        Dim brac_left As String = "<%"
        Dim command_typed As String
        Dim reader As OleDbDataReader
        Dim status As String

        Dim sql As String = "SELECT * From commands3 WHERE commands3.command like '" + brac_left + "' and " _
                     + "ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) _
                     & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))"

        Dim cmd2 As New OleDbCommand(sql, con)
        reader = cmd2.ExecuteReader()

        While reader.Read() 'go through all the command that start with the cmdtyped and search if any command has the identifier syntax right
            command_typed = reader("command")
            command_3 = cmd_typed_split(2)
            If identfier_syntax_validate(command_typed, command_3) Then ' identifier syntax correct

                If reader("nextlevel") = True And cmd_typed_words >= 3 Then
                    ' This is the same ordinal read as at the second level, so the first column of
                    ' commands3 must be cmd_index.
                    cmdindex(2) = reader(0)
                    cmd_status = "Command Not Found"
                    status = check_commandin_fourthlevel()
                Else
                    If reader("nextlevel") = False And cmd_typed_words >= 2 Then

                    Else
                        If reader("nextlevel") = True And cmd_typed_words = 2 Then
                            cmdindex(2) = reader(0)
                            status = check_nextcommandin_fourthlevel()
                        End If
                    End If
                End If
                Exit While
            End If
        End While
        reader.Close()
        Return status
    End Function
    Private Function check_nextcommandin_fourthlevel() As String
        Dim command_4 As String
        Dim status As String
        Dim commandtyped As String
        Dim brac_left As String = "<%"


        ' Callers reach this only when cmd_typed_words is 2, so cmd_typed_split(3) exists.
        ' cmdindex(0) to cmdindex(2) must already be set.
        Dim sql1 As String = "SELECT * From commands4 WHERE commands4.command like '" + cmd_typed_split(3) + "%' and " _
          + "ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(2) _
          & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) _
          & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))"

        Dim cmd As New OleDbCommand(sql1, con)
        Dim reader As OleDbDataReader = cmd.ExecuteReader()
        Dim counter As Integer
        While reader.Read()
            counter += 1
        End While
        reader.Close()

        If counter = 0 Then
            status = "Command Not Found"

            'no matching command found at fourth level so try '<' at the next command after space
            Dim sql As String = "SELECT * From commands4 WHERE commands4.command like '" + brac_left + "' and " _
                        + "ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) _
                        & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) _
                        & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))"

            Dim cmd2 As New OleDbCommand(sql, con)
            reader = cmd2.ExecuteReader()

            While reader.Read() 'go through all the command that start with the cmdtyped and search if any command has the identifier syntax right

                commandtyped = reader("command")

                command_4 = cmd_typed_split(3)
                If identfier_syntax_validate(commandtyped, command_4) Then
                    status = "Identifier"
                    Exit While
                Else
                    'No syntax match, do nothing
                End If
            End While

            reader.Close()

        Else

            If counter >= 2 Then
                status = "Ambigiuos Command"
            Else

                If counter = 1 Then

                    Dim cmd1 As New OleDbCommand(sql1, con)
                    reader = cmd1.ExecuteReader()
                    reader.Read()
                    status = "Command Not Found"
                    If reader("leaf_stmt") = False Or CStr(cmd_edit) <> "edit" Then status = reader("command")
                    reader.Close()
                End If
            End If
        End If

        Return status
    End Function

End Class
