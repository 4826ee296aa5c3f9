' Gives command-line help for the eleventh typed word of the switch simulator and carries out the
' "annotate" command, which places a quoted comment above a statement in the working configuration
' file. Help lookups query table commands10, restricted through nested sub-selects to the path
' already fixed in cmdindex(1..9). When no command name starts with the typed word, the lookup
' falls back to placeholder rows such as "<name>". Matching rows are appended to cmd_help, and the
' accepted word is stored in commands(9). An annotation is parsed and checked by annotate_check,
' then written by comment_insert, which rewrites jconfig_tmp.jcf into jconfig_tmp1.jcf, removes an
' older comment directly above the new one, and copies the result back so both files match.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the eleventh typed word (cmd_typed_split(10)) among level-ten commands. Ambiguous
    ''' matches are listed in cmd_help, and a single match is listed and recorded in commands(9).
    ''' cmdindex(1) to cmdindex(9) must already hold the indexes chosen for the earlier words.
    ''' </summary>
    Private Sub check_help_commandintenthlevel_withoutspace(leaf_stmt As Boolean)
        Dim search_pattern, sqlquery As String
        Dim reader As OleDbDataReader
        Dim count As Integer

        ' The typed word becomes a prefix pattern, so "ho" gives "ho%" and matches every command
        ' name beginning with "ho".
        search_pattern = cmd_typed_split(10) + "%"

        ' Statements flagged as leaves are not offered while the first word is "edit", so a leaf
        ' request in edit mode returns with no output.
        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then
            Exit Sub
        End If

        ' Each IN level keeps only rows whose ref points at the index chosen one level up, so the
        ' chain narrows commands10 to the children of the exact path cmdindex(1)..cmdindex(9). The
        ' typed word is passed as a parameter, while the index values are inserted as literals.
        sqlquery = ("SELECT * From commands10 WHERE commands10.command like ? and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" + CStr(cmdindex(9)) + "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" + CStr(cmdindex(8)) + "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" + CStr(cmdindex(5)) + "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" + CStr(cmdindex(4)) + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "'))))))))) ")
        Dim command As New OleDbCommand(sqlquery, con)
        command.Parameters.AddWithValue("?", search_pattern)
        ' This first pass only counts the matches, because the reader gives no row count. The same
        ' query is run again below when the rows themselves are needed.
        reader = command.ExecuteReader
        While reader.Read
            count = count + 1
        End While
        reader.Close()

        ' Zero prefix matches means the word may be a user-supplied value, so it is tested against
        ' the placeholder rows instead.
        If count = 0 Then
            anglebrac_checkfor_helpcmdintenthlevel_withoutspace()
        ElseIf count >= 2 Then
            ' Help is listed only when the eleventh word is the last one typed. When more words
            ' follow, an ambiguous match leaves cmd_help unchanged.
            If UBound(cmd_typed_split) = 10 Then
                Dim command1 As New OleDbCommand(sqlquery, con)
                command1.Parameters.AddWithValue("?", search_pattern)
                reader = command1.ExecuteReader

                While reader.Read
                    ' A row is skipped only when it is a leaf statement and the command starts
                    ' with "edit". Every other combination is listed.
                    If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If reader("command") = "end_cmd" Then
                            cmd_help = cmd_help + vbNewLine + "carriage return"
                        Else
                            cmd_help = cmd_help + vbNewLine & reader("command")
                        End If
                        ' The description starts at column 40 of the help line. For example, a
                        ' 9-character name is followed by 31 spaces.
                        cmd_help = cmd_help + Space(40 - Len(reader("command"))) & reader("command_desc")
                    End If
                End While

                reader.Close()
            Else
                Dim tempvar = UBound(cmd_typed_split)
            End If
        Else
            If count = 1 Then
                Dim command1 As New OleDbCommand(sqlquery, con)
                command1.Parameters.AddWithValue("?", search_pattern)
                reader = command1.ExecuteReader
                reader.Read()
                ' With exactly one match, commands(9) takes the stored command name, not the typed
                ' prefix, and it is set only when this is the last typed word.
                If UBound(cmd_typed_split) = 10 Then
                    commands(9) = reader("command")
                    If reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If reader("command") = "end_cmd" Then
                            cmd_help = cmd_help + vbNewLine + "carriage return"
                        Else
                            cmd_help = cmd_help + vbNewLine & reader("command")
                        End If
                        cmd_help = cmd_help + Space(40 - Len(reader("command"))) & reader("command_desc")
                    End If
                End If
                reader.Close()

                Dim tempvar = UBound(cmd_typed_split)
                reader.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fallback when no command name starts with the typed word. Each level-ten placeholder under
    ''' the same path is tested with identfier_syntax_validate against the typed word, and the first
    ''' placeholder that accepts it wins.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintenthlevel_withoutspace()
        Dim reader As OleDbDataReader
        Dim cmpstr, chkstr As String
        ' The literal pattern "<%" selects only rows whose command text begins with "<".
        Dim search_pattern As String = "<%"
        Dim sqlquery = "SELECT * From commands10 WHERE commands10.command like '" + search_pattern + "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" + CStr(cmdindex(9)) + "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" + CStr(cmdindex(8)) + "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" + CStr(cmdindex(5)) + "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" + CStr(cmdindex(4)) + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "'))))))))) "
        Dim command As New OleDbCommand(sqlquery, con)
        reader = command.ExecuteReader

        While reader.Read
            cmpstr = (reader("command"))
            chkstr = cmd_typed_split(10)
            If identfier_syntax_validate(cmpstr, chkstr) = True Then
                ' The typed value, not the placeholder text, is stored as the tenth command
                ' element.
                commands(9) = cmd_typed_split(10)
                If (UBound(cmd_typed_split)) = 10 Then
                    If (reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                        If reader("command") = "end_cmd" Then
                            cmd_help = cmd_help + vbNewLine + "carriage return"
                        Else
                            cmd_help = cmd_help + vbNewLine & reader("command")
                        End If
                        cmd_help = cmd_help + Space(40 - Len(reader("command"))) & reader("command_desc")
                    End If

                End If
                ' Both branches leave the loop, so at most one placeholder is ever applied, and
                ' any remaining rows are not checked.
                If (reader("nextlevel") = False And (UBound(cmd_typed_split)) > 10) Then
                Else
                    Exit While
                End If
                Exit While
            End If
        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Handles input shaped like annotate &lt;statement&gt; "text". It checks the quoting, builds
    ''' the statement path relative to the current banner, and passes the comment to comment_insert
    ''' only if statementpath_check accepts the path.
    ''' </summary>
    Sub annotate_check(cmd_comment As String)
        Dim cmd_check, search_string, comment_section, cmd_compare, banner_hirarchy As String
        Dim cmd_slice(), cmd_split(), bann_split() As String
        Dim i As Integer
        banner_hirarchy = ""

        ' The last character must be a double quote. For example, annotate host-name "x" passes,
        ' while annotate host-name "x" y fails.
        If InStrRev(cmd_comment, Chr(34)) <> Len(cmd_comment) Then
            cmd_status = "Comment should be with in double quotes"
            Exit Sub
        End If

        ' Reached without any quote only for empty input, because non-empty text with no quote
        ' already failed the previous test.
        If InStr(cmd_comment, Chr(34)) = 0 Then
            cmd_status = "Please type the comment after the statement in Double quotes"
            Exit Sub
        End If

        ' Keeps everything from the first quote to the end, quotes included. For annotate
        ' host-name "note", this gives "note" with its quotes.
        comment_section = Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, Chr(34)) - 1))
        comment_section = Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, Chr(34)) - 1))

        ' Takes the text before the first quote, so the same example gives annotate host-name once
        ' trimmed.
        cmd_check = Microsoft.VisualBasic.Left(cmd_comment, (Len(cmd_comment) - Len(Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, Chr(34)) - 1)))))
        cmd_check = Trim(cmd_check)

        search_string = cmd_check
        ' search_string drops the first word ("annotate") and keeps the rest, for example
        ' host-name. With a single word, it stays that word.
        cmd_split = Split(search_string)
        If UBound(cmd_split) > 0 Then  ' if command has more individual string then it will be greater than one
            search_string = cmd_split(1)
        End If

        For i = 2 To UBound(cmd_split)
            search_string = search_string + " " + cmd_split(i)
        Next

        ' The banner loses its first and last characters and its leading word. For example, [edit
        ' system services] yields banner_hirarchy "system services", and [edit] yields an empty
        ' string.
        cmd_compare = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
        bann_split = Split(Microsoft.VisualBasic.Right(cmd_compare, Len(cmd_compare) - 1))

        If UBound(bann_split) > 0 Then  ' if command has more individual string then it will be greater than one
            banner_hirarchy = bann_split(1)
            For i = 2 To UBound(bann_split)
                banner_hirarchy = banner_hirarchy + " " + bann_split(i)
            Next
        End If

        ' Prefixes the typed statement with the banner path. Under [edit system], annotate
        ' host-name becomes system host-name before "annotate" is put back in front.
        cmd_split = Split(cmd_check)
        If UBound(cmd_split) > 0 Then  ' if command has more individual string then it will be greater than one
            If banner_hirarchy <> "" Then
                cmd_check = banner_hirarchy
                For i = 1 To UBound(cmd_split)
                    cmd_check = cmd_check + " " + cmd_split(i)
                Next
            Else
                cmd_check = cmd_split(1)
                For i = 2 To UBound(cmd_split)
                    cmd_check = cmd_check + " " + cmd_split(i)
                Next
            End If
        End If

        cmd_check = "annotate" + " " + cmd_check

        ' The file is changed only when statementpath_check accepts the full path. The comment is
        ' then placed using the raw banner and the statement words.
        If statementpath_check(cmd_check) = True Then
            cmd_slice = Split(cmd_check)
            cmd_check = cmd_slice(1)
            For i = 2 To UBound(cmd_slice)
                cmd_check = cmd_check + " " + cmd_slice(i)
            Next
            comment_insert(cmd_banner, search_string, comment_section)
        End If

    End Sub

    ''' <summary>
    ''' cmd_hirarchy arrives as the bracketed banner. Both branches fill jconfig_tmp1.jcf from
    ''' jconfig_tmp.jcf, and the passes below produce the final text.
    ''' </summary>
    Sub comment_insert(cmd_hirarchy As String, search_string As String, comment As String)
        Dim Line, Line1, cmp_str As String
        Dim FileIn, FileOut As Integer


        ' Strips the surrounding bracket characters, for example [edit system] becomes edit
        ' system.
        cmd_hirarchy = Microsoft.VisualBasic.Left(cmd_hirarchy, Len(cmd_hirarchy) - 1)
        cmd_hirarchy = Microsoft.VisualBasic.Right(cmd_hirarchy, Len(cmd_hirarchy) - 1)
        cmp_str = system_device
        cmp_str = "Begin " + cmp_str

        ' At the top of the hierarchy, the target is searched directly under the device block.
        ' Otherwise, the nested block named by the banner is located first.
        If cmd_hirarchy = "edit" Then
            procto_insert_commentatthetop(cmd_hirarchy, search_string, comment)
            GoTo end_proc
        Else
            procto_insert_comment(cmd_hirarchy, search_string, comment)
        End If

        'Start processing here
