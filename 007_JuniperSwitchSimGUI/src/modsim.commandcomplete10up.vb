' Resolves the first, tenth and eleventh words of a typed command against a chain of tables,
' commands1 to commands11, in which each row's ref holds the cmd_index of its parent one level up.
' Each lookup adds % to the typed word so that abbreviations match by prefix. It then counts the
' hits and sorts the result into not found, ambiguous, or a single match that is queried again to
' read its row. The parent chain is pinned by the module-level cmdindex array: cmdindex(0) for
' level 1 through cmdindex(8) for level 9 must already be filled before a level-10 query runs, and
' a unique level-10 match adds commands(9) and cmdindex(9) for level 11. When no name matches,
' rows whose command starts with < are tried as placeholders through identfier_syntax_validate,
' and outcomes return both as strings and through the shared cmd_status.
Imports System.Data.OleDb

Partial Module modsim

    'Global command status variable.

    'Array used to store each word(string delimited by space) of a command.

    'Holds no. of words(string delimited by space) typed.

    'Globally declared to hold command "edit" specifically for checking config mode commands.

    'Global variable to index current device in use.


    'Array to store command at respective command level. Index 0 holds command for level 1, index 1 for level 2 and so on.

    'Array to store cmd_index variable of command at respective command level.
    'Global array declared to store cmd_index of previous level's command, so as to improve search performance of current level.

    'Builds a level query whose first parameter is the command and the rest are cmdindex values from top_level down to 0.
    Private Function new_levelcommand(ByVal sql As String, ByVal command_value As String, ByVal top_level As Integer) As OleDbCommand
        ' The sql passed in must contain exactly top_level + 2 ? markers: one for the command
        ' pattern and one for each ancestor level. OleDb binds ? markers by position, so the order
        ' of adding matters.
        Dim dbcommand As New OleDbCommand(sql, Connection)
        dbcommand.Parameters.AddWithValue("?", command_value)
        ' The loop counts down so that the parameter order follows the nesting of the subqueries.
        ' For example, top_level 8 binds cmdindex(8) to the commands9 subquery first and
        ' cmdindex(0) to the innermost commands1 subquery last.
        For level = top_level To 0 Step -1
            ' The index is passed as text because every ancestor test is a LIKE; with no wildcard
            ' in the value, the pattern must match the whole index.
            dbcommand.Parameters.AddWithValue("?", CStr(cmdindex(level)))
        Next
        new_levelcommand = dbcommand
    End Function

