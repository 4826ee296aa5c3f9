Partial Public Class frmswitchsim
    Inherits Form

    ''' <summary>
    ''' Matches the fourth typed word against the commands4 children of the rows chosen at levels
    ''' one to three, falling back to placeholder rows. It records the match in commands(3) and
    ''' cmdindex(3) before descending. Status goes to cmd_status; the return value is the deeper
    ''' level's result or Nothing.
    ''' </summary>
    Private Function check_commandin_fourthlevel() As String

        check_commandin_fourthlevel = Nothing 'Return Value
        ' The trailing % turns the typed word into a prefix pattern: "int" becomes "int%", so an
        ' abbreviation matches every level-four word that starts with it. A % or _ typed by the
        ' user also acts as a wildcard in LIKE.
        Dim cmdloop As String = cmd_typed_split(3) + "%" 'command to be matched at fourth level of hierarchy
        Dim cmdread As OleDb.OleDbDataReader 'Variable to Read Data
        ' Each nested ref IN step requires the parent row to be the one recorded in cmdindex for
        ' its level. A word therefore only matches under the path already chosen, and cmdindex(0)
        ' to cmdindex(2) must be filled before this runs.
        Dim cmd As String = "SELECT * From commands4 WHERE commands4.command like ?" _
                        & " and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))"
        Dim likecommand As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
        ' OleDb binds each ? by position and ignores the name "@command". Any extra ? added to
        ' this query needs its parameter added in the same order.
        likecommand.Parameters.AddWithValue("@command", cmdloop)
        cmdread = likecommand.ExecuteReader() 'Execute query
        ' The rows are only counted here. The reader is closed afterwards, so the single-match
        ' case below has to run the same query again to read the row.
        Dim count As Integer = 0 'Counter variable to count records
        While cmdread.Read() 'Loop till there is no record
            count = count + 1 'increment record count
        End While
        cmdread.Close() 'Close the reader
        ' When no keyword starts with the typed word, the word may still be a value for a
        ' placeholder row written in <...>.
        If count = 0 Then 'No record found
            cmd_status = "Command Not Found"
            check_commandin_fourthlevel = anglebrac_checkfor_fourthlevel()
            Exit Function
        ElseIf count >= 2 Then 'More then one command found
            cmd_status = "Ambigiuos Command"
            Exit Function
        ElseIf count = 1 Then 'Only 1 possible command found
            ' Set before reading the row, so any outcome that a deeper level does not overwrite
            ' reports not found.
            cmd_status = "Command Not Found"
            Dim likecommand1 As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
            likecommand1.Parameters.AddWithValue("@command", cmdloop)
            cmdread = likecommand1.ExecuteReader() 'Execute query
            cmdread.Read() 'Read first command
            commands(3) = cmdread("command")
            cmdindex(3) = cmdread("cmd_index")

            ' The reader is still open on con while the deeper level runs its own queries.
            If cmdread("nextlevel") = True And cmd_typed_words >= 4 Then
                check_commandin_fourthlevel = "Command Not Found" 'Set as command not found when next comamnd not found yet
                check_commandin_fourthlevel = check_commandin_fifthlevel() 'Check for command in 5th level of hierarchy
            ElseIf cmdread("nextlevel") = False And cmd_typed_words >= 3 Then

            ElseIf cmdread("nextlevel") = True And cmd_typed_words = 3 Then
                check_commandin_fourthlevel = check_nextcommandin_fifthlevel()
            End If
            cmdread.Close()
        End If
    End Function


    ''' <summary>
    ''' Placeholder fallback for level four, called only when no keyword starts with the fourth
    ''' typed word.
    ''' </summary>
    Private Function anglebrac_checkfor_fourthlevel() As String

        anglebrac_checkfor_fourthlevel = Nothing 'Return Value
        Dim cmdread As OleDb.OleDbDataReader    'Variable to Read Data
        'from database
        Dim cmd2 As String = "SELECT * From commands4 WHERE commands4.command like '" & "<%" & "'" _
                    & " and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                        & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                        & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                        & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                        & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))"
        ' The "<%" pattern selects every row under the same parent whose command begins with "<",
        ' i.e. the placeholder rows. No typed text is part of this query.
        Dim likecommand1 As New OleDb.OleDbCommand(cmd2, con)        'Create object for query to run
        Dim commandlocal_mod As String 'Will hold the variable from database and will compare with the identfier syntax of the command.
        Dim commandtyped_mod As String 'Holds the typed command
        cmdread = likecommand1.ExecuteReader() 'Execute the command
        While cmdread.Read()    'Loop till there is no record
            commandlocal_mod = cmdread("command")  'Command from database will be stored in this variable
            commandtyped_mod = cmd_typed_split(3)   'Holds typed command
            ' The first placeholder row that validates wins and the loop ends. The query has no
            ' ORDER BY, so with several valid placeholders the row order returned by the database
            ' decides which one is used.
            If identfier_syntax_validate(commandlocal_mod, commandtyped_mod) = True Then
                If cmdread("nextlevel") = True And cmd_typed_words >= 4 Then
                    ' cmdread(0) is taken as the row's cmd_index, so cmd_index must stay the first
                    ' column of commands4 for this SELECT *. The keyword path reads it by name
                    ' instead. Only cmdindex(3) is set for a placeholder match; commands(3) keeps
                    ' whatever it held before.
                    cmdindex(3) = cmdread(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_fourthlevel = check_commandin_fifthlevel()
                End If
                ' This is a separate If, not ElseIf, so these tests still run after the first
                ' branch. A leaf row adds nothing, and the words = 3 branch cannot follow the
                ' first branch because the two word counts exclude each other.
                If cmdread("nextlevel") = False And cmd_typed_words >= 3 Then

                ElseIf cmdread("nextlevel") = True And cmd_typed_words = 3 Then
                    cmdindex(3) = cmdread(0)
                    anglebrac_checkfor_fourthlevel = check_nextcommandin_fifthlevel()
                    cmdread.Close() 'Close the reader
                    Exit Function
                End If
                Exit While
            End If
        End While
        ' With no placeholder validating, the return value is Nothing. cmd_status already holds
        ' "Command Not Found" from the caller.
        cmdread.Close() 'Close the reader
    End Function


    ''' <summary>
    ''' Looks one word ahead at level five and reports through its return value, not cmd_status. The
    ''' result is the completed command word, "Identifier", "Ambigiuos Command" or "Command Not
    ''' Found".
    ''' </summary>
    Private Function check_nextcommandin_fifthlevel() As String

        check_nextcommandin_fifthlevel = Nothing 'Return Value
        Dim cmdanglebrack As String = "<%" 'command to be matched at level 5
        Dim cmdloop As String = cmd_typed_split(4) + "%" 'command to be matched at fifth level of hierarchy
        Dim cmdread As OleDb.OleDbDataReader 'Variable to Read Data
        Dim cmd As String = "SELECT * From commands5 WHERE commands5.command like ?" _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE " _
                            & "commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))"
        Dim likecommand As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
        likecommand.Parameters.AddWithValue("@command", cmdloop)
        cmdread = likecommand.ExecuteReader() 'Execute query
        Dim count As Integer = 0 'Counter variable to count records
        While cmdread.Read() 'Loop till there is no record
            count = count + 1 'increment record count
        End While
        cmdread.Close() 'Close the reader
        If count = 0 Then 'No record found 'Search for possibilities in command which is written in <....>. 
            ' Default result; it stays unless a placeholder row accepts the typed word.
            check_nextcommandin_fifthlevel = "Command Not Found"
            Dim likecommand1 As New OleDb.OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & cmdanglebrack & "'" _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE " _
                            & "commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))", con)       'Create object for query to run
            Dim commandlocal_mod As String 'Will hold the variable from database and will compare with the identfier syntax of the command.
            Dim commandtyped_mod As String 'Holds the typed command
            cmdread = likecommand1.ExecuteReader() 'Execute the command
            While cmdread.Read() 'Loop till there is no record
                commandlocal_mod = cmdread("command")  'Command from database will be stored in this variable
                commandtyped_mod = cmd_typed_split(4)   'Holds typed command
                If identfier_syntax_validate(commandlocal_mod, commandtyped_mod) = True Then
                    ' Only the fact that a placeholder matched is reported; cmdindex and commands
                    ' are not updated here.
                    check_nextcommandin_fifthlevel = "Identifier"
                    Exit While
                End If
            End While
            cmdread.Close() 'Close the reader
        ElseIf count >= 2 Then 'More then one command found
            ' Keep this spelling in step with the cmd_status value set by the check_commandin_*
            ' functions.
            check_nextcommandin_fifthlevel = "Ambigiuos Command"
        ElseIf count = 1 Then 'Only 1 possible command found
            ' Same query text as cmd, run again because the counting reader was closed.
            Dim likecommand2 As New OleDb.OleDbCommand("SELECT * From commands5 WHERE commands5.command like ?" _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE " _
                            & "commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))", con)        'Create object for query to run
            likecommand2.Parameters.AddWithValue("@command", cmdloop)
            cmdread = likecommand2.ExecuteReader() 'Execute query
            cmdread.Read() 'Read first command
            ' Result when the single match is a leaf statement in edit mode.
            check_nextcommandin_fifthlevel = "Command Not Found"
            ' A leaf statement is withheld only while cmd_edit is "edit". Outside edit mode, or
            ' for a non-leaf row, the full command word is returned.
            If cmdread("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_fifthlevel = cmdread("command")
            End If
            cmdread.Close()
        End If
    End Function

    ''' <summary>
    ''' Level-five counterpart of check_commandin_fourthlevel, matching cmd_typed_split(4) under the
    ''' rows held in cmdindex(0) to cmdindex(3), and recording into commands(4) and cmdindex(4).
    ''' </summary>
    Private Function check_commandin_fifthlevel() As String

        check_commandin_fifthlevel = Nothing 'Return Value
        Dim cmdloop As String = cmd_typed_split(4) + "%" 'command to be matched at fifth level of hierarchy
        Dim cmdread As OleDb.OleDbDataReader 'Variable to Read Data
        ' Unlike the fourth level, this default makes the ambiguous and leaf-row cases return
        ' "Command Not Found" rather than Nothing.
        check_commandin_fifthlevel = "Command Not Found"
        Dim cmd As String = "SELECT * From commands5 WHERE commands5.command like ?" _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE " _
                            & "commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))"
        Dim likecommand As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
        likecommand.Parameters.AddWithValue("@command", cmdloop)
        cmdread = likecommand.ExecuteReader() 'Execute query
        Dim count As Integer = 0 'Counter variable to count records
        While cmdread.Read() 'Loop till there is no record
            count = count + 1 'increment record count
        End While
        cmdread.Close() 'Close the reader
        If count = 0 Then 'No record found, search for possibilities in command which is written in <...>
            cmd_status = "Command Not Found"
            check_commandin_fifthlevel = anglebrac_checkfor_fifthlevel()
        ElseIf count >= 2 Then 'More then one command found
            cmd_status = "Ambigiuos Command"
            Exit Function
        ElseIf count = 1 Then 'Only 1 possible command found
            ' Same query and parameter again, since the counting reader is closed.
            Dim likecommand1 As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
            likecommand1.Parameters.AddWithValue("@command", cmdloop)
            cmdread = likecommand1.ExecuteReader() 'Execute query
            cmdread.Read() 'Read first command
            commands(4) = cmdread("command")
            cmdindex(4) = cmdread("cmd_index")

            If cmdread("nextlevel") = True And cmd_typed_words >= 5 Then
                check_commandin_fifthlevel = "Command Not Found" 'Set as command not found when next comamnd not found yet
                check_commandin_fifthlevel = check_commandin_sixthlevel() 'Check for command in 6th level of hierarchy
            ElseIf cmdread("nextlevel") = False And cmd_typed_words >= 4 Then

            ElseIf cmdread("nextlevel") = True And cmd_typed_words = 4 Then
                check_commandin_fifthlevel = check_nextcommandin_sixthlevel()
            End If
            cmdread.Close()
        End If
    End Function

    ''' <summary>
    ''' Placeholder fallback for level five; same rules as anglebrac_checkfor_fourthlevel, one level
    ''' deeper.
    ''' </summary>
    Private Function anglebrac_checkfor_fifthlevel() As String

        anglebrac_checkfor_fifthlevel = Nothing 'Return Value
        Dim cmdread As OleDb.OleDbDataReader    'Variable to Read Data
        'from database
        Dim cmd2 As String = "SELECT * From commands5 WHERE commands5.command like '" & "<%" & "'" _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE " _
                            & "commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))"
        Dim likecommand1 As New OleDb.OleDbCommand(cmd2, con)        'Create object for query to run
        Dim commandlocal_mod As String 'Will hold the variable from database and will compare with the identfier syntax of the command.
        Dim commandtyped_mod As String 'Holds the typed command
        cmdread = likecommand1.ExecuteReader() 'Execute the command
        While cmdread.Read()    'Loop till there is no record
            commandlocal_mod = cmdread("command")  'Command from database will be stored in this variable
            commandtyped_mod = cmd_typed_split(4)   'Holds typed command
            If identfier_syntax_validate(commandlocal_mod, commandtyped_mod) = True Then
                If cmdread("nextlevel") = True And cmd_typed_words >= 5 Then
                    ' Column 0 is read as cmd_index, so that column order of commands5 matters
                    ' here.
                    cmdindex(4) = cmdread(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_fifthlevel = check_commandin_sixthlevel()
                End If
                If cmdread("nextlevel") = False And cmd_typed_words >= 4 Then

                ElseIf cmdread("nextlevel") = True And cmd_typed_words = 4 Then
                    ' Unlike level four, there is no Exit Function here, so the loop ends and the
                    ' reader is closed below after the lookahead returns.
                    cmdindex(4) = cmdread(0)
                    anglebrac_checkfor_fifthlevel = check_nextcommandin_sixthlevel()
                End If
                Exit While
            End If
        End While
        cmdread.Close() 'Close the reader
    End Function


    ''' <summary>
    ''' Lookahead into commands6 with the sixth typed word. It returns results the same way as
    ''' check_nextcommandin_fifthlevel, with cmdindex(0) to cmdindex(4) in the ref chain.
    ''' </summary>
    Private Function check_nextcommandin_sixthlevel() As String

        check_nextcommandin_sixthlevel = Nothing 'Return Value
        Dim cmdanglebrack As String = "<%" 'command to be matched at level 6
        Dim cmdloop As String = cmd_typed_split(5) + "%" 'command to be matched at sixth level of hierarchy
        Dim cmdread As OleDb.OleDbDataReader 'Variable to Read Data
        Dim cmd As String = "SELECT * From commands6 WHERE commands6.command like ?" _
                        & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "' " _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))"
        Dim count As Integer = 0 'Counter variable to count records
        Dim likecommand As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
        likecommand.Parameters.AddWithValue("@command", cmdloop)
        cmdread = likecommand.ExecuteReader() 'Execute query
        While cmdread.Read() 'Loop till there is no record
            count = count + 1 'increment record count
        End While
        cmdread.Close() 'Close the reader
        If count = 0 Then 'No record found 'Search for possibilities in command which is written in <...>
            check_nextcommandin_sixthlevel = "Command Not Found"
            Dim likecommand1 As New OleDb.OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & cmdanglebrack & "'" _
                        & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "' " _
                            & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))", con)       'Create object for query to run
            Dim commandlocal_mod As String 'Will hold the variable from database and will compare with the identfier syntax of the command.
            Dim commandtyped_mod As String 'Holds the typed command
            cmdread = likecommand1.ExecuteReader() 'Execute the command
            While cmdread.Read() 'Loop till there is no record
                commandlocal_mod = cmdread("command")  'Command from database will be stored in this variable
                commandtyped_mod = cmd_typed_split(5)   'Holds typed command
                If identfier_syntax_validate(commandlocal_mod, commandtyped_mod) = True Then
                    check_nextcommandin_sixthlevel = "Identifier"
                    Exit While
                End If
            End While
            cmdread.Close() 'Close the reader
        ElseIf count >= 2 Then 'More then one command found
            check_nextcommandin_sixthlevel = "Ambigiuos Command"
        ElseIf count = 1 Then 'Only 1 possible command found
            Dim likecommand2 As New OleDb.OleDbCommand(cmd, con)   'Create object for query to run
            likecommand2.Parameters.AddWithValue("@command", cmdloop)
            cmdread = likecommand2.ExecuteReader() 'Execute query
            cmdread.Read() 'Read first command
            check_nextcommandin_sixthlevel = "Command Not Found"
            ' Edit mode withholds leaf statements here as at level five.
            If cmdread("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_sixthlevel = cmdread("command")
            End If
            cmdread.Close()
        End If
    End Function

    ''' <summary>
    ''' Level-six counterpart, matching cmd_typed_split(5) under cmdindex(0) to cmdindex(4), and
    ''' recording into commands(5) and cmdindex(5).
    ''' </summary>
    Private Function check_commandin_sixthlevel() As String

        check_commandin_sixthlevel = Nothing 'Return Value
        Dim cmdloop As String = cmd_typed_split(5) + "%" 'command to be matched at sixth level of hierarchy
        Dim cmdread As OleDb.OleDbDataReader 'Variable to Read Data
        ' Default returned for the ambiguous and leaf-row cases.
        check_commandin_sixthlevel = "Command Not Found"
        Dim cmd As String = "SELECT * From commands6 WHERE commands6.command like ?" _
                        & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "' " _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))"
        Dim likecommand As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
        likecommand.Parameters.AddWithValue("@command", cmdloop)
        cmdread = likecommand.ExecuteReader() 'Execute query
        Dim count As Integer = 0 'Counter variable to count records
        While cmdread.Read() 'Loop till there is no record
            count = count + 1 'increment record count
        End While
        cmdread.Close() 'Close the reader
        If count = 0 Then 'No record found, search for possibilities in command which is written in <...>
            cmd_status = "Command Not Found"
            check_commandin_sixthlevel = anglebrac_checkfor_sixthlevel()
        ElseIf count >= 2 Then 'More then one command found
            cmd_status = "Ambigiuos Command"
            Exit Function
        ElseIf count = 1 Then 'Only 1 possible command found
            Dim likecommand1 As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
            likecommand1.Parameters.AddWithValue("@command", cmdloop)
            cmdread = likecommand1.ExecuteReader() 'Execute query
            cmdread.Read() 'Read first command
            commands(5) = cmdread("command")
            cmdindex(5) = cmdread("cmd_index")

            If cmdread("nextlevel") = True And cmd_typed_words >= 6 Then
                check_commandin_sixthlevel = "Command Not Found" 'Set as command not found when next comamnd not found yet
                check_commandin_sixthlevel = check_commandin_seventhlevel() 'Check for command in 7th level of hierarchy
            ElseIf cmdread("nextlevel") = False And cmd_typed_words >= 5 Then

            ElseIf cmdread("nextlevel") = True And cmd_typed_words = 5 Then
                check_commandin_sixthlevel = check_nextcommandin_seventhlevel()
            End If
            cmdread.Close()
        End If
    End Function

    ''' <summary>
    ''' Placeholder fallback for level six, called only when no commands6 keyword starts with the
    ''' typed word.
    ''' </summary>
    Private Function anglebrac_checkfor_sixthlevel() As String

        anglebrac_checkfor_sixthlevel = Nothing 'Return Value
        Dim cmdread As OleDb.OleDbDataReader    'Variable to Read Data
        'from database
        Dim cmd2 As String = "SELECT * From commands6 WHERE commands6.command like '" & "<%" & "'" _
                        & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "' " _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))"
        Dim likecommand1 As New OleDb.OleDbCommand(cmd2, con)        'Create object for query to run
        Dim commandlocal_mod As String 'Will hold the variable from database and will compare with the identfier syntax of the command.
        Dim commandtyped_mod As String 'Holds the typed command
        cmdread = likecommand1.ExecuteReader() 'Execute the command
        While cmdread.Read()    'Loop till there is no record
            commandlocal_mod = cmdread("command")  'Command from database will be stored in this variable
            commandtyped_mod = cmd_typed_split(5)   'Holds typed command
            If identfier_syntax_validate(commandlocal_mod, commandtyped_mod) = True Then
                If cmdread("nextlevel") = True And cmd_typed_words >= 6 Then
                    ' Column 0 is read as cmd_index, so that column order of commands6 matters
                    ' here.
                    cmdindex(5) = cmdread(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_sixthlevel = check_commandin_seventhlevel()
                End If
                If cmdread("nextlevel") = False And cmd_typed_words >= 5 Then

                ElseIf cmdread("nextlevel") = True And cmd_typed_words = 5 Then
                    cmdindex(5) = cmdread(0)
                    anglebrac_checkfor_sixthlevel = check_nextcommandin_seventhlevel()
                End If
                Exit While
            End If
        End While
        cmdread.Close() 'Close the reader
    End Function


    ''' <summary>
    ''' Lookahead into commands7 with the seventh typed word and all six parent indexes in the ref
    ''' chain. It returns results the same way as the level-five and level-six lookaheads.
    ''' </summary>
    Private Function check_nextcommandin_seventhlevel() As String

        check_nextcommandin_seventhlevel = Nothing 'Return Value
        Dim cmdanglebrack As String = "<%" 'command to be matched at level 7
        Dim cmdloop As String = cmd_typed_split(6) + "%" 'command to be matched at seventh level of hierarchy
        Dim cmdread As OleDb.OleDbDataReader 'Variable to Read Data
        Dim cmd As String = "SELECT * From commands7 WHERE commands7.command like ?" _
                        & " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "'" _
                        & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "' " _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))"
        Dim count As Integer = 0 'Counter variable to count records
        Dim likecommand As New OleDb.OleDbCommand(cmd, con) 'Create object for query to run
        likecommand.Parameters.AddWithValue("@command", cmdloop)
        cmdread = likecommand.ExecuteReader() 'Execute query
        While cmdread.Read() 'Loop till there is no record
            count = count + 1 'increment record count
        End While
        cmdread.Close() 'Close the reader
        If count = 0 Then 'No record found 'Search for possibilities in command which is written in <...>
            check_nextcommandin_seventhlevel = "Command Not Found"
            Dim likecommand1 As New OleDb.OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & cmdanglebrack & "'" _
                        & " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "'" _
                        & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "' " _
                        & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' " _
                            & "and ref in(SELECT commands3.cmd_index From commands3 WHERE " _
                            & "commands3.cmd_index  like '" & cmdindex(2) & "'" _
                            & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE " _
                            & "commands2.cmd_index like '" & cmdindex(1) & "'" _
                            & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))", con)       'Create object for query to run
            Dim commandlocal_mod As String 'Will hold the variable from database and will compare with the identfier syntax of the command.
            Dim commandtyped_mod As String 'Holds the typed command
            cmdread = likecommand1.ExecuteReader() 'Execute the command
            While cmdread.Read() 'Loop till there is no record
                commandlocal_mod = cmdread("command")  'Command from database will be stored in this variable
                commandtyped_mod = cmd_typed_split(6)   'Holds typed command
                If identfier_syntax_validate(commandlocal_mod, commandtyped_mod) = True Then
                    check_nextcommandin_seventhlevel = "Identifier"
                    Exit While
                End If
            End While
            cmdread.Close() 'Close the reader
        ElseIf count >= 2 Then 'More then one command found
            check_nextcommandin_seventhlevel = "Ambigiuos Command"
        ElseIf count = 1 Then 'Only 1 possible command found
            Dim likecommand2 As New OleDb.OleDbCommand(cmd, con)   'Create object for query to run
            likecommand2.Parameters.AddWithValue("@command", cmdloop)
            cmdread = likecommand2.ExecuteReader() 'Execute query
            cmdread.Read() 'Read first command
            check_nextcommandin_seventhlevel = "Command Not Found"
            ' Edit mode withholds leaf statements at level seven too.
            If cmdread("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_seventhlevel = cmdread("command")
            End If
            cmdread.Close()
        End If
    End Function

End Class
