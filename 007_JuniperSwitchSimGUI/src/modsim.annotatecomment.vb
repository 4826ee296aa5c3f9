' Handles two jobs for the switch simulator: completing help for the tenth word of a typed command
' from the commands1 to commands10 tables, and inserting an annotate comment into the working
' configuration file. The help path queries commands10 rows whose ref chains back through
' cmdindex(9) down to cmdindex(1). When no keyword matches, it falls back to angle-bracket
' placeholder rows, and it appends aligned lines to cmd_help. The annotate path starts in
' annotate_check, which validates the quoted comment and calls comment_insert. That routine picks
' a top-level or a nested inserter, each reading jconfig_tmp.jcf and writing jconfig_tmp1.jcf,
' then drops a superseded quoted line and copies the result back so both files match. Shared
' module state such as cmd_typed_split, cmdindex, commands, cmd_help, cmd_status and
' config_modified carries input and results between the routines.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Module modsim
    ''' <summary>
    ''' Fills help text for the word at index 10 of cmd_typed_split when no space follows it, so it
    ''' is still treated as a prefix. Results go to cmd_help, and commands(9) is set only when
    ''' exactly one keyword matches. The whole lookup is skipped when leaf_stmt is True and the
    ''' command starts with edit.
    ''' </summary>
    Private Sub check_help_commandintenthlevel_withoutspace(ByVal leaf_stmt As Boolean)

        Dim th_level As String
        Dim str As String
        Dim cmd As OleDbCommand
        Dim dataread As OleDbDataReader
        Dim count As Integer
        Dim res As String

        ' A typed prefix such as int becomes the LIKE pattern int%.
        th_level = cmd_typed_split(10) & "%"


        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            ' Nested IN subqueries restrict commands10 rows to children of the path already
            ' resolved in cmdindex(1) through cmdindex(9); each level's ref must be a cmd_index of
            ' the level above.
            str = "SELECT * From commands10 WHERE commands10.command like ? and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "
            cmd = New OleDbCommand(str, Connection)
            ' The typed word goes in with a trailing wildcard, so every command it prefixes is
            ' counted.
            cmd.Parameters.AddWithValue("?", th_level)
            dataread = cmd.ExecuteReader()

            ' Only the number of matches is needed here, because that count chooses between the
            ' unknown, ambiguous and unique cases below.
            Do While (dataread.Read())

                count = count + 1

            Loop
            dataread.Close()


            ' No keyword starts with the typed text, so the word may be a user value, and the
            ' placeholder rows are tried instead.
            If count = 0 Then

                anglebrac_checkfor_helpcmdintenthlevel_withoutspace()

            ElseIf count >= 2 Then


                ' Several keywords share the prefix. They are listed only when this is the last
                ' typed word, and nothing is resolved, so commands(9) is left as it was.
                If UBound(cmd_typed_split) = 10 Then

                    ' The reader is forward-only and was consumed by the count, so the same query
                    ' and parameter are executed again to read the rows.
                    cmd = New OleDbCommand(str, Connection)
                    cmd.Parameters.AddWithValue("?", th_level)
                    dataread = cmd.ExecuteReader()
                    Do While (dataread.Read())
                        If dataread("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            ' The end_cmd row stands for finishing the command and is shown as the
                            ' words carriage return on a new line.
                            If dataread("command") = "end_cmd" Then
                                cmd_help = cmd_help + VB.Chr(13) & VB.Chr(10) & "carriage return"
                            Else
                                cmd_help = cmd_help + vbCrLf & dataread("command")
                            End If
                            ' Pads the keyword to 40 characters so the descriptions line up: a
                            ' 10-character keyword such as interfaces gets 30 spaces. For end_cmd
                            ' the padding follows the 7-character stored name, not the displayed
                            ' text.
                            cmd_help = cmd_help + Space(40 - Len(dataread("command"))) & dataread("command_desc")
                        End If


                    Loop
                    dataread.Close()

                ElseIf UBound(cmd_typed_split) > 10 Then

                End If


            ElseIf count = 1 Then
                ' A single match is unambiguous, so its keyword is recorded even when more words
                ' follow; the help line is added only when this is the last word.
                cmd = New OleDbCommand(str, Connection)
                cmd.Parameters.AddWithValue("?", th_level)
                dataread = cmd.ExecuteReader()
                dataread.Read()
                If UBound(cmd_typed_split) = 10 Then
                    ' The completed keyword replaces the prefix: typing int records interfaces if
                    ' that is the only match.
                    commands(9) = dataread("command")
                    If dataread("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dataread("command") = "end_cmd" Then
                            cmd_help = cmd_help + VB.Chr(13) & VB.Chr(10) & "carriage return"
                        Else
                            cmd_help = cmd_help + vbCrLf & dataread("command")
                        End If
                        cmd_help = cmd_help + Space(40 - Len(dataread("command"))) & dataread("command_desc")
                    End If
                End If

                dataread.Close()

                If UBound(cmd_typed_split) > 10 Then

                Else

                End If

                dataread.Close()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Used when no tenth-level keyword matches the typed word. The rows whose command starts with
    ''' an angle bracket are tried in turn, and the first one whose syntax check accepts the typed
    ''' word is taken.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintenthlevel_withoutspace()
        Dim cmd As OleDbCommand
        Dim dataread As OleDbDataReader
        Dim angle_brac As String
        Dim res As String

        ' LIKE pattern for every command text that begins with an angle bracket.
        angle_brac = "<%"
        cmd = New OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & angle_brac & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) ", Connection)
        dataread = cmd.ExecuteReader()

        Do While (dataread.Read())
            res = dataread("command")

            ' identfier_syntax_validate decides whether the typed word fits the placeholder named
            ' in res.
            If identfier_syntax_validate(res, cmd_typed_split(10)) Then
                ' The typed value itself, not the placeholder name, is recorded as the tenth
                ' command word.
                commands(9) = cmd_typed_split(10)
                If UBound(cmd_typed_split) = 10 Then
                    If dataread("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dataread("command") = "end_cmd" Then
                            cmd_help = cmd_help + VB.Chr(13) & VB.Chr(10) & "carriage return"
                        Else
                            cmd_help = cmd_help + vbCrLf & dataread("command")
                        End If
                        cmd_help = cmd_help + Space(40 - Len(dataread("command"))) & dataread("command_desc")
                    End If
                End If
                If dataread("nextlevel") = False And UBound(cmd_typed_split) > 10 Then

                End If
                ' Stops at the first placeholder that accepts the value, so row order decides
                ' between placeholders that would both accept it.
                Exit Do
            End If
        Loop

        dataread.Close()
    End Sub


    ''' <summary>
    ''' Validates an annotate command and passes the target statement and the quoted comment to
    ''' comment_insert. On an error it leaves a message in cmd_status and returns early.
    ''' </summary>
    Public Sub annotate_check(ByVal cmd_comment As String)
        Dim statement_toappend As String
        Dim search_string As String
        Dim comment As String
        Dim quote_split() As String
        Dim com_seperate() As String
        Dim speacial_caseindex As Integer
        Dim temp_cmdbanner As String
        Dim banner_seperate() As String
        Dim booking_banner As String

        booking_banner = ""
        ' The last double quote must be the final character: annotate system "note" passes, but a
        ' space after the closing quote fails.
        If InStrRev(cmd_comment, """") <> Len(cmd_comment) Then
            cmd_status = "Comment should be with in double quotes"
            Exit Sub
        Else
            ' For an empty string both sides of the previous test are 0, so it is this test that
            ' reports the missing quote.
            If InStr(cmd_comment, """") = 0 Then
                cmd_status = "Please type the comment after the statement in Double quotes"
                Exit Sub
            Else
                ' Takes everything from the first double quote to the end, quotes included: for
                ' annotate system "note" the comment is "note" with its quotes.
                comment = VB.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, """") - 1))
                comment = VB.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, """") - 1))
                ' The statement is the text before the first quote, annotate system in that
                ' example once trimmed.
                statement_toappend = VB.Left(cmd_comment, Len(cmd_comment) - Len(VB.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, """") - 1))))
                statement_toappend = Trim(statement_toappend)
                search_string = statement_toappend
                ' Drops the first word, annotate, so that search_string names the statement to
                ' find, e.g. system. A one-word statement leaves search_string as that word.
                quote_split = Split(search_string)
                If UBound(quote_split) > 0 Then
                    search_string = quote_split(1)
                End If
                For speacial_caseindex = 2 To UBound(quote_split)
                    search_string = search_string & " " & quote_split(speacial_caseindex)
                Next
                ' Removes the first and last characters of the banner, e.g. [edit interfaces]
                ' becomes edit interfaces, then keeps the words after the first as the current
                ' hierarchy.
                temp_cmdbanner = VB.Left(cmd_banner, Len(cmd_banner) - 1)
                temp_cmdbanner = VB.Right(temp_cmdbanner, Len(temp_cmdbanner) - 1)
                banner_seperate = Split(temp_cmdbanner)
                If UBound(banner_seperate) > 0 Then
                    booking_banner = banner_seperate(1)
                    For speacial_caseindex = 2 To UBound(banner_seperate)
                        booking_banner = booking_banner & " " & banner_seperate(speacial_caseindex)
                    Next
                End If
                ' Builds the full path for the check. Inside a hierarchy the banner words replace
                ' the first statement word, so annotate ge-0 under interfaces becomes interfaces
                ' ge-0; at the top level the statement's own words after annotate are used.
                com_seperate = Split(statement_toappend)
                If UBound(com_seperate) > 0 Then
                    If booking_banner <> "" Then
                        statement_toappend = booking_banner
                        For speacial_caseindex = 1 To UBound(com_seperate)

                            statement_toappend = statement_toappend & " " & com_seperate(speacial_caseindex)
                        Next
                    Else
                        statement_toappend = com_seperate(1)
                        For speacial_caseindex = 2 To UBound(com_seperate)
                            statement_toappend = statement_toappend & " " & com_seperate(speacial_caseindex)
                        Next
                    End If

                End If

                ' statementpath_check receives the path in the same annotate form as a typed
                ' command.
                statement_toappend = "annotate " & statement_toappend


                If statementpath_check(statement_toappend) Then
                    com_seperate = Split(statement_toappend)
                    statement_toappend = com_seperate(1)
                    For speacial_caseindex = 2 To UBound(com_seperate)
                        statement_toappend = statement_toappend & " " & com_seperate(speacial_caseindex)
                    Next

                    ' The original banner and the unprefixed search_string are passed on, and
                    ' comment_insert works out the hierarchy from the banner itself.
                    comment_insert(cmd_banner, search_string, comment)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts the comment into the configuration text and then tidies the result. The inserters
    ''' read jconfig_tmp.jcf and write jconfig_tmp1.jcf in the application folder, so that input
    ''' must be in place before this is called.
    ''' </summary>
    Public Sub comment_insert(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        Dim b_starttmp As String
        Dim Line As String
        Dim cfg_lne As String
        Dim jconfig_tmp1 As Integer
        Dim jconfig_tmp As Integer
        ' Strips the banner's outer characters. A bare edit means the top level, which has its own
        ' inserter because there are no hierarchy words to match.
        cmd_hirarchy = VB.Left(cmd_hirarchy, Len(cmd_hirarchy) - 1)
        cmd_hirarchy = VB.Right(cmd_hirarchy, Len(cmd_hirarchy) - 1)
        b_starttmp = system_device
        b_starttmp = "Begin " + b_starttmp

        If cmd_hirarchy = "edit" Then
            procto_insert_commentatthetop(cmd_hirarchy, search_string, comment)
        Else
            procto_insert_comment(cmd_hirarchy, search_string, comment)
        End If
        jconfig_tmp1 = FreeFile()
        FileOpen(jconfig_tmp1, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)
        jconfig_tmp = FreeFile()
        FileOpen(jconfig_tmp, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        ' Of two consecutive lines that both contain a double quote, only the second is written,
        ' so an existing comment directly above the new one is replaced. A quoted line followed by
        ' an unquoted one keeps both, and the second line read is not checked as the start of a
        ' new pair.
        Do While Not EOF(jconfig_tmp1)
            Line = LineInput(jconfig_tmp1)
            If InStr(Line, """") Then
                cfg_lne = Line
                Line = LineInput(jconfig_tmp1)
                If InStr(Line, """") Then
                    PrintLine(jconfig_tmp, Line)
                Else
                    PrintLine(jconfig_tmp, cfg_lne)
                    PrintLine(jconfig_tmp, Line)
                End If
            Else
                PrintLine(jconfig_tmp, Line)
            End If
        Loop
        FileClose(jconfig_tmp1)
        FileClose(jconfig_tmp)

        ' Copies the cleaned file back so that jconfig_tmp1.jcf and jconfig_tmp.jcf end with the
        ' same content.
        jconfig_tmp1 = FreeFile()
        FileOpen(jconfig_tmp1, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        jconfig_tmp = FreeFile()
        FileOpen(jconfig_tmp, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)

        Do While Not EOF(jconfig_tmp1)

            Line = LineInput(jconfig_tmp1)
            PrintLine(jconfig_tmp, Line)
        Loop
        FileClose(jconfig_tmp1)

        FileClose(jconfig_tmp)
    End Sub


    ''' <summary>
    ''' Inserts the comment above a top-level block of the device section. Only lines of the form
    ''' Begin followed by search_string can match, and only at the first nesting level inside the
    ''' device block.
    ''' </summary>
    Private Sub procto_insert_commentatthetop(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        Dim Line As String
        Dim cfg_lne As String
        Dim jconfig_tmp1 As Integer
        Dim jconfig_tmp As Integer

        Dim booking_ln As Integer
        Dim b_starttmp As String
        Dim hier_spc As String
        Dim safe_fornext As Integer
        Dim com__sting_temp As Integer
        Dim prnt_line As String
        Dim booking_banner As String

        booking_banner = ""
        b_starttmp = system_device
        b_starttmp = "Begin " + b_starttmp
        jconfig_tmp = FreeFile()
        FileOpen(jconfig_tmp, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        jconfig_tmp1 = FreeFile()
        FileOpen(jconfig_tmp1, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        Do While Not EOF(jconfig_tmp)
            cfg_lne = LineInput(jconfig_tmp)
            ' Lines before the device's Begin line are copied unchanged; the search happens only
            ' after it.
            If cfg_lne = b_starttmp Then
                PrintLine(jconfig_tmp1, cfg_lne)
                ' Set as the failure result in advance and cleared only when the target is found,
                ' so a missing target leaves this message for the caller.
                cmd_status = "Not able to insert the comment,Please move to the correct hirarchy"
                Do While Not EOF(jconfig_tmp)
                    cfg_lne = LineInput(jconfig_tmp)
                    Line = Trim(cfg_lne)
                    ' booking_banner is always empty here and is compared only when set, so a
                    ' blank or whitespace-only line does not count as a match.
                    If Line = "Begin " & search_string Or (booking_banner <> "" And Line = booking_banner) Then
                        cmd_status = ""
                        ' InStr gives the 1-based column of the trimmed text, so the comment gets
                        ' the same indentation: with four leading spaces InStr returns 5, and four
                        ' spaces are prefixed.
                        booking_ln = InStr(cfg_lne, Line)
                        hier_spc = Space(booking_ln - 1)
                        ' The comment and the matched line go out in one print that contains a
                        ' line break, so the comment sits directly above its statement.
                        prnt_line = Space(booking_ln - 1) + comment + vbCrLf + Space(booking_ln - 1) + Line
                        config_modified = True
                        PrintLine(jconfig_tmp1, prnt_line)
                        ' After the insertion the rest of the file is copied unchanged and
                        ' scanning stops.
                        Do While Not EOF(jconfig_tmp)
                            cfg_lne = LineInput(jconfig_tmp)
                            PrintLine(jconfig_tmp1, cfg_lne)
                        Loop
                        Exit Do
                    ElseIf InStr(Line, "Begin") Then
                        safe_fornext = safe_fornext + 1
                        PrintLine(jconfig_tmp1, cfg_lne)
                        Do While True
                            cfg_lne = LineInput(jconfig_tmp)
                            If InStr(cfg_lne, "End") Then
                                safe_fornext = safe_fornext - 1
                                PrintLine(jconfig_tmp1, cfg_lne)
                                If safe_fornext = 0 Then
                                    Exit Do
                                End If

                            ElseIf InStr(cfg_lne, "Begin") Then
                                safe_fornext = safe_fornext + 1
                                PrintLine(jconfig_tmp1, cfg_lne)
                                If safe_fornext = 0 Then
                                    Exit Do
                                End If
                            Else
                                PrintLine(jconfig_tmp1, cfg_lne)
                            End If
                        Loop
                    Else
                        PrintLine(jconfig_tmp1, cfg_lne)
                    End If
                Loop
            Else
                PrintLine(jconfig_tmp1, cfg_lne)
            End If
        Loop
        FileClose(jconfig_tmp)
        FileClose(jconfig_tmp1)
    End Sub
    ''' <summary>
    ''' Inserts the comment above a statement inside the hierarchy named by the banner. It follows
    ''' Begin lines to build the path of each block, and it descends only while that path is still
    ''' part of the target hierarchy.
    ''' </summary>
    Private Sub procto_insert_comment(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        Dim Line As String
        Dim cfg_lne As String
        Dim jconfig_tmp1 As Integer
        Dim jconfig_tmp As Integer
        Dim booked_nxtlvl As Integer

        Dim token_closelevel As Integer
        Dim booking_ln As Integer
        Dim intermh_precursor As String
        Dim hier_split() As String
        Dim hier_spc As String
        Dim safe_fornext As Integer
        Dim com__sting_temp As Integer
        Dim prnt_line As String
        Dim booking_fornext As String
        Dim booking_error As Boolean
        Dim hier_split_hirarchy() As String
        Dim booking_banner As String

        booking_banner = ""
        ' Drops the first banner word: edit interfaces ge-0/0/0 becomes interfaces ge-0/0/0.
        hier_split = Split(cmd_hirarchy)
        cmd_hirarchy = hier_split(1)
        For safe_fornext = 2 To UBound(hier_split)
            cmd_hirarchy = cmd_hirarchy & " " & hier_split(safe_fornext)
        Next
        ' Leaf statements appear as name = value lines, so a two-word target such as host-name r1
        ' is also matched as host-name = r1. Words past the second are ignored.
        hier_split_hirarchy = Split(search_string)
        If UBound(hier_split_hirarchy) > 0 Then
            booking_banner = hier_split_hirarchy(0) & " = " & hier_split_hirarchy(1)
        Else
            booking_banner = hier_split_hirarchy(0)
        End If
        jconfig_tmp = FreeFile()
        FileOpen(jconfig_tmp, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        jconfig_tmp1 = FreeFile()
        FileOpen(jconfig_tmp1, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        Do While Not EOF(jconfig_tmp)
            cfg_lne = LineInput(jconfig_tmp)

            ' Hierarchy matching starts after the device's Begin line; lines before it are copied
            ' unchanged.
            If cfg_lne = "Begin " & system_device Then
                PrintLine(jconfig_tmp1, cfg_lne)
                Do While Not EOF(jconfig_tmp)
                    cfg_lne = LineInput(jconfig_tmp)
                    If InStr(cfg_lne, "Begin") Then
                        hier_split_hirarchy = Split(Trim(cfg_lne))
                        ' Builds the path of this block. With no matched parent it is the words
                        ' after Begin; otherwise it is the parent path plus those words, e.g.
                        ' interfaces, then interfaces ge-0/0/0.
                        If intermh_precursor = "" Then
                            prnt_line = hier_split_hirarchy(1)
                            For safe_fornext = 2 To UBound(hier_split_hirarchy)
                                prnt_line = prnt_line & " " & hier_split_hirarchy(safe_fornext)
                            Next

                        Else
                            prnt_line = intermh_precursor
                            For safe_fornext = 1 To UBound(hier_split_hirarchy)
                                prnt_line = prnt_line & " " & hier_split_hirarchy(safe_fornext)
                            Next

                        End If
                        ' The block is entered when its path occurs within the target hierarchy
                        ' and no skipped block is open. This is a substring test; the equality
                        ' test below ignores case.
                        If InStr(cmd_hirarchy, prnt_line) <> 0 And token_closelevel = 0 Then
                            intermh_precursor = prnt_line
                            If StrComp(cmd_hirarchy, prnt_line, CompareMethod.Text) = 0 Then
                                ' As in the top-level inserter, this message stays unless the
                                ' target statement is found inside this block.
                                cmd_status = "Not able to insert the comment,Please move to the correct hirarchy"

                                PrintLine(jconfig_tmp1, cfg_lne)
                                Do While Not EOF(jconfig_tmp)
                                    cfg_lne = LineInput(jconfig_tmp)
                                    Line = Trim(cfg_lne)
                                    If Line = "Begin " & search_string Or Line = booking_banner Then
                                        cmd_status = ""
                                        ' The same indentation rule as the top-level inserter
                                        ' applies: the comment gets the spaces that precede the
                                        ' matched text.
                                        booking_ln = InStr(cfg_lne, Line)
                                        hier_spc = Space(booking_ln - 1)
                                        prnt_line = Space(booking_ln - 1) + comment + vbCrLf + Space(booking_ln - 1) + Line
                                        config_modified = True
                                        PrintLine(jconfig_tmp1, prnt_line)


                                        Do While Not EOF(jconfig_tmp)
                                            cfg_lne = LineInput(jconfig_tmp)
                                            PrintLine(jconfig_tmp1, cfg_lne)
                                        Loop
                                        Exit Do
                                    ElseIf InStr(Line, "Begin") Then
                                        ' Nested blocks inside the target hierarchy are skipped
                                        ' whole by depth counting, so only its direct children can
                                        ' be matched.
                                        booked_nxtlvl = booked_nxtlvl + 1
                                        PrintLine(jconfig_tmp1, cfg_lne)
                                        Do While True
                                            cfg_lne = LineInput(jconfig_tmp)
                                            If InStr(cfg_lne, "End") Then
                                                booked_nxtlvl = booked_nxtlvl - 1
                                                PrintLine(jconfig_tmp1, cfg_lne)
                                                If booked_nxtlvl = 0 Then
                                                    Exit Do
                                                End If

                                            ElseIf InStr(cfg_lne, "Begin") Then
                                                booked_nxtlvl = booked_nxtlvl + 1
                                                PrintLine(jconfig_tmp1, cfg_lne)
                                                If booked_nxtlvl = 0 Then
                                                    Exit Do
                                                End If
                                            Else
                                                PrintLine(jconfig_tmp1, cfg_lne)
                                            End If
                                        Loop
                                    Else
                                        PrintLine(jconfig_tmp1, cfg_lne)
                                    End If
                                Loop
                            Else
                                PrintLine(jconfig_tmp1, cfg_lne)
                            End If
                        Else
                            ' A block outside the target path is copied and counted, so its inner
                            ' Begin lines are not taken as part of the path while the count stays
                            ' above zero.
                            PrintLine(jconfig_tmp1, cfg_lne)
                            token_closelevel = token_closelevel + 1

                        End If
                    ElseIf InStr(cfg_lne, "End") Then

                        ' Each line containing End lowers the counter, and a path match is
                        ' possible again only when it is back at zero.
                        token_closelevel = token_closelevel - 1
                        PrintLine(jconfig_tmp1, cfg_lne)
                    Else
                        PrintLine(jconfig_tmp1, cfg_lne)
                    End If
                Loop
            Else
                PrintLine(jconfig_tmp1, cfg_lne)
            End If
        Loop
        ' When no block path equals the target, cmd_status is not set here and the output is an
        ' unchanged copy of the input.
        FileClose(jconfig_tmp)
        FileClose(jconfig_tmp1)
    End Sub
End Module