#Region "Commands Command-Level Scan"

    ''' <summary>
    ''' Classifies the tenth typed word, cmd_typed_split(9), against the level-10 children of the
    ''' resolved chain. It returns the full command name on a unique match, "Ambigiuos Command" on
    ''' two or more, "Identifier" when no name matches but a placeholder accepts the word, and
    ''' "Command Not Found" otherwise. It writes no shared state: not commands, not cmdindex and not
    ''' cmd_status.
    ''' </summary>
    Private Function check_nextcommandin_tenthlevel() As String
        ' Pattern that selects placeholder rows, meaning any command text that starts with <.
        Dim ident_str As String = "<%"


        ' The trailing % turns the typed word into a prefix, so a typed "inter" also matches
        ' "interfaces". A % or _ typed by the user widens the match further, because both are LIKE
        ' wildcards.
        Dim cmd_for_check As String = cmd_typed_split(9) + "%"
        Dim sql_lvl10 As String
        sql_lvl10 = "SELECT * From commands10 WHERE commands10.command like ? and " & _
        "ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like ? and " & _
        "ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and " & _
        "ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and " & _
        "ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and " & _
        "ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ? " & _
        " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and" & _
        " ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
        " like ? and ref in(SELECT commands2.cmd_index " & _
        " From commands2 WHERE commands2.cmd_index like ? " & _
        "and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)))))))))"

        Dim ident_command_count As Integer = 0

        Dim dbcommand10 As OleDbCommand
        Dim dbread10 As OleDb.OleDbDataReader


        ' top_level 8 supplies cmdindex(8) down to cmdindex(0) for the nine ancestor subqueries,
        ' making ten parameters in all.
        dbcommand10 = new_levelcommand(sql_lvl10, cmd_for_check, 8)
        dbread10 = dbcommand10.ExecuteReader()

        ' Rows are only counted here. The reader is forward-only, so the single-match branch below
        ' runs the query again to read the row's columns.
        While dbread10.Read()

            ident_command_count = ident_command_count + 1
        End While
        dbread10.Close()


        If ident_command_count = 0 Then
            ' This default is set before the placeholder scan, so it is still returned if no
            ' placeholder accepts the word.
            check_nextcommandin_tenthlevel = "Command Not Found"


            ' Same chain of subqueries, but with <% as the command pattern, so every placeholder
            ' child of the resolved parent is listed.
            dbcommand10 = new_levelcommand("SELECT * From commands10 WHERE commands10.command like ? and " & _
            "ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like ? and " & _
            "ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and " & _
            "ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and " & _
            "ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and " & _
            "ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ? " & _
            " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and" & _
            " ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
            " like ? and ref in(SELECT commands2.cmd_index " & _
            " From commands2 WHERE commands2.cmd_index like ? " & _
            "and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)))))))))", ident_str, 8)

            dbread10 = dbcommand10.ExecuteReader()
            Dim cmd_like_str As String
            Dim cmd_typed As String

            While dbread10.Read()

                cmd_like_str = CType(dbread10.Item("command"), String)
                cmd_typed = cmd_typed_split(9)
                ' The first placeholder that accepts the typed word decides the result; any later
                ' placeholders are not checked.
                If identfier_syntax_validate(cmd_like_str, cmd_typed) = True Then
                    check_nextcommandin_tenthlevel = "Identifier"
                    Exit While
                End If
            End While
            dbread10.Close()

        ElseIf ident_command_count >= 2 Then
            ' The count ignores exact matches, so a word that equals one command name and is also
            ' a prefix of another still lands here.
            check_nextcommandin_tenthlevel = "Ambigiuos Command"

        ElseIf ident_command_count = 1 Then
            ' Executed again because the counting pass consumed and closed the earlier reader.
            dbcommand10 = new_levelcommand(sql_lvl10, cmd_for_check, 8)
            dbread10 = dbcommand10.ExecuteReader()
            dbread10.Read()
            check_nextcommandin_tenthlevel = "Command Not Found"
            ' A leaf statement is withheld only while cmd_edit is "edit"; in that case the result
            ' stays "Command Not Found". In every other case the full command name is returned.
            If dbread10.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then

                check_nextcommandin_tenthlevel = dbread10.Item("command")
            End If

            dbread10.Close()
        End If

    End Function
    ''' <summary>
    ''' Resolves the tenth typed word. On a unique match it records the name in commands(9) and the
    ''' index in cmdindex(9), so that level-11 queries can pin their parent. Status goes to
    ''' cmd_status: "" on a unique match, otherwise "Ambigiuos Command" or "Command Not Found". The
    ''' return string carries the result of whichever deeper or placeholder check runs, and
    ''' otherwise stays "Command Not Found".
    ''' </summary>
    Private Function check_commandin_tenthlevel() As String
        Dim cmd_for_check As String = cmd_typed_split(9) + "%"
        check_commandin_tenthlevel = "Command Not Found"

        Dim sql_lvl10 As String
        sql_lvl10 = "SELECT * From commands10 WHERE commands10.command like ? and " & _
        "ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like ? and " & _
        "ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and " & _
        "ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and " & _
        "ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and " & _
        "ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ? " & _
        " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and" & _
        " ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
        " like ? and ref in(SELECT commands2.cmd_index " & _
        " From commands2 WHERE commands2.cmd_index like ? " & _
        "and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)))))))))"

        Dim dbcommand10 As OleDbCommand
        Dim dbread10 As OleDb.OleDbDataReader


        dbcommand10 = new_levelcommand(sql_lvl10, cmd_for_check, 8)
        dbread10 = dbcommand10.ExecuteReader()
        Dim ident_command_count As Integer = 0
        While dbread10.Read()

            ident_command_count = ident_command_count + 1
        End While
        dbread10.Close()
        If ident_command_count = 0 Then
            ' cmd_status is set before the placeholder fallback because
            ' anglebrac_checkfor_tenthlevel returns cmd_status and may leave it untouched.
            cmd_status = "Command Not Found"

            check_commandin_tenthlevel = anglebrac_checkfor_tenthlevel()
        ElseIf ident_command_count >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf ident_command_count = 1 Then
            dbcommand10 = new_levelcommand(sql_lvl10, cmd_for_check, 8)
            dbread10 = dbcommand10.ExecuteReader()
            dbread10.Read()
            cmd_status = ""
            ' Both values are stored before any deeper call, so the level-11 functions can bind
            ' cmdindex(9) to their commands10 subquery.
            commands(9) = CType(dbread10.Item("command"), String)
            cmdindex(9) = CType(dbread10.Item("cmd_index"), Integer)
            ' The branches are tested in order. nextlevel True with cmd_typed_words of at least 10
            ' descends to resolve the eleventh word. nextlevel False with at least 9 does nothing
            ' more, leaving the return at "Command Not Found" with cmd_status "". nextlevel True
            ' with exactly 9 asks what may follow. Any other combination also falls through.
            If dbread10.Item("nextlevel") = True And cmd_typed_words >= 10 Then
                check_commandin_tenthlevel = "Command Not Found"
                check_commandin_tenthlevel = check_commandin_eleventhlevel()
            ElseIf dbread10.Item("nextlevel") = False And cmd_typed_words >= 9 Then
            ElseIf dbread10.Item("nextlevel") = True And cmd_typed_words = 9 Then
                check_commandin_tenthlevel = check_nextcommandin_eleventhlevel()
            End If
            ' This reader stays open while the deeper calls run their own queries, and it is
            ' closed only after they return.
            dbread10.Close()

        End If
    End Function
    ''' <summary>
    ''' Resolves the eleventh typed word, cmd_typed_split(10), under the chain ending at
    ''' cmdindex(9). This is the deepest level handled here. A unique match only stores commands(10)
    ''' and clears cmd_status, leaving the return at "Command Not Found"; it writes no cmdindex(10)
    ''' and descends no further.
    ''' </summary>
    Private Function check_commandin_eleventhlevel() As String


        Dim cmd_for_check As String = cmd_typed_split(10) + "%"
        check_commandin_eleventhlevel = "Command Not Found"
        Dim sql_lvl11 As String
        sql_lvl11 = "SELECT * From commands11 WHERE commands11.command like ? and " & _
       "ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like ? and " & _
          "ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like ? and " & _
       "ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and " & _
       "ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and " & _
       "ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and " & _
       "ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ? " & _
       " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and" & _
       " ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
       " like ? and ref in(SELECT commands2.cmd_index " & _
       " From commands2 WHERE commands2.cmd_index like ? " & _
       "and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))))))"
        Dim dbcommand11 As OleDbCommand
        Dim dbread11 As OleDb.OleDbDataReader


        ' top_level 9 adds cmdindex(9), which check_commandin_tenthlevel stored, giving eleven
        ' parameters.
        dbcommand11 = new_levelcommand(sql_lvl11, cmd_for_check, 9)
        dbread11 = dbcommand11.ExecuteReader()
        Dim ident_command_count As Integer = 0
        While dbread11.Read()

            ident_command_count = ident_command_count + 1
        End While

        dbread11.Close()
        If ident_command_count = 0 Then
            cmd_status = "Command Not Found"

            ' With no named match, the return is whatever anglebrac_checkfor_eleventhlevel
            ' returns, and that scan may also change cmd_status.
            check_commandin_eleventhlevel = anglebrac_checkfor_eleventhlevel()

        ElseIf ident_command_count >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf ident_command_count = 1 Then
            ' Executed again for the one matching row, because the counting reader is already
            ' closed.
            dbcommand11 = new_levelcommand(sql_lvl11, cmd_for_check, 9)
            dbread11 = dbcommand11.ExecuteReader()
            dbread11.Read()
            cmd_status = ""
            commands(10) = CType(dbread11.Item("command"), String)
            dbread11.Close()
        End If


    End Function
    ''' <summary>
    ''' Works like check_nextcommandin_tenthlevel one level deeper. It classifies the eleventh typed
    ''' word against the level-11 children and returns the full name, "Identifier", "Ambigiuos
    ''' Command" or "Command Not Found", without writing commands, cmdindex or cmd_status.
    ''' </summary>
    Private Function check_nextcommandin_eleventhlevel() As String
        Dim ident_str As String = "<%"

        Dim cmd_for_check As String = cmd_typed_split(10) + "%"
        Dim sql_lvl11 As String
        sql_lvl11 = "SELECT * From commands11 WHERE commands11.command like ? and " & _
      "ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like ? and " & _
         "ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like ? and " & _
      "ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and " & _
      "ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and " & _
      "ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and " & _
      "ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ? " & _
      " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and" & _
      " ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
      " like ? and ref in(SELECT commands2.cmd_index " & _
      " From commands2 WHERE commands2.cmd_index like ? " & _
      "and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))))))"

        Dim ident_command_count As Integer = 0

        Dim dbcommand11 As OleDbCommand
        Dim dbread11 As OleDb.OleDbDataReader

        dbcommand11 = new_levelcommand(sql_lvl11, cmd_for_check, 9)
        dbread11 = dbcommand11.ExecuteReader()

        While dbread11.Read()

            ident_command_count = ident_command_count + 1
        End While


        dbread11.Close()

        If ident_command_count = 0 Then
            check_nextcommandin_eleventhlevel = "Command Not Found"

            ' Lists placeholder children with the same eleven parameters, using <% as the command
            ' pattern.
            dbcommand11 = new_levelcommand("SELECT * From commands11 WHERE commands11.command like ? and " & _
                   "ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like ? and " & _
             "ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like ? and " & _
          "ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and " & _
          "ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and " & _
          "ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and " & _
          "ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ? " & _
          " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and" & _
          " ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
          " like ? and ref in(SELECT commands2.cmd_index " & _
          " From commands2 WHERE commands2.cmd_index like ? " & _
          "and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))))))", ident_str, 9)

            dbread11 = dbcommand11.ExecuteReader()
            Dim cmd_like_str As String
            Dim cmd_typed As String

            While dbread11.Read()

                cmd_like_str = CType(dbread11.Item("command"), String)
                cmd_typed = cmd_typed_split(10)
                If identfier_syntax_validate(cmd_like_str, cmd_typed) = True Then
                    check_nextcommandin_eleventhlevel = "Identifier"
                    Exit While
                End If
            End While

            dbread11.Close()
        ElseIf ident_command_count >= 2 Then
            check_nextcommandin_eleventhlevel = "Ambigiuos Command"

        ElseIf ident_command_count = 1 Then
            dbcommand11 = new_levelcommand(sql_lvl11, cmd_for_check, 9)
            dbread11 = dbcommand11.ExecuteReader()
            dbread11.Read()
            check_nextcommandin_eleventhlevel = "Command Not Found"

            ' Same edit-mode rule as level 10: a leaf statement is withheld only while cmd_edit is
            ' "edit".
            If dbread11.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then

                check_nextcommandin_eleventhlevel = dbread11.Item("command")
            End If

            dbread11.Close()
        End If

    End Function

#End Region

#Region "Angle_Bracket Check"

    ''' <summary>
    ''' Placeholder fallback for the eleventh word. It scans level-11 rows that start with &lt;,
    ''' stops at the first one identfier_syntax_validate accepts for cmd_typed_split(10), and acts
    ''' on that row's nextlevel flag and cmd_typed_words. Its effects reach callers through
    ''' cmd_status and cmdindex(9). If no placeholder accepts the word, nothing is changed.
    ''' </summary>
    Private Function anglebrac_checkfor_eleventhlevel() As String

        Dim dbcommand As OleDbCommand
        Dim dbread As OleDb.OleDbDataReader

        Dim ident_str As String = "<%"
        Dim ident_command As String
        Dim cmd_typed As String

        dbcommand = new_levelcommand("SELECT * From commands11 WHERE commands11.command like ? and " & _
             "ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like ? and " & _
                "ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like ? and " & _
             "ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and " & _
             "ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and " & _
             "ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and " & _
             "ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ? " & _
             " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and" & _
             " ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
             " like ? and ref in(SELECT commands2.cmd_index " & _
             " From commands2 WHERE commands2.cmd_index like ? " & _
             "and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?))))))))))", ident_str, 9)

        dbread = dbcommand.ExecuteReader()
        While dbread.Read()

            ident_command = CType(dbread.Item("command"), String)
            cmd_typed = cmd_typed_split(10)

            If identfier_syntax_validate(ident_command, cmd_typed) = True Then
                ' nextlevel True with cmd_typed_words of at least 11 sets cmd_status to "Command
                ' Not Found". nextlevel False with at least 10 changes nothing. nextlevel True
                ' with exactly 9 copies the row's first column, as an Integer, into cmdindex(9).
                If dbread.Item("nextlevel") = True And cmd_typed_words >= 11 Then
                    cmd_status = "Command Not Found"
                ElseIf dbread.Item("nextlevel") = False And cmd_typed_words >= 10 Then
                ElseIf dbread.Item("nextlevel") = True And cmd_typed_words = 9 Then

                    cmdindex(9) = CType(dbread.Item(0), Integer)
                End If

                ' The scan exits after the first accepted placeholder even when no branch above
                ' fired, so later placeholders are never considered.
                Exit While

            End If
        End While
        dbread.Close()

    End Function
    ''' <summary>
    ''' Placeholder fallback for the tenth word. It scans level-10 rows that start with &lt;, acts
    ''' on the first one identfier_syntax_validate accepts for cmd_typed_split(9), and then returns
    ''' cmd_status. When called from check_commandin_tenthlevel, cmd_status is already "Command Not
    ''' Found" on entry, and no branch here sets it to anything else.
    ''' </summary>
    Private Function anglebrac_checkfor_tenthlevel() As String

        Dim dbcommand As OleDbCommand
        Dim dbread As OleDb.OleDbDataReader

        Dim ident_str As String = "<%"
        Dim ident_command As String
        Dim cmd_typed As String

        dbcommand = new_levelcommand("SELECT * From commands10 WHERE commands10.command like ? and " & _
             "ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like ? and " & _
             "ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like ? and " & _
             "ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like ? and " & _
             "ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like ? and " & _
             "ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like ? " & _
             " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like ? and" & _
             " ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index " & _
             " like ? and ref in(SELECT commands2.cmd_index " & _
             " From commands2 WHERE commands2.cmd_index like ? " & _
             "and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like ?)))))))))", ident_str, 8)
        dbread = dbcommand.ExecuteReader()

        While dbread.Read()

            ident_command = CType(dbread.Item("command"), String)
            cmd_typed = cmd_typed_split(9)


            If identfier_syntax_validate(ident_command, cmd_typed) = True Then
                ' nextlevel True with cmd_typed_words of at least 10 sets cmd_status to "Command
                ' Not Found". nextlevel False with at least 9 changes nothing. nextlevel True with
                ' exactly 8 copies the row's first column into cmdindex(8).
                If dbread.Item("nextlevel") = True And cmd_typed_words >= 10 Then
                    cmd_status = "Command Not Found"
                ElseIf dbread.Item("nextlevel") = False And cmd_typed_words >= 9 Then
                ElseIf dbread.Item("nextlevel") = True And cmd_typed_words = 8 Then

                    cmdindex(8) = CType(dbread.Item(0), Integer)
                End If

                Exit While

            End If
        End While
        dbread.Close()
        ' The result is read from cmd_status, so it is the value the caller set before the call
        ' unless the first branch above overwrote it.
        anglebrac_checkfor_tenthlevel = cmd_status

    End Function


#End Region

#Region "Lookup Tables"

    ''' <summary>
    ''' Returns True only if every character of cmd_typed is an ASCII digit or letter, meaning codes
    ''' 48-57, 65-90 or 97-122. An empty string never enters the loop and yields False.
    ''' </summary>
    Private Function procto_fillfirstlevelcommand(ByVal cmd_typed As String) As Boolean

        Dim asciivalue As Integer
        Dim cmdtyped_version As String

        procto_fillfirstlevelcommand = False
        cmdtyped_version = cmd_typed

        ' Each pass tests the leftmost character of the remaining copy and then drops it. For
        ' example, "ab1" is tested as "a", "b", "1" and returns True, while "a-b" stops at "-" and
        ' returns False.
        For i = 1 To Len(cmd_typed)
            asciivalue = Asc(Left(cmdtyped_version, 1))
            If (asciivalue >= 48 And asciivalue <= 57) Or (asciivalue >= 65 And asciivalue <= 90) Or (asciivalue >= 97 And asciivalue <= 122) Then
                procto_fillfirstlevelcommand = True
            Else

                procto_fillfirstlevelcommand = False
                Exit For
            End If
            cmdtyped_version = Right(cmdtyped_version, Len(cmdtyped_version) - 1)
        Next
    End Function

    ''' <summary>
    ''' This function checks for truncated version of level 1 command.
    ''' </summary>
    ''' <param name="level1_cmd">Command truncated version.</param>
    ''' <returns>Level 1 Command Name(String type)</returns>
    Function Cmd_Fill_Level1(ByVal level1_cmd As String) As String

        Dim dbcommand1 As OleDbCommand
        Dim dbread1 As OleDb.OleDbDataReader
        Dim command_count As Integer
        Dim sql1 As String

        ' Prefix match: a typed "sh" finds every level-1 command that starts with "sh".
        level1_cmd = level1_cmd + "%"
        ' In mode "om" the search is limited to commands1 rows tagged 'om' whose ref equals
        ' dev_used_ind, the current device. Any other mode searches configmode_cmds1 by prefix
        ' alone, with no device filter.
        If mode = "om" Then

            sql1 = "SELECT * from commands1 where command like ? and commandmode = 'om' and ref=?"
        Else

            sql1 = "SELECT * from configmode_cmds1 where command like ? "
        End If
        dbcommand1 = New OleDb.OleDbCommand(sql1, Connection)
        dbcommand1.Parameters.AddWithValue("?", level1_cmd)
        ' The device parameter is bound only for the "om" query, because the configuration-mode
        ' query has a single ? marker.
        If mode = "om" Then dbcommand1.Parameters.AddWithValue("?", dev_used_ind)
        dbread1 = dbcommand1.ExecuteReader()

        command_count = 0
        While dbread1.Read
            command_count = command_count + 1

        End While

        dbread1.Close()


        ' An exact name still counts as ambiguous when another command extends it. For example, a
        ' typed "set" with both "set" and "settings" present gives a count of 2 and returns
        ' "Ambigiuos Command".
        If command_count = 0 Then
            Cmd_Fill_Level1 = "Command Not Found"
        ElseIf command_count >= 2 Then
            Cmd_Fill_Level1 = "Ambigiuos Command"
        ElseIf command_count = 1 Then
            ' A fresh command with the same parameters is built because the counting reader was
            ' read to its end and closed; it returns the one row counted above.
            dbcommand1 = New OleDb.OleDbCommand(sql1, Connection)
            dbcommand1.Parameters.AddWithValue("?", level1_cmd)
            If mode = "om" Then dbcommand1.Parameters.AddWithValue("?", dev_used_ind)
            dbread1 = dbcommand1.ExecuteReader()
            dbread1.Read()
            Cmd_Fill_Level1 = dbread1.Item("command")
            dbread1.Close()
        End If
    End Function

#End Region

End Module
