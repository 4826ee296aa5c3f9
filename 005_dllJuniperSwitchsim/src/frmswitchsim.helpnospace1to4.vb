' Builds context help text for a partly typed command line by walking the command tables
' commands2, commands3 and commands4 one typed word at a time. Each check_help_ method matches the
' word at its level as a prefix against rows whose ref chain leads back through the cmdindex
' values already chosen. On a single match it records the command in commands and its cmd_index in
' cmdindex, then passes control one level down while more words remain. When no row matches, the
' paired anglebrac_ method tests the word against that level's angle-bracket placeholder rows
' through identfier_syntax_validate instead. Help lines are added to cmd_help only at the level of
' the last typed word, so cmd_typed_split and cmdindex(1) must be filled before the second-level
' method runs.
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    Private Sub check_help_commandinseclevel_withoutspace(ByVal leaf_stmt As Boolean)
        ' The word at index 2 becomes a LIKE prefix pattern; for "host" the pattern is "host%",
        ' which matches both "host-name" and "hosts".
        Dim cmd_typed As String = Me.cmd_typed_split(2) & "%"
        Dim sql As String = ""
        Dim dbRd As OleDb.OleDbDataReader
        Dim dbcmd As OleDb.OleDbCommand
        Dim counter As Integer
        ' Nothing is looked up when the caller's row is a leaf statement and the line begins with
        ' "edit"; for any other first word the leaf flag is ignored.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            '===================================checking================================================
            sql = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
            ' The sub-query limits candidates to second-level rows whose ref is the first-level
            ' cmd_index stored in cmdindex(1). The typed prefix is bound to the single positional
            ' ? marker.
            dbcmd = New OleDb.OleDbCommand(sql, con)
            dbcmd.Parameters.AddWithValue("@command", cmd_typed)
            dbRd = dbcmd.ExecuteReader()
            ' This first pass only counts matches, because a forward-only reader cannot report its
            ' row count up front. The query is run again below to read the rows for output.
            While (dbRd.Read())
                counter = counter + 1
            End While
            dbRd.Close()
            ' Zero hits means the word is not a keyword prefix at this level, so the placeholder
            ' rows are tried instead.
            If counter = 0 Then
                Call anglebrac_checkfor_helpcmdinseclevel_withoutspace()
            ElseIf counter >= 2 Then
                Dim newdbcmd As New OleDb.OleDbCommand(sql, con)
                newdbcmd.Parameters.AddWithValue("@command", cmd_typed)
                dbRd = newdbcmd.ExecuteReader

                ' Candidates are listed only when this word is the last one typed. If more words
                ' follow, an ambiguous prefix produces no help at all.
                If UBound(cmd_typed_split) = 2 Then
                    While (dbRd.Read())
                        ' Under "edit", rows flagged as leaf statements are left out of the
                        ' listing.
                        If (dbRd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                            ' The end_cmd row means the line may end here, and it is shown as
                            ' "carriage return".
                            If dbRd.Item("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & dbRd.Item("command")
                            End If

                            ' Pads the shown name out to column 40 before the description.
                            ' "carriage return" is 15 characters and gets 25 spaces, while "hosts"
                            ' gets 35.
                            cmd_help &= Space(40 - If(dbRd.Item("command") = "end_cmd", Len("carriage return"), Len(dbRd.Item("command")))) & dbRd.Item("command_desc")

                        End If
                    End While
                    dbRd.Close()
                ElseIf UBound(cmd_typed_split) > 2 Then
                    dbRd.Close()

                End If
            ElseIf counter = 1 Then
                Dim newdbcmd As New OleDb.OleDbCommand(sql, con)
                newdbcmd.Parameters.AddWithValue("@command", cmd_typed)
                dbRd = newdbcmd.ExecuteReader
                ' Exactly one row matched, so a single Read lands on it and the typed prefix
                ' resolves to that full command.
                dbRd.Read()
                ' commands(1) keeps the resolved keyword, and cmdindex(2) keeps the key that the
                ' third-level queries filter on.
                commands(1) = dbRd.Item("command")
                cmdindex(2) = dbRd.Item("cmd_index")
                ' If more words are typed and the row has a next level, control moves down one
                ' level. This row's leaf flag is passed on so the next method can apply the edit
                ' rule.
                If dbRd.Item("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                    cmdindex(2) = dbRd.Item("cmd_index")
                    leaf_stmt = dbRd.Item("leaf_stmt")
                    check_help_commandinthirdlevel_withoutspace(leaf_stmt)
                ElseIf Not (dbRd.Item("nextlevel") = False And UBound(cmd_typed_split) > 2) Then
                    If UBound(cmd_typed_split) = 2 Then
                        If (dbRd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                            If dbRd.Item("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & dbRd.Item("command")
                            End If

                            cmd_help &= Space(40 - Len(dbRd.Item("command"))) & dbRd.Item("command_desc")

                        End If

                    ElseIf UBound(cmd_typed_split) > 2 Then

                    End If

                End If
                dbRd.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles a second-level word that matched no keyword. It checks the word against placeholder
    ''' rows, whose command starts with "&lt;", under the same first-level parent.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseclevel_withoutspace()
        Dim newstr As String
        ' This local string hides the form's cmd_typed_split array, so the array is reached
        ' through Me in this method.
        Dim cmd_typed_split As String
        Dim cmd_typed As String = "<%"
        Dim sql As String = "SELECT * From commands2 WHERE command like '" & cmd_typed & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        Dim dbcmd As New OleDb.OleDbCommand(sql, con)
        Dim dbRd As OleDb.OleDbDataReader
        dbRd = dbcmd.ExecuteReader
        While (dbRd.Read())
            newstr = dbRd.Item("command")
            cmd_typed_split = Me.cmd_typed_split(2)
            ' identfier_syntax_validate decides whether the typed word fits the placeholder. The
            ' first placeholder it accepts wins, and Exit While below skips any later rows that
            ' might also fit.
            If identfier_syntax_validate(newstr, cmd_typed_split) = True Then
                ' The user's own text is recorded as the command, not the placeholder name.
                commands(1) = Me.cmd_typed_split(2)
                ' On this path cmdindex(2) is set only when descending, and the placeholder's leaf
                ' flag goes to the third level.
                If dbRd.Item("nextlevel") = True And UBound(Me.cmd_typed_split) > 2 Then
                    cmdindex(2) = dbRd.Item("cmd_index")
                    check_help_commandinthirdlevel_withoutspace(dbRd.Item("leaf_stmt"))
                End If
                ' When the value is the last word, the placeholder itself is listed with its
                ' description, showing what kind of value was expected.
                If UBound(Me.cmd_typed_split) = 2 Then
                    If (dbRd.Item("leaf_stmt") = False Or Me.cmd_typed_split(0) <> "edit") Then

                        If dbRd.Item("command") = "end_cmd" Then
                            cmd_help &= vbCrLf & "carriage return"
                        Else
                            cmd_help &= vbCrLf & dbRd.Item("command")
                        End If
                        cmd_help &= Space(40 - Len(dbRd.Item("command"))) & dbRd.Item("command_desc")

                    End If

                End If
                If dbRd.Item("nextlevel") = False And UBound(Me.cmd_typed_split) > 2 Then
                End If
                Exit While
            End If
        End While
        dbRd.Close()
    End Sub
    ''' <summary>
    ''' Repeats the second-level steps one level deeper. It matches cmd_typed_split(3) against
    ''' commands3, records commands(2) and cmdindex(3), and descends to the fourth level.
    ''' </summary>
    Private Sub check_help_commandinthirdlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim cmd_typed As String = Me.cmd_typed_split(3) & "%"
        Dim sql As String = ""
        Dim dbRd As OleDb.OleDbDataReader
        Dim dbcmd As OleDb.OleDbCommand
        Dim counter As Integer
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            '===================================checking================================================
            sql = "SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
            ' The nested sub-queries require the commands3 row's ref to be the chosen commands2
            ' row. That commands2 row must in turn belong to the chosen commands1 row.
            dbcmd = New OleDb.OleDbCommand(sql, con)
            dbcmd.Parameters.AddWithValue("@command", cmd_typed)
            dbRd = dbcmd.ExecuteReader()
            While (dbRd.Read())
                counter = counter + 1
            End While
            dbRd.Close()
            ' No keyword matched, so the third-level placeholder fallback is tried with the same
            ' parent chain.
            If counter = 0 Then
                Call anglebrac_checkfor_helpcmdinthirdlevel_withoutspace()
            ElseIf counter >= 2 Then

                ' Here the query is run a second time only when the word is the last one, which is
                ' the only case where rows are listed.
                If UBound(cmd_typed_split) = 3 Then
                    Dim newdbcmd As New OleDb.OleDbCommand(sql, con)
                    newdbcmd.Parameters.AddWithValue("@command", cmd_typed)
                    dbRd = newdbcmd.ExecuteReader
                    While (dbRd.Read())
                        If (dbRd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                            If dbRd.Item("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & dbRd.Item("command")
                            End If

                            cmd_help &= Space(40 - Len(dbRd.Item("command"))) & dbRd.Item("command_desc")

                        End If
                    End While
                    dbRd.Close()

                ElseIf UBound(cmd_typed_split) > 3 Then

                End If
            ElseIf counter = 1 Then
                Dim newdbcmd As New OleDb.OleDbCommand(sql, con)
                newdbcmd.Parameters.AddWithValue("@command", cmd_typed)
                dbRd = newdbcmd.ExecuteReader
                ' With a single match, the prefix resolves to this row, and its cmd_index becomes
                ' the parent key for commands4.
                dbRd.Read()
                commands(2) = dbRd.Item("command")
                cmdindex(3) = dbRd.Item("cmd_index")
                If dbRd.Item("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                    cmdindex(3) = dbRd.Item("cmd_index")
                    leaf_stmt = dbRd.Item("leaf_stmt")
                    ' When more words follow and the row has a next level, the row's leaf flag
                    ' goes straight to the fourth-level method.
                    check_help_commandinfourthlevel_withoutspace(dbRd.Item("leaf_stmt"))
                ElseIf Not (dbRd.Item("nextlevel") = False And UBound(cmd_typed_split) > 3) Then
                    ' As at the second level, this part runs only when the third word is the last
                    ' one typed.
                    If UBound(cmd_typed_split) = 3 Then
                        If (dbRd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                            If dbRd.Item("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & dbRd.Item("command")
                            End If

                            cmd_help &= Space(40 - Len(dbRd.Item("command"))) & dbRd.Item("command_desc")

                        End If

                    ElseIf UBound(cmd_typed_split) > 3 Then

                    End If

                End If
                dbRd.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Placeholder fallback for the third level. It tests cmd_typed_split(3) against commands3 rows
    ''' beginning with "&lt;" and records a match in commands(2).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirdlevel_withoutspace()
        Dim newstr As String
        Dim cmd_typed_split As String
        Dim cmd_typed As String = "<%"
        ' Only the "<%" pattern is fixed. The parent filters come from cmdindex(2) and
        ' cmdindex(1), which the earlier levels set.
        Dim sql As String = "SELECT * From commands3 WHERE commands3.command like '" & cmd_typed & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
        Dim dbcmd As New OleDb.OleDbCommand(sql, con)
        Dim dbRd As OleDb.OleDbDataReader
        dbRd = dbcmd.ExecuteReader
        While (dbRd.Read())
            newstr = dbRd.Item("command")
            cmd_typed_split = Me.cmd_typed_split(3)
            If identfier_syntax_validate(newstr, cmd_typed_split) = True Then
                commands(2) = Me.cmd_typed_split(3)
                ' Descends only if this placeholder has a next level and a fourth word exists.
                ' cmdindex(3) is stored first because the fourth-level queries read it.
                If dbRd.Item("nextlevel") = True And UBound(Me.cmd_typed_split) > 3 Then
                    cmdindex(3) = dbRd.Item("cmd_index")
                    check_help_commandinfourthlevel_withoutspace(dbRd.Item("leaf_stmt"))
                End If
                If UBound(Me.cmd_typed_split) = 3 Then
                    If (dbRd.Item("leaf_stmt") = False Or Me.cmd_typed_split(0) <> "edit") Then

                        If dbRd.Item("command") = "end_cmd" Then
                            cmd_help &= vbCrLf & "carriage return"
                        Else
                            cmd_help &= vbCrLf & dbRd.Item("command")
                        End If
                        cmd_help &= Space(40 - Len(dbRd.Item("command"))) & dbRd.Item("command_desc")

                    End If

                End If
                If dbRd.Item("nextlevel") = False And UBound(Me.cmd_typed_split) > 3 Then
                End If
                ' Only the first accepted placeholder is used.
                Exit While
            End If
        End While
        dbRd.Close()
    End Sub
    ''' <summary>
    ''' Fourth-level step on commands4, with a three-deep parent chain through cmdindex(3),
    ''' cmdindex(2) and cmdindex(1). A single match fills commands(3) and cmdindex(4).
    ''' </summary>
    Private Sub check_help_commandinfourthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim cmd_typed As String = Me.cmd_typed_split(4) & "%"
        Dim dbRd As OleDb.OleDbDataReader
        Dim sql As String = ""
        Dim counter As Integer = 0
        ' The same edit and leaf rule as the higher levels decides whether any lookup happens.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            '===================================checking================================================
            sql = "SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "
            Dim dbcmd As New OleDb.OleDbCommand(sql, con)
            dbcmd.Parameters.AddWithValue("@command", cmd_typed)
            dbRd = dbcmd.ExecuteReader()
            While (dbRd.Read())
                counter = counter + 1
            End While
            dbRd.Close()
            ' No keyword prefix matched, so fourth-level placeholders are checked next.
            If counter = 0 Then
                Call anglebrac_checkfor_helpcmdinfourthlevel_withoutspace()
            ElseIf counter >= 2 Then

                ' Ambiguous matches are listed only when the fourth word ends the line. Each
                ' listed row gets the same column-40 layout and end_cmd wording as above.
                If UBound(cmd_typed_split) = 4 Then
                    Dim newdbcmd As New OleDb.OleDbCommand(sql, con)
                    newdbcmd.Parameters.AddWithValue("@command", cmd_typed)
                    dbRd = newdbcmd.ExecuteReader
                    While (dbRd.Read())
                        If (dbRd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                            If dbRd.Item("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & dbRd.Item("command")
                            End If

                            cmd_help &= Space(40 - Len(dbRd.Item("command"))) & dbRd.Item("command_desc")

                        End If
                    End While
                    dbRd.Close()

                ElseIf UBound(cmd_typed_split) > 4 Then

                End If
            ElseIf counter = 1 Then
                Dim newdbcmd As New OleDb.OleDbCommand(sql, con)
                newdbcmd.Parameters.AddWithValue("@command", cmd_typed)
                dbRd = newdbcmd.ExecuteReader
                ' The one matching row supplies commands(3) and cmdindex(4). cmdindex(4) is the
                ' key the fifth level would filter on.
                dbRd.Read()
                commands(3) = dbRd.Item("command")
                cmdindex(4) = dbRd.Item("cmd_index")
                If dbRd.Item("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmdindex(4) = dbRd.Item("cmd_index")
                    leaf_stmt = dbRd.Item("leaf_stmt")
                    ' Beyond the fourth word, handling passes to
                    ' check_help_commandinfifthlevel_withoutspace with this row's leaf flag.
                    check_help_commandinfifthlevel_withoutspace(leaf_stmt)
                ElseIf Not (dbRd.Item("nextlevel") = False And UBound(cmd_typed_split) > 4) Then
                    ' Help for the single match is written only when no word follows the fourth.
                    If UBound(cmd_typed_split) = 4 Then
                        If (dbRd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

                            If dbRd.Item("command") = "end_cmd" Then
                                cmd_help &= vbCrLf & "carriage return"
                            Else
                                cmd_help &= vbCrLf & dbRd.Item("command")
                            End If

                            cmd_help &= Space(40 - Len(dbRd.Item("command"))) & dbRd.Item("command_desc")

                        End If

                    ElseIf UBound(cmd_typed_split) > 4 Then

                    End If

                End If
                dbRd.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Placeholder fallback for the fourth level. It tests cmd_typed_split(4) against commands4
    ''' rows beginning with "&lt;" under the full parent chain.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfourthlevel_withoutspace()
        Dim cmd_typed As String = "<%"
        Dim sql As String = "SELECT * From commands4 WHERE commands4.command like '" & cmd_typed & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "
        Dim dbcmd As New OleDb.OleDbCommand(sql, con)
        Dim dbRd As OleDb.OleDbDataReader
        Dim newstr As String
        Dim cmd_typed_split As String
        dbRd = dbcmd.ExecuteReader
        While (dbRd.Read())
            newstr = dbRd.Item("command")
            cmd_typed_split = Me.cmd_typed_split(4)
            ' The first placeholder whose syntax accepts the typed value is taken, and the typed
            ' value is stored as commands(3).
            If identfier_syntax_validate(newstr, cmd_typed_split) = True Then
                commands(3) = Me.cmd_typed_split(4)
                ' cmdindex(4) is set only when a fifth word exists and this placeholder has a next
                ' level, just before handing over to the fifth level.
                If dbRd.Item("nextlevel") = True And UBound(Me.cmd_typed_split) > 4 Then
                    cmdindex(4) = dbRd.Item("cmd_index")
                    check_help_commandinfifthlevel_withoutspace(dbRd.Item("leaf_stmt"))
                End If
                ' If the value is the last word, the placeholder's own name and description become
                ' the help line.
                If UBound(Me.cmd_typed_split) = 4 Then
                    If (dbRd.Item("leaf_stmt") = False Or Me.cmd_typed_split(0) <> "edit") Then

                        If dbRd.Item("command") = "end_cmd" Then
                            cmd_help &= vbCrLf & "carriage return"
                        Else
                            cmd_help &= vbCrLf & dbRd.Item("command")
                        End If

                        cmd_help &= Space(40 - Len(dbRd.Item("command"))) & dbRd.Item("command_desc")

                    End If

                End If
                If dbRd.Item("nextlevel") = False And UBound(Me.cmd_typed_split) > 4 Then
                End If
                Exit While
            End If
        End While
        dbRd.Close()
    End Sub

End Class
