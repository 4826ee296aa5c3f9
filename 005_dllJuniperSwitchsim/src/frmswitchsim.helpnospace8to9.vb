' Builds the help text shown when "?" follows a partly typed word at the seventh to ninth levels
' of a command tree kept in tables commands1 to commands9, where each row's ref points to the
' cmd_index of its parent row one table up. Each level-n check counts the commands-n rows under
' the path pinned in cmdindex whose name starts with word n of cmd_typed_split. No match falls
' back to placeholder rows whose names start with "<". Several matches are listed when the word is
' the last one typed, and a single match records its full name in commands and its index in
' cmdindex before descending. Every help line is appended to the shared cmd_help string, so the
' caller must fill cmd_typed_split and the lower cmdindex entries and open con first.
Imports System.Data.OleDb, System.IO, System.Data
Imports System.Math
Imports System.Security.Cryptography

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles word 7 by trying it against each "&lt;...&gt;" placeholder row under the resolved
    ''' path; the first row that identfier_syntax_validate accepts decides whether to list, descend
    ''' or do nothing. It follows the same pattern as the level-8 and level-9 fallbacks below.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseventhlevel_withoutspace()
        Dim dr10 As OleDb.OleDbDataReader
        Dim helpstr As String
        Dim cmd_iden As String

        ' "<%" is a LIKE pattern that matches any command beginning with "<", so only placeholder
        ' rows come back and literal keywords are left out.
        helpstr = "<%"
        ' The nested IN subqueries walk the parent chain: each table's ref must equal the
        ' cmd_index pinned at the level above, all the way down to commands1. As a result only
        ' children of the path already held in cmdindex(1) to cmdindex(6) are returned.
        Dim cmd10 As New OleDb.OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & helpstr & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) ", con)
        dr10 = cmd10.ExecuteReader()

        While dr10.Read()
            Dim cmd, cmds7 As String
            cmd = dr10.Item("command")
            cmds7 = cmd_typed_split(7)
            ' The typed word is checked against the placeholder's syntax rather than matched by
            ' name; a row that rejects it is skipped and the next placeholder is tried.
            If identfier_syntax_validate(cmd, cmds7) Then
                ' The typed value itself, not the placeholder text, is stored as the resolved
                ' word; commands runs one index behind cmd_typed_split.
                commands(6) = cmd_typed_split(7)
                ' Descent happens only when the row has children and at least one more word was
                ' typed, for example UBound 8, which means a ninth word exists for level 8 to look
                ' up.
                If (((dr10.Item("nextlevel") = True) And (UBound(cmd_typed_split) > 7))) Then
                    cmdindex(7) = dr10.Item("cmd_index")
                    check_help_commandineighthlevel_withoutspace(dr10.Item("leaf_stmt"))
                End If
                ' UBound = 7 means word 7 is the last word typed, so the placeholder itself
                ' becomes the help line; under an edit command, leaf rows are left out.
                If (UBound(cmd_typed_split) = 7 AndAlso ((dr10.Item("leaf_stmt") = False) Or (cmd_typed_split(0) <> "edit"))) Then
                    If dr10.Item("command") = "end_cmd" Then
                        ' end_cmd rows mark that the command may end at this point, and they are
                        ' shown as "carriage return".
                        cmd_help = cmd_help & vbNewLine & "carriage return"
                    Else

                        cmd_help = cmd_help & vbNewLine & dr10.Item("command")
                    End If
                    ' Pads to 40 columns so the descriptions line up: a six-character name such as
                    ' "<name>" gets 34 spaces, and its description starts at column 41.
                    cmd_help = cmd_help & Space(40 - Len(dr10.Item("command"))) & dr10.Item("command_desc")
                End If
                If (((dr10.Item("nextlevel") = False) And (UBound(cmd_typed_split) > 7))) Then
                    Exit While
                End If
                ' Whatever nextlevel holds, the loop stops after the first placeholder that
                ' accepts the word, so later placeholders never add lines.
                Exit While
            End If


        End While
        dr10.Close()
    End Sub
    ''' <summary>
    ''' Resolves word 8 under the level-7 row pinned in cmdindex(7). leaf_stmt is that row's flag,
    ''' and under an edit command a leaf row's children are not looked up at all.
    ''' </summary>
    Private Sub check_help_commandineighthlevel_withoutspace(leaf_stmt As Boolean)
        Dim cmdh8 As String
        ' Appending "%" turns the word into a prefix pattern, so abbreviations match: "int" finds
        ' both "interface" and "interfaces".
        cmdh8 = cmd_typed_split(8) & "%"
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Word 8 is passed as a parameter, while the path indexes are written into the text; a
            ' LIKE with no wildcard in the index compares them exactly.
            Dim cmd12 As New OleDb.OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", con)
            cmd12.Parameters.AddWithValue("?", cmdh8)
            Dim dr12 As OleDb.OleDbDataReader
            dr12 = cmd12.ExecuteReader()
            Dim nos As Integer
            ' This first pass only counts the matches, because the forward-only reader cannot be
            ' rewound once the branch is chosen; each branch then runs the same query again to
            ' read the rows.
            While dr12.Read()
                nos += 1
            End While
            dr12.Close()


            ' No prefix match means word 8 may be a free value such as a name or number, so the
            ' "<" placeholder fallback for level 8 takes over.
            If (nos = 0) Then
                anglebrac_checkfor_helpcmdineigthlevel_withoutspace()
            ElseIf (nos >= 2) Then

                ' An ambiguous prefix is listed only when it is the last word; if more words
                ' follow, nothing is added and descent stops here. For example, "ad" matching
                ' "add" and "address" lists both.
                If UBound(cmd_typed_split) = 8 Then
                    Dim cmd16 As New OleDb.OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", con)
                    cmd16.Parameters.AddWithValue("?", cmdh8)
                    dr12 = cmd16.ExecuteReader()

                    While dr12.Read()
                        ' This applies the same filter as the single-match case: leaf rows are
                        ' hidden when the first word is edit.
                        If (dr12.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                            If dr12.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else

                                cmd_help = cmd_help & vbNewLine & dr12.Item("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(dr12.Item("command"))) & dr12.Item("command_desc")
                        End If
                    End While
                    dr12.Close()

                End If
            ElseIf (nos = 1) Then
                Dim cmd13 As New OleDb.OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", con)
                cmd13.Parameters.AddWithValue("?", cmdh8)
                dr12 = cmd13.ExecuteReader()
                ' Exactly one row was counted, so a single Read positions the reader on it without
                ' a loop.
                dr12.Read()
                ' The full command name from the table replaces the typed abbreviation in
                ' commands(7), so "addr" is recorded as "address".
                commands(7) = dr12.Item("command")
                cmdindex(8) = dr12.Item("cmd_index")
                ' Descends only when the row has children and a ninth word was typed; the matched
                ' row's own leaf_stmt then governs the next level's edit filter.
                If (((dr12.Item("nextlevel") = True) And (UBound(cmd_typed_split) > 8))) Then
                    cmdindex(8) = dr12.Item("cmd_index")
                    leaf_stmt = dr12.Item("leaf_stmt")
                    check_help_commandinninethlevel_withoutspace(leaf_stmt)
                ElseIf Not (((dr12.Item("nextlevel") = False) And (UBound(cmd_typed_split) > 8))) Then
                    If (UBound(cmd_typed_split) = 8 AndAlso ((dr12.Item("leaf_stmt") = False) Or (cmd_typed_split(0) <> "edit"))) Then
                        If dr12.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else

                            cmd_help = cmd_help & vbNewLine & dr12.Item("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr12.Item("command"))) & dr12.Item("command_desc")
                    End If

                End If
                dr12.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' This is the same "&lt;" fallback as for level 7, applied to commands8 and word 8. Only the
    ''' first "&lt;" row that validates the word adds its listing or descent, then the loop ends.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineigthlevel_withoutspace()
        Dim dr10 As OleDb.OleDbDataReader
        Dim helpstr As String
        Dim cmd_iden As String

        helpstr = "<%"
        ' Uses the same parent-chain walk as the level-7 fallback, extended by one level so the
        ' placeholder must hang under cmdindex(7).
        Dim cmd10 As New OleDb.OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & helpstr & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", con)
        dr10 = cmd10.ExecuteReader()

        While dr10.Read()
            Dim cmd, cmds8 As String
            cmd = dr10.Item("command")
            cmds8 = cmd_typed_split(8)
            If identfier_syntax_validate(cmd, cmds8) Then
                ' The typed value is kept in commands(7), one index behind its position in
                ' cmd_typed_split.
                commands(7) = cmd_typed_split(8)
                If (((dr10.Item("nextlevel") = True) And (UBound(cmd_typed_split) > 8))) Then
                    cmdindex(8) = dr10.Item("cmd_index")
                    check_help_commandinninethlevel_withoutspace(dr10.Item("leaf_stmt"))
                End If
                If (UBound(cmd_typed_split) = 8 AndAlso ((dr10.Item("leaf_stmt") = False) Or (cmd_typed_split(0) <> "edit"))) Then
                    If dr10.Item("command") = "end_cmd" Then
                        cmd_help = cmd_help & vbNewLine & "carriage return"
                    Else

                        cmd_help = cmd_help & vbNewLine & dr10.Item("command")
                    End If
                    cmd_help = cmd_help & Space(40 - Len(dr10.Item("command"))) & dr10.Item("command_desc")
                End If
                Exit While
            End If
        End While
        dr10.Close()
    End Sub
    ''' <summary>
    ''' Works like the level-8 check: it counts, falls back, lists or descends against commands9
    ''' with the chain pinned through cmdindex(8). A single match with children and more words
    ''' continues to the tenth level.
    ''' </summary>
    Private Sub check_help_commandinninethlevel_withoutspace(leaf_stmt As Boolean)
        Dim cmdh9 As String
        ' Prefix pattern for word 9; for example, "de" becomes "de%".
        cmdh9 = cmd_typed_split(9) & "%"

        Dim dr13 As OleDb.OleDbDataReader
        Dim cmd13s As String
        Dim nos As Integer = 0
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' The query text is built once and reused for the counting pass and the second read,
            ' so both passes apply the same filter.
            cmd13s = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
            Dim cmd13 As New OleDb.OleDbCommand(cmd13s, con)
            cmd13.Parameters.AddWithValue("?", cmdh9)
            dr13 = cmd13.ExecuteReader()
            While dr13.Read()
                nos += 1
            End While
            dr13.Close()


            ' No commands9 name starts with word 9, so the word is tried as a value against the
            ' level-9 placeholders.
            If (nos = 0) Then
                anglebrac_checkfor_helpcmdinninethlevel_withoutspace()
            ElseIf nos >= 2 Then
                ' With two or more matches, lines appear only when word 9 ends the input;
                ' otherwise this level adds nothing.
                If UBound(cmd_typed_split) = 9 Then
                    Dim cmd21 As New OleDb.OleDbCommand(cmd13s, con)
                    cmd21.Parameters.AddWithValue("?", cmdh9)
                    dr13 = cmd21.ExecuteReader()
                    While dr13.Read()
                        If dr13.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If dr13.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else

                                cmd_help = cmd_help & vbNewLine & dr13.Item("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(dr13.Item("command"))) & dr13.Item("command_desc")
                        End If
                    End While
                    dr13.Close()
                End If
            ElseIf (nos = 1) Then
                Dim cmd14 As New OleDb.OleDbCommand(cmd13s, con)
                cmd14.Parameters.AddWithValue("?", cmdh9)
                dr13 = cmd14.ExecuteReader()
                dr13.Read()
                commands(8) = dr13.Item("command")
                ' Records the matched row so the tenth-level lookup can pin its parent chain to
                ' it.
                cmdindex(9) = dr13.Item("cmd_index")
                If (((dr13.Item("nextlevel") = True) And (UBound(cmd_typed_split) > 9))) Then
                    cmdindex(9) = dr13.Item("cmd_index")
                    leaf_stmt = dr13.Item("leaf_stmt")
                    check_help_commandintenthlevel_withoutspace(leaf_stmt)
                ElseIf Not (((dr13.Item("nextlevel") = False) And (UBound(cmd_typed_split) > 9))) Then
                    ' Reached when word 9 is the last word, or when no more words follow a row
                    ' with children; only the first case passes this test.
                    If (UBound(cmd_typed_split) = 9 AndAlso ((dr13.Item("leaf_stmt") = False) Or (cmd_typed_split(0) <> "edit"))) Then
                        If dr13.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else

                            cmd_help = cmd_help & vbNewLine & dr13.Item("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr13.Item("command"))) & dr13.Item("command_desc")
                    End If

                End If
                dr13.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Placeholder fallback for word 9. Like the level-7 version, it stops at the first placeholder
    ''' that identfier_syntax_validate accepts and may descend to level 10 from there.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinninethlevel_withoutspace()
        Dim dr10 As OleDb.OleDbDataReader
        Dim helpstr As String
        Dim cmd_iden As String

        helpstr = "<%"
        ' The chain is pinned through cmdindex(8), so only placeholders under the resolved
        ' eighth-level row can match.
        Dim cmd10 As New OleDb.OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & helpstr & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in (SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) ", con)
        dr10 = cmd10.ExecuteReader()

        While dr10.Read()
            Dim cmd, cmds9 As String
            cmd = dr10.Item("command")
            cmds9 = cmd_typed_split(9)
            If identfier_syntax_validate(cmd, cmds9) Then
                ' commands(8) gets the typed value, which keeps commands one index behind the
                ' split words.
                commands(8) = cmd_typed_split(9)
                If (((dr10.Item("nextlevel") = True) And (UBound(cmd_typed_split) > 9))) Then
                    cmdindex(9) = dr10.Item("cmd_index")
                    check_help_commandintenthlevel_withoutspace(dr10.Item("leaf_stmt"))
                End If
                If (UBound(cmd_typed_split) = 9 AndAlso ((dr10.Item("leaf_stmt") = False) Or (cmd_typed_split(0) <> "edit"))) Then
                    If dr10.Item("command") = "end_cmd" Then
                        cmd_help = cmd_help & vbNewLine & "carriage return"
                    Else

                        cmd_help = cmd_help & vbNewLine & dr10.Item("command")
                    End If
                    cmd_help = cmd_help & Space(40 - Len(dr10.Item("command"))) & dr10.Item("command_desc")
                End If
                ' A childless placeholder with more words after it adds no line, because the
                ' listing above needs word 9 to be last.
                If (((dr10.Item("nextlevel") = False) And (UBound(cmd_typed_split) > 9))) Then
                    Exit While
                End If
                Exit While
            End If
        End While
        ' The reader is closed only after any deeper calls return, because those calls run their
        ' own queries on con.
        dr10.Close()
    End Sub
End Class
