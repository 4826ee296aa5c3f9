' Resolves the seventh, eighth and ninth words of a typed command line against the tables
' commands7, commands8 and commands9, where each row links to its parent through ref. Level n
' reads cmd_typed_split(n-1), keeps the matched row in commands(n-1) and cmdindex(n-1), and builds
' its parent chain from the cmdindex entries already filled by earlier levels, so the levels must
' run in order. A single prefix match records the row and either calls the next level or checks
' the word after it. No match falls back to placeholder rows whose text starts with "<". Outcomes
' go out through the return value and the shared cmd_status.
Imports System.Data.OleDb

Partial Module modsim
    ''' <summary>
    ''' Matches the seventh typed word against commands7 children of the path fixed by cmdindex(0)
    ''' to cmdindex(5). Returns whatever the deeper level returns, or "Command Not Found" when the
    ''' word is missing, ambiguous or a leaf; cmd_status tells the last two apart.
    ''' </summary>
    Private Function check_commandin_seventhlevel() As String
        ' Prefix match: a typed "sh" becomes "sh%", so any command under the current parent that
        ' starts with "sh" counts.
        Dim wildcard As String = cmd_typed_split(6) + "%"
        ' Stays as the result unless a branch below overwrites it, for example when more than one
        ' row matches or the matched row is a leaf.
        check_commandin_seventhlevel = "Command Not Found"
        ' Each nested subquery pins one earlier level to its recorded cmd_index, so only rows
        ' reachable from commands1 through that exact chain of ref links are returned; a LIKE
        ' without wildcards acts here as an equality test.
        Dim sql As String = "SELECT * " &
       "From commands7 " &
       "WHERE commands7.command like ? and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")"

        Dim cmddb As OleDbCommand = New OleDbCommand(sql, Connection)
        ' OleDb binds parameters by position, so this value fills the single "?" in the outer
        ' WHERE and the name "@command" has no effect on binding.
        cmddb.Parameters.AddWithValue("@command", wildcard)
        Dim reader As OleDbDataReader = cmddb.ExecuteReader()
        Dim count As Integer = 0

        ' Counts the matches only; the single-match case below needs a second query because this
        ' reader is forward-only and is already used up.
        Do While reader.Read()
            count = count + 1
        Loop
        reader.Close()
        ' With no prefix match the word may still fill a placeholder slot such as an identifier,
        ' so the angle-bracket search decides the result.
        If count = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_seventhlevel = anglebrac_checkfor_seventhlevel()
            Exit Function
        ElseIf count >= 2 Then
            ' A prefix shared by two or more siblings is reported only through cmd_status; the
            ' return value stays "Command Not Found" and nothing is recorded for this level.
            cmd_status = "Ambigiuos Command"
            Exit Function
        ElseIf count = 1 Then
            ' Runs the same query again with a fresh parameter so that the one matching row can be
            ' read.
            cmddb = New OleDbCommand(sql, Connection)
            cmddb.Parameters.AddWithValue("@command", wildcard)
            reader = cmddb.ExecuteReader()
            reader.Read()
            ' The stored cmdindex(6) becomes the parent key for every query at levels eight and
            ' nine.
            commands(6) = reader.Item("command")
            cmdindex(6) = reader.Item("cmd_index")
            ' The branch order matters: a word with children and more words after it descends, a
            ' leaf leaves the default result, and a word with children that ends the typed line is
            ' handed to the next-word check. For example, nextlevel True with cmd_typed_words = 8
            ' calls the eighth level, while cmd_typed_words = 6 calls
            ' check_nextcommandin_eigthlevel.
            If reader.Item("nextlevel") = True And cmd_typed_words >= 7 Then
                check_commandin_seventhlevel = "Command Not Found"
                check_commandin_seventhlevel = check_commandin_eighthlevel()
            ElseIf reader.Item("nextlevel") = False And cmd_typed_words >= 6 Then
            ElseIf reader.Item("nextlevel") = True And cmd_typed_words = 6 Then
                check_commandin_seventhlevel = check_nextcommandin_eigthlevel()
            End If
            reader.Close()
        End If
    End Function
    ''' <summary>
    ''' Used when the seventh word matched no literal command: it tests the word against each
    ''' placeholder row under the same parent and follows the first one that accepts it. If none
    ''' accepts it the function is never assigned and returns Nothing.
    ''' </summary>
    Private Function anglebrac_checkfor_seventhlevel() As String

        ' Literal pattern "<%": selects placeholder rows whose command text begins with "<",
        ' whatever was typed.
        Dim wildcard As String = "<%"

        Dim cmddb As OleDbCommand = New OleDbCommand("SELECT * " &
       "From commands7 " &
       "WHERE commands7.command like '" + wildcard + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")", Connection)

        Dim reader As OleDbDataReader = cmddb.ExecuteReader()

        Dim val As Boolean

        Dim command_found As String
        Dim command_typed As String
        ' Rows are tried in reader order; identfier_syntax_validate decides whether the typed word
        ' fits the placeholder text found in the row.
        Do While reader.Read()


            command_found = reader.Item("command")
            command_typed = cmd_typed_split(6)
            val = identfier_syntax_validate(command_found, command_typed)
            If val = True Then
                ' Only cmdindex(6) is recorded on this path, read from the row's first column;
                ' commands(6) keeps its earlier value. cmd_status is reset before descending so
                ' that a deeper result replaces the "Command Not Found" status set by the caller.
                If reader.Item("nextlevel") = True And cmd_typed_words >= 7 Then
                    cmdindex(6) = reader.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_seventhlevel = check_commandin_eighthlevel()
                End If
                ' This is a separate If, but its conditions do not overlap with the one above, so
                ' at most one of the two calls runs for an accepted row.
                If reader.Item("nextlevel") = False And cmd_typed_words >= 6 Then
                ElseIf reader.Item("nextlevel") = True And cmd_typed_words = 6 Then
                    cmdindex(6) = reader.Item(0)
                    anglebrac_checkfor_seventhlevel = check_nextcommandin_eigthlevel()
                End If
                ' Leaves after the first accepted placeholder even when neither branch called a
                ' deeper level, so later placeholder rows are never tried.
                Exit Do
            End If
        Loop
        reader.Close()
    End Function
    ''' <summary>
    ''' Checks the eighth typed word as a child of the already resolved seventh-level row and
    ''' returns the completed command text, "Identifier", "Ambigiuos Command" or "Command Not
    ''' Found". Unlike the check_commandin functions, it reports ambiguity in the return value and
    ''' leaves cmd_status alone.
    ''' </summary>
    Private Function check_nextcommandin_eigthlevel() As String
        Dim wildcard As String = "<%"
        ' The eighth word, cmd_typed_split(7), is matched as a prefix under cmdindex(6), which the
        ' seventh level must already have set.
        Dim nextlevel_wildcard As String = cmd_typed_split(7) + "%"
        Dim sql As String = "SELECT * " &
       "From commands8 " &
       "WHERE commands8.command like ? and ref in" &
       "(SELECT commands7.cmd_index " &
       "From commands7 " &
       "WHERE commands7.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")"
        Dim recount As Integer = 0
        Dim command_found As String
        Dim command_typed As String

        Dim cmddb As OleDbCommand = New OleDbCommand(sql, Connection)
        cmddb.Parameters.AddWithValue("@command", nextlevel_wildcard)
        Dim reader As OleDbDataReader = cmddb.ExecuteReader()

        ' Counts the prefix matches first; the reader is closed so that a new one can be opened on
        ' the same connection.
        Do While reader.Read()
            recount = recount + 1
        Loop
        reader.Close()

        ' With no prefix match, the word can only be valid as a value for a placeholder child, so
        ' only the "<" rows are checked.
        If recount = 0 Then
            Dim ident As Boolean
            check_nextcommandin_eigthlevel = "Command Not Found"

            cmddb = New OleDbCommand("SELECT * " &
       "From commands8 " &
       "WHERE commands8.command like '" + wildcard + "' and ref in" &
       "(SELECT commands7.cmd_index " &
       "From commands7 " &
       "WHERE commands7.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")", Connection)

            reader = cmddb.ExecuteReader()
            Do While reader.Read()
                command_found = reader.Item("command")
                command_typed = cmd_typed_split(7)
                ident = identfier_syntax_validate(command_found, command_typed)
                If ident = True Then
                    ' Returns the category rather than the row text, and only if some placeholder
                    ' accepts the typed word; otherwise the result set just above remains.
                    check_nextcommandin_eigthlevel = "Identifier"
                    Exit Do
                End If
            Loop
            reader.Close()
        ElseIf recount >= 2 Then
            ' Two or more children share the typed prefix, for example "a" when both "ab" and "ac"
            ' exist, so no single completion can be chosen.
            check_nextcommandin_eigthlevel = "Ambigiuos Command"
            Exit Function
        ElseIf recount = 1 Then
            ' Fetches the single match again to read its columns, because the counting pass used
            ' up the first reader.
            cmddb = New OleDbCommand(sql, Connection)
            cmddb.Parameters.AddWithValue("@command", nextlevel_wildcard)
            reader = cmddb.ExecuteReader()
            reader.Read()
            check_nextcommandin_eigthlevel = "Command Not Found"
            ' The completed command text is returned unless the row is flagged leaf_stmt while
            ' cmd_edit equals "edit"; only that combination yields "Command Not Found". For
            ' example, a prefix "ab" with one child "abc" returns "abc".
            If reader.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_eigthlevel = reader.Item("command")
            End If
            reader.Close()
        End If
    End Function

    ''' <summary>
    ''' Same procedure as the seventh level, one step deeper: it reads cmd_typed_split(7), filters
    ''' commands8 by the chain cmdindex(0) to cmdindex(6), and records commands(7) and cmdindex(7)
    ''' on a single match.
    ''' </summary>
    Private Function check_commandin_eighthlevel() As String
        Dim wildcard As String = cmd_typed_split(7) + "%"
        check_commandin_eighthlevel = "Command Not Found"
        ' The parent chain here has seven nested levels, one more than the seventh-level query,
        ' ending at commands1.
        Dim sql As String = "SELECT * " &
       "From commands8 " &
       "WHERE commands8.command like ? and ref in" &
       "(SELECT commands7.cmd_index " &
       "From commands7 " &
       "WHERE commands7.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")"

        Dim cmddb As OleDbCommand = New OleDbCommand(sql, Connection)
        cmddb.Parameters.AddWithValue("@command", wildcard)
        Dim reader As OleDbDataReader = cmddb.ExecuteReader()
        Dim count As Integer = 0

        Do While reader.Read()
            count = count + 1
        Loop
        reader.Close()
        If count = 0 Then
            cmd_status = "Command Not Found"
            ' A failed literal match at this depth is resolved through the commands8 placeholder
            ' rows.
            check_commandin_eighthlevel = anglebrac_checkfor_eighthlevel()
            Exit Function
        ElseIf count >= 2 Then
            cmd_status = "Ambigiuos Command"
            Exit Function
        ElseIf count = 1 Then
            cmddb = New OleDbCommand(sql, Connection)
            cmddb.Parameters.AddWithValue("@command", wildcard)
            reader = cmddb.ExecuteReader()
            reader.Read()
            commands(7) = reader.Item("command")
            cmdindex(7) = reader.Item("cmd_index")
            ' Thresholds shift by one from the seventh level: cmd_typed_words of 8 or more
            ' descends to the ninth level, and exactly 7 checks the following word through
            ' check_nextcommandin_ninethlevel.
            If reader.Item("nextlevel") = True And cmd_typed_words >= 8 Then
                check_commandin_eighthlevel = "Command Not Found"
                check_commandin_eighthlevel = check_commandin_ninethlevel()
            ElseIf reader.Item("nextlevel") = False And cmd_typed_words >= 7 Then
            ElseIf reader.Item("nextlevel") = True And cmd_typed_words = 7 Then
                check_commandin_eighthlevel = check_nextcommandin_ninethlevel()
            End If
            reader.Close()
        End If
    End Function
    ''' <summary>
    ''' Placeholder fallback for the eighth word, mirroring the seventh-level version; it returns
    ''' Nothing if no "&lt;" row under cmdindex(6) accepts cmd_typed_split(7).
    ''' </summary>
    Private Function anglebrac_checkfor_eighthlevel() As String

        Dim wildcard As String = "<%"

        Dim cmddb As OleDbCommand = New OleDbCommand("SELECT * " &
       "From commands8 " &
       "WHERE commands8.command like '" + wildcard + "' and ref in" &
       "(SELECT commands7.cmd_index " &
       "From commands7 " &
       "WHERE commands7.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")", Connection)

        Dim reader As OleDbDataReader = cmddb.ExecuteReader()

        Dim val As Boolean

        Dim command_found As String
        Dim command_typed As String
        Do While reader.Read()


            command_found = reader.Item("command")
            command_typed = cmd_typed_split(7)
            val = identfier_syntax_validate(command_found, command_typed)
            If val = True Then
                If reader.Item("nextlevel") = True And cmd_typed_words >= 8 Then
                    ' Only the key taken from the first column is stored for the placeholder
                    ' match, and the deeper queries use it as their parent.
                    cmdindex(7) = reader.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_eighthlevel = check_commandin_ninethlevel()
                End If
                If reader.Item("nextlevel") = False And cmd_typed_words >= 7 Then
                ElseIf reader.Item("nextlevel") = True And cmd_typed_words = 7 Then
                    cmdindex(7) = reader.Item(0)
                    anglebrac_checkfor_eighthlevel = check_nextcommandin_ninethlevel()
                End If
                ' Stops at the first accepted placeholder row, whether or not a deeper call was
                ' made.
                Exit Do
            End If
        Loop
        reader.Close()
    End Function
    ''' <summary>
    ''' Next-word check for the ninth typed word, cmd_typed_split(8), under the eighth-level row in
    ''' cmdindex(7). The returns match the eighth-level version: the command text, "Identifier",
    ''' "Ambigiuos Command" or "Command Not Found".
    ''' </summary>
    Private Function check_nextcommandin_ninethlevel() As String
        Dim wildcard As String = "<%"
        Dim nextlevel_wildcard As String = cmd_typed_split(8) + "%"
        ' The commands9 query walks eight levels of ref links back to commands1, so every entry
        ' from cmdindex(0) to cmdindex(7) must be set.
        Dim sql As String = "SELECT * " &
       "From commands9 " &
       "WHERE commands9.command like ? and ref in" &
         "(SELECT commands8.cmd_index " &
       "From commands8 " &
       "WHERE commands8.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in" &
       "(SELECT commands7.cmd_index " &
       "From commands7 " &
       "WHERE commands7.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")"
        Dim recount As Integer = 0
        Dim command_found As String
        Dim command_typed As String

        Dim cmddb As OleDbCommand = New OleDbCommand(sql, Connection)
        cmddb.Parameters.AddWithValue("@command", nextlevel_wildcard)
        Dim reader As OleDbDataReader = cmddb.ExecuteReader()

        Do While reader.Read()
            recount = recount + 1
        Loop
        reader.Close()

        ' Zero literal matches leads to the placeholder test; a typed word that no "<" row accepts
        ' leaves "Command Not Found".
        If recount = 0 Then
            Dim ident As Boolean
            check_nextcommandin_ninethlevel = "Command Not Found"

            cmddb = New OleDbCommand("SELECT * " &
       "From commands9 " &
       "WHERE commands9.command like '" + wildcard + "' and ref in" &
            "(SELECT commands8.cmd_index " &
       "From commands8 " &
       "WHERE commands8.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in" &
       "(SELECT commands7.cmd_index " &
       "From commands7 " &
       "WHERE commands7.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")", Connection)

            reader = cmddb.ExecuteReader()
            Do While reader.Read()
                command_found = reader.Item("command")
                command_typed = cmd_typed_split(8)
                ident = identfier_syntax_validate(command_found, command_typed)
                If ident = True Then
                    check_nextcommandin_ninethlevel = "Identifier"
                    Exit Do
                End If
            Loop
            reader.Close()
        ElseIf recount >= 2 Then
            check_nextcommandin_ninethlevel = "Ambigiuos Command"
            Exit Function
        ElseIf recount = 1 Then
            cmddb = New OleDbCommand(sql, Connection)
            cmddb.Parameters.AddWithValue("@command", nextlevel_wildcard)
            reader = cmddb.ExecuteReader()
            reader.Read()
            check_nextcommandin_ninethlevel = "Command Not Found"
            ' As at the eighth level, a leaf_stmt row is withheld only in "edit" mode; any other
            ' combination returns its full command text.
            If reader.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_ninethlevel = reader.Item("command")
            End If
            reader.Close()
        End If
    End Function

    ''' <summary>
    ''' Deepest level handled in this module: it resolves the ninth word into commands(8) and
    ''' cmdindex(8), then hands off to check_commandin_tenthlevel or check_nextcommandin_tenthlevel
    ''' under the same rules as the shallower levels.
    ''' </summary>
    Private Function check_commandin_ninethlevel() As String
        Dim wildcard As String = cmd_typed_split(8) + "%"
        check_commandin_ninethlevel = "Command Not Found"
        Dim sql As String = "SELECT * " &
       "From commands9 " &
       "WHERE commands9.command like ? and ref in" &
        "(SELECT commands8.cmd_index " &
       "From commands8 " &
       "WHERE commands8.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in" &
       "(SELECT commands7.cmd_index " &
       "From commands7 " &
       "WHERE commands7.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")"

        Dim cmddb As OleDbCommand = New OleDbCommand(sql, Connection)
        cmddb.Parameters.AddWithValue("@command", wildcard)
        Dim reader As OleDbDataReader = cmddb.ExecuteReader()
        Dim count As Integer = 0

        Do While reader.Read()
            count = count + 1
        Loop
        reader.Close()
        ' Same three-way split on the number of matches: zero goes to the placeholder fallback,
        ' two or more sets cmd_status to "Ambigiuos Command", and exactly one is read and
        ' recorded.
        If count = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_ninethlevel = anglebrac_checkfor_ninethlevel()
            Exit Function
        ElseIf count >= 2 Then
            cmd_status = "Ambigiuos Command"
            Exit Function
        ElseIf count = 1 Then
            cmddb = New OleDbCommand(sql, Connection)
            cmddb.Parameters.AddWithValue("@command", wildcard)
            reader = cmddb.ExecuteReader()
            reader.Read()
            commands(8) = reader.Item("command")
            cmdindex(8) = reader.Item("cmd_index")
            ' With nextlevel True, cmd_typed_words of 9 or more descends further and exactly 8
            ' checks the next word; a leaf row keeps the default result.
            If reader.Item("nextlevel") = True And cmd_typed_words >= 9 Then
                check_commandin_ninethlevel = "Command Not Found"
                check_commandin_ninethlevel = check_commandin_tenthlevel()
            ElseIf reader.Item("nextlevel") = False And cmd_typed_words >= 8 Then
            ElseIf reader.Item("nextlevel") = True And cmd_typed_words = 8 Then
                check_commandin_ninethlevel = check_nextcommandin_tenthlevel()
            End If
            reader.Close()
        End If
    End Function
    ''' <summary>
    ''' Placeholder fallback for the ninth word under cmdindex(7); only the first row accepted by
    ''' identfier_syntax_validate is followed.
    ''' </summary>
    Private Function anglebrac_checkfor_ninethlevel() As String

        Dim wildcard As String = "<%"

        Dim cmddb As OleDbCommand = New OleDbCommand("SELECT * " &
       "From commands9 " &
       "WHERE commands9.command like '" + wildcard + "' and ref in" &
        "(SELECT commands8.cmd_index " &
       "From commands8 " &
       "WHERE commands8.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in" &
       "(SELECT commands7.cmd_index " &
       "From commands7 " &
       "WHERE commands7.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in" &
       "(SELECT commands6.cmd_index " &
       "From commands6 " &
       "WHERE commands6.cmd_index like '" + CStr(cmdindex(5)) + "' and ref in" &
       "(SELECT commands5.cmd_index " &
       "From commands5 " &
       "WHERE commands5.cmd_index like '" + CStr(cmdindex(4)) + "' " &
       " and ref in" &
       "(SELECT commands4.cmd_index " &
       "From commands4 " &
       "WHERE commands4.cmd_index like '" + CStr(cmdindex(3)) + "' and ref in" &
       "(SELECT commands3.cmd_index " &
       "From commands3 " &
       "WHERE commands3.cmd_index  like '" + CStr(cmdindex(2)) + "' and ref in" &
       "(SELECT commands2.cmd_index  " &
       "From commands2 " &
       "WHERE commands2.cmd_index like '" + CStr(cmdindex(1)) + "' and ref in" &
       "(select commands1.cmd_index " &
       "from commands1 " &
       "where commands1.cmd_index like '" + CStr(cmdindex(0)) + "'" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")" &
       ")", Connection)

        Dim reader As OleDbDataReader = cmddb.ExecuteReader()

        Dim val As Boolean

        Dim command_found As String
        Dim command_typed As String
        Do While reader.Read()


            command_found = reader.Item("command")
            command_typed = cmd_typed_split(8)
            val = identfier_syntax_validate(command_found, command_typed)
            If val = True Then
                If reader.Item("nextlevel") = True And cmd_typed_words >= 9 Then
                    ' Resetting cmd_status here lets the tenth level set the final status for the
                    ' descent.
                    cmdindex(8) = reader.Item(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_ninethlevel = check_commandin_tenthlevel()
                End If
                If reader.Item("nextlevel") = False And cmd_typed_words >= 8 Then
                ElseIf reader.Item("nextlevel") = True And cmd_typed_words = 8 Then
                    cmdindex(8) = reader.Item(0)
                    anglebrac_checkfor_ninethlevel = check_nextcommandin_tenthlevel()
                End If
                Exit Do
            End If
        Loop
        ' Closed only after any deeper call has returned, so this reader stays open while the next
        ' level runs its own queries on the same connection.
        reader.Close()
    End Function

End Module
