Partial Class frmswitchsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Binds one value per ? in a level query, so the query must have last_level + 2 marks. For
    ''' commands7, last_level 5 gives the word plus cmdindex(5) down to cmdindex(0), which is 7
    ''' values. For commands8, 6 gives 8, and for commands9, 7 gives 9. cmdindex(0) to
    ''' cmdindex(last_level) must already hold the matched parents.
    ''' </summary>
    Private Sub add_level_params(ByVal cmd_stmt As OleDb.OleDbCommand, ByVal cmd_word As String, ByVal last_level As Integer)

        'the typed word and the command indexes of the levels above are passed in the order of the query

        cmd_stmt.Parameters.AddWithValue("@command", cmd_word)
        Dim level As Integer
        For level = last_level To 0 Step -1
            ' OleDbCommand binds these by position to the ? marks and ignores the names, so the
            ' calls must follow the query's order: the typed word first, then the deepest parent's
            ' cmd_index, then each level down to commands1.
            cmd_stmt.Parameters.AddWithValue("@cmd_index" & level, CStr(cmdindex(level)))
        Next

    End Sub

    Private Function check_commandin_seventhlevel() As String


        'this function is called when there are more than 6 words to be checked

        Dim cmd_typed_wordseven As String
        ' The appended % makes this a prefix match, so abbreviations are accepted. For example,
        ' "int" becomes "int%" and matches every level-7 keyword starting with "int" under the
        ' matched parents. One row counts as a match and two rows as ambiguous.
        cmd_typed_wordseven = cmd_typed_split(6) + "%"
        Dim sql_acess As String
        check_commandin_seventhlevel = "Command Not Found"
        Dim cmd_stmt As OleDb.OleDbCommand
        Dim cmdreader As OleDb.OleDbDataReader

        sql_acess = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))"
        cmd_stmt = New OleDb.OleDbCommand(sql_acess, con)
        add_level_params(cmd_stmt, cmd_typed_wordseven, 5)
        cmdreader = cmd_stmt.ExecuteReader()

        'check whether command is valid

        Dim command_count As Integer
        command_count = 0
        While cmdreader.Read()
            command_count = command_count + 1
        End While
        cmdreader.Close()
        ' Placeholders are only tried when no keyword matches at all. With two or more keyword
        ' matches, only cmd_status changes, and the function result stays "Command Not Found".
        If command_count = 0 Then
            'command not found
            cmd_status = "Command Not Found"
            check_commandin_seventhlevel = anglebrac_checkfor_seventhlevel()

        ElseIf command_count >= 2 Then
            'more than one match command
            cmd_status = "Ambigiuos Command"

        ElseIf command_count = 1 Then
            'single command match and storing the command in the global command array 


            cmd_stmt = New OleDb.OleDbCommand(sql_acess, con)
            ' The counting loop used up the forward-only reader, so the same query and parameters
            ' are built again to read the single matching row.
            add_level_params(cmd_stmt, cmd_typed_wordseven, 5)
            cmdreader = cmd_stmt.ExecuteReader()

            cmdreader.Read()

            ' The full stored keyword is kept, not the typed abbreviation. cmdindex(6) must be set
            ' before any level-8 query, because those queries filter on it.
            commands(6) = cmdreader.Item("command")
            cmdindex(6) = cmdreader.Item("cmd_index")

            ' if user types more than 6 words but matches only 6 this condition is executed and everything from 7 word is returned as identifier

            If cmdreader.Item("nextlevel") = True And cmd_typed_words >= 7 Then


                check_commandin_seventhlevel = "Command Not Found"
                check_commandin_seventhlevel = check_commandin_eighthlevel()
                GoTo gto

                'if user types excatly 6 keywords this condiion is executed


            ElseIf cmdreader.Item("nextlevel") = False And cmd_typed_words >= 6 Then


            ElseIf cmdreader.Item("nextlevel") = True And cmd_typed_words = 6 Then

                ' Reached only when nextlevel is set and cmd_typed_words is exactly 6. The next
                ' word is only looked up here, and nothing is stored for level 7.
                check_commandin_seventhlevel = check_nextcommandin_eigthlevel()


            End If