end_proc:
        ' Copies tmp1 back to tmp. When a quoted line is directly followed by another quoted line,
        ' only the second one is kept, so an older comment above the statement gives way to the
        ' newly inserted one.
        FileIn = FreeFile()
        FileOpen(FileIn, gstrpath + "\" + "jconfig_tmp" + "1" + ".jcf", OpenMode.Input)
        FileOut = FreeFile()
        FileOpen(FileOut, gstrpath + "\" + "jconfig_tmp" + ".jcf", OpenMode.Output)

        Do While Not EOF(FileIn)
            Line = LineInput(FileIn)
            If InStr(Line, Chr(34)) <> 0 Then
                Line1 = Line
                Line = LineInput(FileIn)
                If InStr(Line, Chr(34)) <> 0 Then
                    PrintLine(FileOut, Line)
                Else
                    PrintLine(FileOut, Line1)
                    PrintLine(FileOut, Line)
                End If
            Else
                PrintLine(FileOut, Line)
            End If
        Loop
        FileClose(FileIn)
        FileClose(FileOut)

        ' Makes jconfig_tmp1.jcf an identical copy of the cleaned jconfig_tmp.jcf, so both files
        ' hold the same result.
        FileIn = FreeFile()
        FileOpen(FileIn, gstrpath + "\" + "jconfig_tmp" + ".jcf", OpenMode.Input)
        FileOut = FreeFile()
        FileOpen(FileOut, gstrpath + "\" + "jconfig_tmp" + "1" + ".jcf", OpenMode.Output)
        Do While Not EOF(FileIn)
            Line = LineInput(FileIn)
            PrintLine(FileOut, Line)
        Loop
        FileClose(FileIn)
        FileClose(FileOut)

    End Sub
    ''' <summary>
    ''' Copies jconfig_tmp.jcf to jconfig_tmp1.jcf and inserts the comment above the first direct
    ''' child of the device block whose trimmed line is "Begin " followed by search_string. On
    ''' insertion it sets config_modified.
    ''' </summary>
    Private Sub procto_insert_commentatthetop(cmd_hirarchy As String, search_string As String, comment As String)
        Dim Line, trim_line, beginstr, endstr, result, dev_hirarchy As String
        Dim n, pos, FileIn, FileOut As Integer
        Dim banner_search As String
        banner_search = ""
        dev_hirarchy = system_device
        dev_hirarchy = "Begin " + dev_hirarchy


        FileIn = FreeFile()
        FileOpen(FileIn, gstrpath + "\" + "jconfig_tmp" + ".jcf", OpenMode.Input)
        FileOut = FreeFile()
        FileOpen(FileOut, gstrpath + "\" + "jconfig_tmp" + "1" + ".jcf", OpenMode.Output)

        Do While Not EOF(FileIn)
            Line = LineInput(FileIn)

            ' Searching starts only after the line "Begin " plus system_device. Lines before it
            ' are copied unchanged.
            If Line = dev_hirarchy Then
                PrintLine(FileOut, Line)
                ' The error message is set in advance and cleared only if the target is found. A
                ' missing target therefore leaves it as the result.
                cmd_status = "Not able to insert the comment,Please move to the correct hirarchy"
skip_read:
                Do While Not EOF(FileIn)
                    Line = LineInput(FileIn)
                    trim_line = Trim(Line)
                    If trim_line = "Begin" + " " + search_string Or (banner_search <> "" And trim_line = banner_search) Then
                        cmd_status = ""
                        pos = InStr(Line, trim_line)
                        Line = Space(pos - 1)
                        ' The comment is indented like the target line. For the target line "
                        ' Begin services", pos is 5, so four spaces precede both the comment and
                        ' "Begin services".
                        result = Space(pos - 1) + comment + vbNewLine + Space(pos - 1) + trim_line
                        config_modified = True

                        PrintLine(FileOut, result)
                        Do While Not EOF(FileIn)
                            Line = LineInput(FileIn)
                            PrintLine(FileOut, Line)
                        Loop
                        Exit Do
                    ElseIf InStr(trim_line, "Begin") <> 0 Then
                        n = n + 1
                        PrintLine(FileOut, Line)
brace_before_write:
                        Line = LineInput(FileIn)
                        ' These tests match the text anywhere in the line, not only as a leading
                        ' keyword.
                        If InStr(Line, "End") <> 0 Then
                            n = n - 1
                            PrintLine(FileOut, Line)
                            If n = 0 Then
                                GoTo skip_read
                            Else
                                GoTo brace_before_write
                            End If
                        ElseIf InStr(Line, "Begin") <> 0 Then
                            n = n + 1
                            PrintLine(FileOut, Line)
                            If n = 0 Then
                                GoTo skip_read
                            Else
                                GoTo brace_before_write
                            End If
                        End If
                        PrintLine(FileOut, Line)
                        GoTo brace_before_write

                    End If

                    ' Lines that are neither the target nor the start of a block, such as leaf
                    ' statements, are copied unchanged.
                    PrintLine(FileOut, Line)

                Loop

            Else
                PrintLine(FileOut, Line)
            End If
        Loop


        FileClose(FileIn)
        FileClose(FileOut)
    End Sub

    ''' <summary>
    ''' Walks the block tree under the device line to reach the block matching the banner path.
    ''' Inside that block it inserts the comment above the statement named by search_string, whether
    ''' that statement is a sub-block or a "name = value" line.
    ''' </summary>
    Private Sub procto_insert_comment(cmd_hirarchy As String, search_string As String, comment As String)
        Dim Line, trim_line, beginstr, endstr, result, dev_hirarchy As String
        Dim n, pos, FileIn, FileOut As Integer
        Dim temp As Boolean
        Dim i As Integer
        Dim cmd_split(), cmp_str, add_banner, banner_hirarchy, banner_hstr As String
        Dim banner_split() As String
        Dim banner_Line As Boolean
        Dim bannerline, bannerstr, bannertrim, bannercomp_string As String
        Dim search_split() As String
        Dim banner_search As String

        banner_Line = False
        dev_hirarchy = system_device
        dev_hirarchy = "Begin " + dev_hirarchy
        banner_hstr = ""
        banner_hirarchy = ""
        banner_search = ""
        bannerline = ""
        bannercomp_string = ""

        ' Drops the leading "edit", so edit system services becomes system services.
        cmd_split = Split(cmd_hirarchy)
        cmd_hirarchy = cmd_split(1)
        For i = 2 To UBound(cmd_split)
            cmd_hirarchy = cmd_hirarchy + " " + cmd_split(i)
        Next

        ' A statement with a value, such as host-name sw1, is also searched as host-name = sw1. A
        ' single word is searched as itself.
        search_split = Split(search_string)
        If UBound(search_split) > 0 Then
            banner_search = search_split(0) + " " + "=" + " " + search_split(1)
        Else
            banner_search = search_split(0)
        End If


        FileIn = FreeFile()
        FileOpen(FileIn, gstrpath + "\" + "jconfig_tmp" + ".jcf", OpenMode.Input)
        FileOut = FreeFile()
        FileOpen(FileOut, gstrpath + "\" + "jconfig_tmp" + "1" + ".jcf", OpenMode.Output)


        Do While Not EOF(FileIn)
            Line = LineInput(FileIn)
            If Line = dev_hirarchy Then
                PrintLine(FileOut, Line)

begin_chk:
                Do While Not EOF(FileIn)
                    Line = LineInput(FileIn)
                    If InStr(Line, "Begin") <> 0 Then
                        ' banner_hstr extends the last partly matched path with this line's words
                        ' after "Begin". For example, with bannerline "system", the line Begin
                        ' services gives "system services".
                        banner_split = Split(Trim(Line))
                        If bannerline = "" Then
                            banner_hstr = banner_split(1)
                            For i = 2 To UBound(banner_split)
                                banner_hstr = banner_hstr + " " + banner_split(i)
                            Next
                        Else
                            banner_hstr = bannerline
                            For i = 1 To UBound(banner_split)
                                banner_hstr = banner_hstr + " " + banner_split(i)
                            Next
                        End If

                        ' pos counts how deep the scan is inside blocks off the wanted path. Only
                        ' blocks met while pos is 0 can extend the match, so a same-named block
                        ' elsewhere is not mistaken for the target.
                        If InStr(cmd_hirarchy, banner_hstr) <> 0 And pos = 0 Then
                            bannerline = banner_hstr
                            ' An exact, case-insensitive match marks the current hierarchy block.
                            ' A partial match is only printed, and the descent continues.
                            If StrComp(cmd_hirarchy, banner_hstr, CompareMethod.Text) = 0 Then
                                cmd_status = "Not able to insert the comment,Please move to the correct hirarchy"
                                PrintLine(FileOut, Line)
skip_read:
                                Do While Not EOF(FileIn)
                                    Line = LineInput(FileIn)
                                    trim_line = Trim(Line)
                                    ' The target is either a sub-block line ("Begin " plus
                                    ' search_string) or a leaf line in banner_search form.
                                    If trim_line = "Begin" + " " + search_string Or trim_line = banner_search Then
                                        cmd_status = ""
                                        pos = InStr(Line, trim_line)
                                        Line = Space(pos - 1)
                                        ' The same indentation rule as the top-level insert
                                        ' applies, with the comment placed on its own line
                                        ' directly above the target.
                                        result = Space(pos - 1) + comment + vbNewLine + Space(pos - 1) + trim_line

                                        PrintLine(FileOut, result)
                                        Do While Not EOF(FileIn)
                                            Line = LineInput(FileIn)
                                            PrintLine(FileOut, Line)
                                        Loop
                                        Exit Do
                                    ElseIf InStr(trim_line, "Begin") <> 0 Then
                                        n = n + 1
                                        PrintLine(FileOut, Line)
brace_before_write:
                                        Line = LineInput(FileIn)
                                        If InStr(Line, "End") <> 0 Then
                                            n = n - 1
                                            PrintLine(FileOut, Line)
                                            If n = 0 Then
                                                GoTo skip_read
                                            Else
                                                GoTo brace_before_write
                                            End If
                                        ElseIf InStr(Line, "Begin") <> 0 Then
                                            n = n + 1
                                            PrintLine(FileOut, Line)
                                            If n = 0 Then
                                                GoTo skip_read
                                            Else
                                                GoTo brace_before_write
                                            End If
                                        End If
                                        PrintLine(FileOut, Line)
                                        GoTo brace_before_write

                                    End If

                                    PrintLine(FileOut, Line)

                                Loop
                            Else
                                PrintLine(FileOut, Line)
                            End If
                        Else
                            ' A block outside the wanted path raises pos, and its matching "End"
                            ' line lowers pos again below.
                            PrintLine(FileOut, Line)
                            pos = pos + 1
                        End If

                    ElseIf InStr(Line, "End") <> 0 Then
                        pos = pos - 1
                        PrintLine(FileOut, Line)
                    Else
                        PrintLine(FileOut, Line)
                    End If
                Loop
            Else
                PrintLine(FileOut, Line)
            End If
        Loop
        FileClose(FileIn)
        FileClose(FileOut)


    End Sub


End Class
