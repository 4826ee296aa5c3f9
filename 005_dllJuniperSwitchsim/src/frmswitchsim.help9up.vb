Imports System.Data.OleDb
Imports System.Math
Imports System.Runtime.InteropServices

Partial Public Class frmswitchsim
    Inherits Form

    ''' <summary>
    ''' Checks word index 9 against commands9 under the path cmdindex(1) to cmdindex(8), as the
    ''' level-seven and level-eight checks do for their words. Callers descend here only when more
    ''' words follow word 8, so index 9 exists.
    ''' </summary>
    Private Sub check_help_commandinninethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim result2 As Boolean
        Dim frstcmd_9th As String
        Dim cmd_range As String
        Dim command_10 As String
        Dim commandVar14 As String
        Dim commandVar15 As String
        Dim rec_count As Integer
        Dim space As String
        Dim reader5 As OleDbDataReader
        Dim helpstr As String
        rec_count = 0
        ' The prefix pattern is pasted into the SQL text rather than bound as a parameter. When
        ' the split comes from Help_CmdMid, quotes and brackets have already been escaped, so the
        ' word stays inside the quoted literal.
        frstcmd_9th = cmd_typed_split(9) & "%"
        command_10 = ""
        space = ""
        ' In edit mode a leaf_stmt entry takes no more words, so nothing is checked and no help is
        ' added.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            command_10 = "SELECT * From commands9 WHERE commands9.command like '" & frstcmd_9th & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "

            Dim commandvar17 As New OleDbCommand(command_10, con)
            reader5 = commandvar17.ExecuteReader()
            ' This loop only counts matches. The reader is forward-only, so the single-match case
            ' below runs the same query a second time to read the row.
            Do While (reader5.Read())
                rec_count += 1
            Loop
            reader5.Close()
            ' With no keyword match, the word is tried against placeholder rows, and this method
            ' returns without setting cmd_status.
            If (rec_count = 0) Then
                anglebrac_checkfor_helpcmdinninethlevel(cmd_typed)
                Return
            End If
            ' Two or more prefix matches leave the help unchanged, because the word is ambiguous
            ' at this level.
            If rec_count < 2 Then
                If rec_count = 1 Then
                    Dim commandvar118 As New OleDbCommand(command_10, con)
                    reader5 = commandvar118.ExecuteReader()
                    reader5.Read()

                    ' A non-terminal keyword with more words descends to word 10, carrying its own
                    ' index and leaf flag.
                    If reader5("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                        cmdindex(9) = reader5("cmd_index")
                        leaf_stmt = reader5("leaf_stmt")
                        check_help_commandintenthlevel(cmd_typed, leaf_stmt)
                    ElseIf reader5("nextlevel") = False And UBound(cmd_typed_split) = 9 Then

                        ' space is an empty string here, so only "carriage return" is added.
                        cmd_help = cmd_help & vbCrLf & "carriage return"
                        cmd_help = cmd_help & space

                    ElseIf reader5("nextlevel") = True And UBound(cmd_typed_split) = 9 Then
                        ' A non-terminal keyword as the last word hands its leaf and
                        ' same-hierarchy flags to the commands10 listing.
                        leaf_stmt = reader5("leaf_stmt")
                        Dim nextcmd_samehrchy As Boolean
                        nextcmd_samehrchy = reader5("nextcmd_same_hierarchy")
                        cmd_help = check_nextlevelhelpcommand_forninethlevel(cmd_typed, leaf_stmt, nextcmd_samehrchy)

                    ElseIf reader5("nextlevel") = False And UBound(cmd_typed_split) > 9 Then


                    End If
                    ' The reader is closed only on the single-match path, because the counting
                    ' reader was already closed.
                    reader5.Close()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Each "&lt;"-prefixed commands9 row under the current path is tested with
    ''' identfier_syntax_validate. The first row that accepts word 9 decides the outcome, and every
    ''' branch then ends the loop.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinninethlevel(ByVal cmd_typed As String)
        Dim command_10 As String
        Dim commandVar14 As String
        Dim commandVar15 As String
        Dim result2 As Boolean
        Dim nxtlevel As Boolean
        Dim reader5 As OleDbDataReader
        Dim nxtlvlcmd_incmds10 As String
        Dim pattern As String
        Dim helpstr As String
        Dim nxtcmdsamehrchy As Boolean
        helpstr = ""
        pattern = "<%"
        Dim commandVar17 As New OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & pattern & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) ", con)
        reader5 = commandVar17.ExecuteReader()
        Do While (reader5.Read())

            nxtlvlcmd_incmds10 = reader5("command")
            commandVar14 = cmd_typed_split(9)
            result2 = identfier_syntax_validate(nxtlvlcmd_incmds10, commandVar14)
            If result2 = True Then
                ' commands(i-1) holds the accepted value of word i, so word 9 goes into slot 8.
                commands(8) = cmd_typed_split(9)

                If (reader5("nextlevel") = False And UBound(cmd_typed_split) >= 10) Then
                    Exit Do

                ElseIf (reader5("nextlevel") = True And UBound(cmd_typed_split) = 9) Then
                    cmdindex(9) = reader5("cmd_index")
                    nxtlevel = reader5("leaf_stmt")
                    nxtcmdsamehrchy = reader5("nextcmd_same_hierarchy")
                    ' nxtlevel holds the row's leaf_stmt flag, not nextlevel, and is passed as the
                    ' listing's leaf_stmt argument.
                    cmd_help = check_nextlevelhelpcommand_forninethlevel(cmd_typed, nxtlevel, nxtcmdsamehrchy)
                    Exit Do

                ElseIf (reader5("nextlevel") = False And UBound(cmd_typed_split) = 9) Then
                    ' helpstr is empty, so the line reads only "carriage return".
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & helpstr
                    Exit Do

                ElseIf reader5("nextlevel") = True Then
                    cmdindex(9) = reader5("cmd_index")
                    nxtlevel = reader5("leaf_stmt")

                    check_help_commandintenthlevel(cmd_typed, nxtlevel)
                    Exit Do
                End If

            End If
        Loop
        reader5.Close()
    End Sub

    ''' <summary>
    ''' Lists the commands10 rows whose ref equals cmdindex(9). The whole table is read in command
    ''' order and filtered in the loop, with the same edit-mode and end_cmd rules as the shallower
    ''' listings.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forninethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim reader7 As OleDbDataReader
        Dim space As String
        Dim commandvar19 As New OleDbCommand("SELECT * From commands10 order by commands10.command ", con)
        Dim helpstr As String
        helpstr = ""
        space = ""
        reader7 = commandvar19.ExecuteReader()
        If (leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False) Then

            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & helpstr


        End If
        Do While (reader7.Read())

            If (reader7("ref") = cmdindex(9) And (reader7("leaf_stmt") = False Or cmd_typed_split(0) <> "edit")) Then

                If (reader7("command") = "end_cmd") Then

                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & reader7("command")
                End If

                cmd_help = cmd_help & Space(40 - Len(reader7("command"))) & reader7("command_desc")

            End If

        Loop

        reader7.Close()
        check_nextlevelhelpcommand_forninethlevel = cmd_help
    End Function

    ''' <summary>
    ''' Handles the deepest level: word index 10 against commands10 under cmdindex(1) to
    ''' cmdindex(9). No deeper table is consulted from here.
    ''' </summary>
    Private Sub check_help_commandintenthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim rec_count As Integer
        Dim command_10 As String
        Dim commandvar15 As String
        Dim commandVar2 As String
        Dim frstcmd_10th As String
        Dim reader5 As OleDbDataReader
        Dim helpstr As String
        rec_count = 0
        ' Callers reach this only when words follow word 9, so index 10 exists.
        frstcmd_10th = cmd_typed_split(10) & "%"
        command_10 = ""
        helpstr = ""
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            command_10 = "SELECT * From commands10 WHERE commands10.command like '" & frstcmd_10th & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "

            Dim commandvar116 As New OleDbCommand(command_10, con)
            reader5 = commandvar116.ExecuteReader()

            Dim endcmdstr, elevthstr As String
            Dim bol As Boolean
            Do While (reader5.Read())
                rec_count += 1
            Loop
            reader5.Close()
            ' With no keyword match, the placeholder rows are tried, and then this method returns.
            If (rec_count = 0) Then
                anglebrac_checkfor_helpcmdintenthlevel(cmd_typed)
                Return
            End If

            If rec_count < 2 Then
                ' Two or more matches add nothing. With exactly one match, the full keyword goes
                ' into commands(9), and "carriage return" is always added whatever the row's
                ' nextlevel flag, since no eleventh level is checked.
                If rec_count = 1 Then
                    Dim commandvar18 As New OleDbCommand(command_10, con)
                    reader5 = commandvar18.ExecuteReader()
                    reader5.Read()

                    commands(9) = reader5("command")
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & helpstr

                    reader5.Close()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Placeholder check for word index 10 against commands10 rows under the full path. It only
    ''' ever ends the help with "carriage return" or adds nothing.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintenthlevel(ByVal cmd_typed As String)
        Dim command_10 As String
        Dim result2 As Boolean

        Dim reader5 As OleDbDataReader
        Dim nxtlvlcmd_10 As String
        Dim commandVar15 As String
        Dim pattern As String
        Dim helpstr As String
        helpstr = ""
        pattern = "<%"
        Dim commandVar19 As New OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & pattern & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) ", con)
        reader5 = commandVar19.ExecuteReader()
        Do While (reader5.Read())
            nxtlvlcmd_10 = reader5("command")
            commandVar15 = cmd_typed_split(10)
            result2 = identfier_syntax_validate(nxtlvlcmd_10, commandVar15)
            If (result2 = True) Then
                commands(9) = cmd_typed_split(10)
                ' Two cases end without help: a terminal placeholder followed by more words, and a
                ' non-terminal placeholder as the last word, since nothing below level 10 is
                ' listed. A non-terminal placeholder with more words matches no branch, so the
                ' loop goes on to the next row.
                If (reader5("nextlevel") = False And UBound(cmd_typed_split) >= 11) OrElse (reader5("nextlevel") = True And UBound(cmd_typed_split) = 10) Then
                    Exit Do
                ElseIf (reader5("nextlevel") = False And UBound(cmd_typed_split) = 10) Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & helpstr
                    Exit Do
                End If
            End If
        Loop
        reader5.Close()
    End Sub

    ''' <summary>
    ''' Resets the help state, then escapes and splits the banner into cmd_typed_split. It walks the
    ''' levels starting from the first word after the leading one and copies the collected help into
    ''' cmd_status.
    ''' </summary>
    Private Sub Help_CmdMiddle(ByVal cmd_typed_banner As String, ByVal cmd_typed As String)
        Dim Itmcnt As Integer

        cmd_help = vbCrLf & "Possible completions:"
        cmd_response = ""
        ' All ten keyword slots, commands(0) to commands(9), are cleared so that keywords matched
        ' for an earlier input do not carry over.
        For Itmcnt = 0 To 9
            commands(Itmcnt) = ""
        Next

        ' In om mode a leading "omcmd" word is added, so word 0 is never "edit" and the edit-mode
        ' filters stay off.
        If mode = "om" Then cmd_typed_banner = "omcmd " & cmd_typed_banner
        ' Doubling single quotes keeps each word inside the quoted LIKE literals that the level
        ' checks build; "a'b" becomes "a''b".
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''")

        ' In a LIKE pattern "[" opens a character list, so "[[]" matches a literal bracket; "x[1"
        ' becomes "x[[]1".
        cmd_typed_banner = Replace(cmd_typed_banner, "[", "[[]")

        ' cmd_typed_split is shared by every level check. Word 0 is never looked up, and word i is
        ' matched against table commands i.
        cmd_typed_split = Split(cmd_typed_banner, " ")
        Dim cmd_typed_while_splitting() As String
        cmd_typed_while_splitting = Split(cmd_typed_banner, " ")
        ' In cm mode, a cmd_typed with no space goes to Help_Conf_FirstLevel, and this method
        ' returns before setting cmd_status.
        If mode = "cm" Then
            If InStr(cmd_typed, " ") = 0 Then
                Hlp_CmdMid = True
                Help_Conf_FirstLevel(cmd_typed)
                Return
            End If
        End If
        ' Index 1 is the first word looked up, so the banner must contain at least two words.
        check_help_commandinfirstlevel_withoutspace(cmd_typed_while_splitting(1))
        cmd_status = cmd_help
        ' If no level added a line, only the header remains, and "Commands Not Available" is
        ' appended.
        If cmd_status = "" + vbCrLf + "Possible completions:" Then cmd_status += vbCrLf + "Commands Not Available"

    End Sub

    ''' <summary>
    ''' Looks up the first word in commands1 by prefix, limited to the current mode and to rows
    ''' whose ref equals dev_used_ind. It then either lists completions or descends to the second
    ''' word.
    ''' </summary>
    Private Sub check_help_commandinfirstlevel_withoutspace(ByVal cmdtyped As String)
        Dim cmdtyped_split() As String
        Dim frstcmd, command_2, commandvar15, CmdVaR18 As String
        Dim reader5 As OleDbDataReader
        Dim rec_count As Integer
        cmdtyped = cmdtyped & "%"
        command_2 = "SELECT * From commands1 WHERE command like '" & cmdtyped & "' and commandmode = '" & mode & "' and ref=" & dev_used_ind
        Dim commandvar17 As New OleDbCommand(command_2, con)
        reader5 = commandvar17.ExecuteReader()


        Do While (reader5.Read())
            rec_count = rec_count + 1
        Loop
        reader5.Close()

        ' No match leaves cmd_help holding only its header, which Help_CmdMid then reports as
        ' unavailable.
        If rec_count = 0 Then Exit Sub
        ' Several matches are listed only when this is the last word (UBound 1); with more words
        ' the ambiguous prefix adds nothing. For example, "int" becomes "int%", and if two rows
        ' match, both are listed.
        If rec_count >= 2 Then

            If UBound(cmd_typed_split) = 1 Then

                Dim commandvar16 As New OleDbCommand(command_2, con)
                reader5 = commandvar16.ExecuteReader()
                Do While (reader5.Read())

                    ' In edit mode, leaf_stmt rows are left out, as in the deeper listings. Each
                    ' line is padded to column 40 in the same way.
                    If reader5("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If reader5("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & reader5("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(reader5("command"))) & reader5("command_desc")
                    End If
                Loop
                reader5.Close()
                Exit Sub
            ElseIf UBound(cmd_typed_split) > 1 Then
            End If
            Exit Sub
        End If
        If rec_count = 1 Then

            Dim cmdvarabb As New OleDbCommand(command_2, con)

            reader5 = cmdvarabb.ExecuteReader()
            reader5.Read()
            ' commands(0) receives the full stored keyword rather than the typed prefix.
            ' cmdindex(1) pins the path for every deeper query.
            commands(0) = reader5("command")

            Dim leaf_stmt As Boolean
            cmdindex(1) = reader5("cmd_index")


            ' A non-terminal keyword followed by more words descends to the second-level check
            ' with its leaf flag.
            If reader5("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                cmdindex(1) = reader5("cmd_index")
                leaf_stmt = reader5("leaf_stmt")

                check_help_commandinseclevel_withoutspace(leaf_stmt)

            ElseIf reader5("nextlevel") = False And UBound(cmd_typed_split) > 1 Then
            ElseIf UBound(cmd_typed_split) = 1 Then
                ' When it is the last word, the single match is listed as a completion whatever
                ' its nextlevel flag.
                If reader5("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then

                    If reader5("command") = "end_cmd" Then
                        cmd_help = cmd_help & vbCrLf & "carriage return"
                    Else
                        cmd_help = cmd_help & vbCrLf & reader5("command")
                    End If

                    cmd_help = cmd_help & Space(40 - Len(reader5("command"))) & reader5("command_desc")

                End If

            End If
            reader5.Close()
        End If
    End Sub

End Class