' All branches end here. When none of them ran, including the empty one for nextlevel False, the
' result keeps the value set at the top of the function.
gto:        cmdreader.Close()

        End If

    End Function

    ''' <summary>
    ''' Tries the level-7 placeholder entries (stored commands starting with "&lt;") against
    ''' cmd_typed_split(6) when no keyword matched. If nothing validates, or the nextlevel False
    ''' branch is taken, the result is never assigned and the function returns Nothing.
    ''' </summary>
    Private Function anglebrac_checkfor_seventhlevel() As String

        Dim cmd_stmt_commands7 As OleDb.OleDbCommand

        ' The typed word is not part of this query. "<%" fetches every placeholder under the
        ' matched parents, and each one is then checked in code.
        cmd_stmt_commands7 = New OleDb.OleDbCommand("SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))", con)
        add_level_params(cmd_stmt_commands7, "<%", 5)

        Dim cmdreadr_commandsx As OleDb.OleDbDataReader
        cmdreadr_commandsx = cmd_stmt_commands7.ExecuteReader()

        Dim cmd_x As String
        Dim cmd_typed_wordx As String

        While cmdreadr_commandsx.Read()

            cmd_x = cmdreadr_commandsx.Item("command")

            cmd_typed_wordx = cmd_typed_split(6)

            ' The first placeholder that accepts the word is taken. There is no ORDER BY, so when
            ' several would accept it, the winner depends on the row order the database returns.
            If identfier_syntax_validate(cmd_x, cmd_typed_wordx) = True Then

                'if we find a command which syntax is the same as unique passed identifier in the 7th level and  nextlevel =1 execute the following code
                'and continue from the 8th levels
                If cmdreadr_commandsx.Item("nextlevel") = True And cmd_typed_words >= 7 Then

                    ' Item(0) is the first column of SELECT *, so this depends on the column order
                    ' of commands7. commands(6) is not filled on this path.
                    cmdindex(6) = cmdreadr_commandsx.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_seventhlevel = check_commandin_eighthlevel()

                    'if we find a command with syntax as the one of uniquely pased identier and nextlevel =0 execute the following code
                    'and continue from the 8th level

                ElseIf cmdreadr_commandsx.Item("nextlevel") = False And cmd_typed_words >= 6 Then

                    Exit While

                ElseIf cmdreadr_commandsx.Item("nextlevel") = True And cmd_typed_words = 6 Then

                    cmdindex(6) = cmdreadr_commandsx.Item(0)
                    anglebrac_checkfor_seventhlevel = check_nextcommandin_eigthlevel()

                End If

                ' The loop stops after the first placeholder that validates, even when none of the
                ' inner branches applied.
                Exit While

            End If

        End While

        cmdreadr_commandsx.Close()


    End Function

    ''' <summary>
    ''' Looks ahead one word into commands8 without storing anything for that level. It returns the
    ''' matched keyword, "Identifier", "Ambigiuos Command" or "Command Not Found". cmdindex(0) to
    ''' cmdindex(6) must already be set by the caller.
    ''' </summary>
    Private Function check_nextcommandin_eigthlevel() As String

        Dim sql_acess As String
        Dim cmd_typed_wordseven As String
        ' Reads the eighth element, so cmd_typed_split must hold at least eight entries or an
        ' IndexOutOfRangeException is thrown.
        cmd_typed_wordseven = cmd_typed_split(7) + "%"

        Dim cmd_stmt_commands8id As OleDb.OleDbCommand = Nothing
        Dim cmdreader_commands8id As OleDb.OleDbDataReader = Nothing

        Dim command8command As String
        Dim typed_command8command As String

        'the below match first word in the 8th level of next command if it is found, execute th eelow code.

        sql_acess = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)))))))"

        Dim command_count As Integer
        command_count = 0

        cmd_stmt_commands8id = New OleDb.OleDbCommand(sql_acess, con)
        add_level_params(cmd_stmt_commands8id, cmd_typed_wordseven, 6)
        cmdreader_commands8id = cmd_stmt_commands8id.ExecuteReader()

        While cmdreader_commands8id.Read()
            command_count = command_count + 1
        End While

        cmdreader_commands8id.Close()

        If command_count = 0 Then

            check_nextcommandin_eigthlevel = "Command Not Found"

            Dim cmd_stmt_commands8idx As OleDb.OleDbCommand
            Dim cmdreadr_commands8x As OleDb.OleDbDataReader

            'match birackets next level

            cmd_stmt_commands8idx = New OleDb.OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)))))))", con)
            add_level_params(cmd_stmt_commands8idx, "<%", 6)

            cmdreadr_commands8x = cmd_stmt_commands8idx.ExecuteReader()
            While cmdreadr_commands8x.Read()

                command8command = cmdreadr_commands8x.Item("command")

                typed_command8command = cmd_typed_split(7)

                If identfier_syntax_validate(command8command, typed_command8command) = True Then

                    ' The word fits a placeholder. Only this label is returned, and no index is
                    ' recorded.
                    check_nextcommandin_eigthlevel = "Identifier"

                    Exit While

                End If

            End While
            cmdreadr_commands8x.Close()

            'if user types in more than one command matching the first keyword of their next level

        ElseIf command_count >= 2 Then
            ' Unlike the check_commandin functions, which only set cmd_status, this one returns
            ' the ambiguity text itself. Callers see it with this exact spelling.
            check_nextcommandin_eigthlevel = "Ambigiuos Command"

            ' if a command matches the first of next level word then execute the below code
        ElseIf command_count = 1 Then

            Dim cmd_stmt_commands8ind As OleDb.OleDbCommand
            Dim cmdreader_commands8ind As OleDb.OleDbDataReader

            'execute the below is user finding the first unique command typed ans nextlevel returns a command name and not null
            '#######################################################################


            cmd_stmt_commands8ind = New OleDb.OleDbCommand(sql_acess, con)
            add_level_params(cmd_stmt_commands8ind, cmd_typed_wordseven, 6)
            cmdreader_commands8ind = cmd_stmt_commands8ind.ExecuteReader()

            cmdreader_commands8ind.Read()

            ' A keyword is returned unless it is a leaf_stmt entry while cmd_edit is "edit". In
            ' that case the lookahead reports "Command Not Found".
            If cmdreader_commands8ind.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_eigthlevel = cmdreader_commands8ind.Item("command")
            Else
                check_nextcommandin_eigthlevel = "Command Not Found"

            End If

            '#######################################################################
            cmdreader_commands8ind.Close()

        End If

    End Function

    ''' <summary>
    ''' The same steps as check_commandin_seventhlevel, one level deeper. It matches
    ''' cmd_typed_split(7) against commands8 and stores commands(7) and cmdindex(7) on a single
    ''' match.
    ''' </summary>
    Private Function check_commandin_eighthlevel() As String

        Dim cmd_typed_wordeight As String
        cmd_typed_wordeight = cmd_typed_split(7) + "%"
        Dim sql_acess As String
        check_commandin_eighthlevel = "Command Not Found"
        Dim cmd_stmt As OleDb.OleDbCommand
        Dim cmdreader As OleDb.OleDbDataReader

        sql_acess = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)))))))"

        cmd_stmt = New OleDb.OleDbCommand(sql_acess, con)
        ' last_level 6 binds the word plus cmdindex(6) down to cmdindex(0), which matches the 8 ?
        ' marks in the commands8 query.
        add_level_params(cmd_stmt, cmd_typed_wordeight, 6)
        cmdreader = cmd_stmt.ExecuteReader()

        'check whether command is valid

        Dim command_count As Integer
        command_count = 0
        While cmdreader.Read()
            command_count = command_count + 1
        End While
        cmdreader.Close()
        If command_count = 0 Then
            'command not found
            cmd_status = "Command Not Found"


            check_commandin_eighthlevel = anglebrac_checkfor_eighthlevel()

        ElseIf command_count >= 2 Then

            'more than one match command
            cmd_status = "Ambigiuos Command"


        ElseIf command_count = 1 Then
            'single command match and storing the command in the global command array 


            cmd_stmt = New OleDb.OleDbCommand(sql_acess, con)
            ' Rebuilt because the counting reader was consumed. It must bind exactly what the
            ' counting query bound, or the row read here may differ from the one counted.
            add_level_params(cmd_stmt, cmd_typed_wordeight, 6)
            cmdreader = cmd_stmt.ExecuteReader()

            cmdreader.Read()

            commands(7) = cmdreader.Item("command")
            cmdindex(7) = cmdreader.Item("cmd_index")

            ' if user types more than 7 words but matches only 7 this condition is executed and everything from 8 word is returned as identifier

            If cmdreader.Item("nextlevel") = True And cmd_typed_words >= 8 Then


                check_commandin_eighthlevel = "Command Not Found"
                check_commandin_eighthlevel = check_commandin_ninethlevel()
                ' Skips the remaining branches and goes straight to closing the reader. The deeper
                ' result has already been assigned.
                GoTo gto

                'if user types excatly 7 keywords this condiion is executed


            ElseIf cmdreader.Item("nextlevel") = False And cmd_typed_words >= 7 Then


            ElseIf cmdreader.Item("nextlevel") = True And cmd_typed_words = 7 Then

                check_commandin_eighthlevel = check_nextcommandin_ninethlevel()


            End If


gto:        cmdreader.Close()

        End If

    End Function


    ''' <summary>
    ''' Placeholder fallback for level 8, the same as the level-7 version. It reads
    ''' cmd_typed_split(7) and returns Nothing when no entry validates.
    ''' </summary>
    Private Function anglebrac_checkfor_eighthlevel() As String

        Dim cmd_stmt_commands7 As OleDb.OleDbCommand

        cmd_stmt_commands7 = New OleDb.OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)))))))", con)
        add_level_params(cmd_stmt_commands7, "<%", 6)

        Dim cmdreadr_commandsx As OleDb.OleDbDataReader
        cmdreadr_commandsx = cmd_stmt_commands7.ExecuteReader()

        Dim cmd_x As String
        Dim cmd_typed_wordx As String

        While cmdreadr_commandsx.Read()

            cmd_x = cmdreadr_commandsx.Item("command")

            cmd_typed_wordx = cmd_typed_split(7)

            If identfier_syntax_validate(cmd_x, cmd_typed_wordx) = True Then

                'if we find a command which syntax is the same as unique passed identifier in the 8th level and  nextlevel =1 execute the following code
                'and continue from the 9th levels
                If cmdreadr_commandsx.Item("nextlevel") = True And cmd_typed_words >= 8 Then

                    ' Relies on cmd_index being the first column of commands8.
                    cmdindex(7) = cmdreadr_commandsx.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_eighthlevel = check_commandin_ninethlevel()

                    'if we find a command with syntax as the one of uniquely pased identier and nextlevel =0 execute the following code
                    'and continue from the 9th level

                ElseIf cmdreadr_commandsx.Item("nextlevel") = False And cmd_typed_words >= 7 Then

                    Exit While

                ElseIf cmdreadr_commandsx.Item("nextlevel") = True And cmd_typed_words = 7 Then

                    cmdindex(7) = cmdreadr_commandsx.Item(0)
                    anglebrac_checkfor_eighthlevel = check_nextcommandin_ninethlevel()

                End If

                Exit While

            End If

        End While

        cmdreadr_commandsx.Close()


    End Function


    ''' <summary>
    ''' Lookahead into commands9 for cmd_typed_split(8), the same as the level-8 lookahead. It
    ''' requires cmdindex(0) to cmdindex(7) to be set.
    ''' </summary>
    Private Function check_nextcommandin_ninethlevel() As String

        Dim sql_acess As String
        Dim cmd_typed_wordeight As String
        cmd_typed_wordeight = cmd_typed_split(8) + "%"

        Dim cmd_stmt_commands9id As OleDb.OleDbCommand = Nothing
        Dim cmdreader_commands9id As OleDb.OleDbDataReader = Nothing

        Dim command9command As String
        Dim typed_command9command As String

        'the below match first word in the 9th level of next command if it is found, execute th eelow code.

        sql_acess = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))))"

        Dim command_count As Integer
        command_count = 0

        cmd_stmt_commands9id = New OleDb.OleDbCommand(sql_acess, con)
        ' last_level 7 gives nine values for the nine ? marks in the commands9 query.
        add_level_params(cmd_stmt_commands9id, cmd_typed_wordeight, 7)
        cmdreader_commands9id = cmd_stmt_commands9id.ExecuteReader()

        While cmdreader_commands9id.Read()
            command_count = command_count + 1
        End While

        cmdreader_commands9id.Close()

        If command_count = 0 Then

            check_nextcommandin_ninethlevel = "Command Not Found"

            Dim cmd_stmt_commands9idx As OleDb.OleDbCommand
            Dim cmdreadr_commands9x As OleDb.OleDbDataReader

            'match birackets next level

            cmd_stmt_commands9idx = New OleDb.OleDbCommand("SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))))", con)
            add_level_params(cmd_stmt_commands9idx, "<%", 7)

            cmdreadr_commands9x = cmd_stmt_commands9idx.ExecuteReader()
            While cmdreadr_commands9x.Read()

                command9command = cmdreadr_commands9x.Item("command")

                typed_command9command = cmd_typed_split(8)

                If identfier_syntax_validate(command9command, typed_command9command) = True Then

                    check_nextcommandin_ninethlevel = "Identifier"

                    Exit While

                End If

            End While
            cmdreadr_commands9x.Close()

            'if user types in more than one command matching the first keyword of their next level

        ElseIf command_count >= 2 Then
            check_nextcommandin_ninethlevel = "Ambigiuos Command"

            ' if a command matches the first of next level word then execute the below code
        ElseIf command_count = 1 Then

            Dim cmd_stmt_commands9ind As OleDb.OleDbCommand
            Dim cmdreader_commands9ind As OleDb.OleDbDataReader

            'execute the below is user finding the first unique command typed ans nextlevel returns a command name and not null
            '#######################################################################


            cmd_stmt_commands9ind = New OleDb.OleDbCommand(sql_acess, con)
            add_level_params(cmd_stmt_commands9ind, cmd_typed_wordeight, 7)
            cmdreader_commands9ind = cmd_stmt_commands9ind.ExecuteReader()

            cmdreader_commands9ind.Read()

            If cmdreader_commands9ind.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_ninethlevel = cmdreader_commands9ind.Item("command")

            Else
                check_nextcommandin_ninethlevel = "Command Not Found"

            End If

            '#######################################################################
            cmdreader_commands9ind.Close()

        End If

    End Function

    ''' <summary>
    ''' The same steps as the level-7 and level-8 checks, applied to commands9 and
    ''' cmd_typed_split(8).
    ''' </summary>
    Private Function check_commandin_ninethlevel() As String

        'this function is called when there are more than 8 words to be checked

        Dim cmd_typed_wordeight As String
        ' The prefix wildcard keeps abbreviation matching consistent with the upper levels.
        cmd_typed_wordeight = cmd_typed_split(8) + "%"
        Dim sql_acess As String
        check_commandin_ninethlevel = "Command Not Found"
        Dim cmd_stmt As OleDb.OleDbCommand
        Dim cmdreader As OleDb.OleDbDataReader

        sql_acess = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))))"

        cmd_stmt = New OleDb.OleDbCommand(sql_acess, con)
        add_level_params(cmd_stmt, cmd_typed_wordeight, 7)
        cmdreader = cmd_stmt.ExecuteReader()

        'check whether command is valid

        Dim command_count As Integer
        command_count = 0
        While cmdreader.Read()
            command_count = command_count + 1
        End While
        cmdreader.Close()
        If command_count = 0 Then
            'command not found
            cmd_status = "Command Not Found"


            ' Only reached when no keyword in commands9 starts with the typed word.
            check_commandin_ninethlevel = anglebrac_checkfor_ninethlevel()

        ElseIf command_count >= 2 Then

            'more than one match command
            cmd_status = "Ambigiuos Command"


        ElseIf command_count = 1 Then
            'single command match and storing the command in the global command array 


            cmd_stmt = New OleDb.OleDbCommand(sql_acess, con)
            add_level_params(cmd_stmt, cmd_typed_wordeight, 7)
            cmdreader = cmd_stmt.ExecuteReader()

            cmdreader.Read()

            ' Stored before descending, because the level-10 calls below build on cmdindex(8).
            commands(8) = cmdreader.Item("command")
            cmdindex(8) = cmdreader.Item("cmd_index")

            ' if user types more than 8 words but matches only 8 this condition is executed and everything from 9 word is returned as identifier

            If cmdreader.Item("nextlevel") = True And cmd_typed_words >= 9 Then


                check_commandin_ninethlevel = "Command Not Found"
                check_commandin_ninethlevel = check_commandin_tenthlevel()
                GoTo gto

                'if user types excatly 8 keywords this condiion is executed


            ElseIf cmdreader.Item("nextlevel") = False And cmd_typed_words >= 8 Then


            ElseIf cmdreader.Item("nextlevel") = True And cmd_typed_words = 8 Then

                check_commandin_ninethlevel = check_nextcommandin_tenthlevel()


            End If


gto:        cmdreader.Close()

        End If

    End Function

    Private Function anglebrac_checkfor_ninethlevel() As String

        Dim cmd_stmt_commands9 As OleDb.OleDbCommand

        cmd_stmt_commands9 = New OleDb.OleDbCommand("SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ?  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))))", con)
        add_level_params(cmd_stmt_commands9, "<%", 7)

        Dim cmdreadr_commands9x As OleDb.OleDbDataReader
        cmdreadr_commands9x = cmd_stmt_commands9.ExecuteReader()

        Dim cmd_x As String
        Dim cmd_typed_wordx As String

        While cmdreadr_commands9x.Read()

            cmd_x = cmdreadr_commands9x.Item("command")

            cmd_typed_wordx = cmd_typed_split(8)

            If identfier_syntax_validate(cmd_x, cmd_typed_wordx) = True Then

                'if we find a command which syntax is the same as unique passed identifier in the 9th level and  nextlevel =1 execute the following code
                'and continue from the 10th levels
                If cmdreadr_commands9x.Item("nextlevel") = True And cmd_typed_words >= 9 Then

                    ' Depends on cmd_index being the first column of commands9.
                    cmdindex(8) = cmdreadr_commands9x.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_ninethlevel = check_commandin_tenthlevel()

                    'if we find a command with syntax as the one of uniquely pased identier and nextlevel =0 execute the following code
                    'and continue from the 10th level

                ElseIf cmdreadr_commands9x.Item("nextlevel") = False And cmd_typed_words >= 8 Then

                    Exit While

                ElseIf cmdreadr_commands9x.Item("nextlevel") = True And cmd_typed_words = 8 Then

                    cmdindex(8) = cmdreadr_commands9x.Item(0)
                    anglebrac_checkfor_ninethlevel = check_nextcommandin_tenthlevel()

                End If

                ' Only the first validating placeholder is considered, even if it leads nowhere.
                Exit While

            End If

        End While

        cmdreadr_commands9x.Close()


    End Function
   

End Class
