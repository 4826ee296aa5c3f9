' Simulates editing and showing a nested configuration on the form. config_modify rewrites one
' variable inside a Begin/End block of jconfig_tmp.jcf, and show_search_rvble reads one back.
' show_check renders the statements in config_stmt.txt as brace-indented text, ChkForHieriarchy
' splits the commands array into a path and a statement for AddStatement, and show_cmd sends fixed
' show commands to their output routines. Both file walkers start at the line "Begin " +
' system_device and match Begin paths against a space-separated search path, counting depth inside
' blocks that are off the path. Results mostly travel through shared fields such as cmd_status,
' cmds_show, configured and config_modified; only show_search_rvble returns its result.
Partial Public Class frmswitchsim
    Inherits Form

    ''' <summary>
    ''' Sets router_vble_value on each non-empty name in router_vbles, inside the block whose Begin
    ''' path equals search_string, with one file pass per name. An existing "name = value" line in
    ''' that block is replaced in place; otherwise a new line is inserted before the first nested
    ''' Begin or the block's End. Matched Begin lines and replaced lines are appended to cmds_show,
    ''' so that array must already be allocated.
    ''' </summary>
    Private Sub config_modify(ByVal router_vbles() As String, ByVal search_string As String, Optional ByVal router_vble_value As String = "")
        Dim opt_line_counter As Integer

        Dim line_read, line_write As String

        Dim search_substrings() As String

        Dim line_string_arr() As String

        Dim config_stmt As String
        Dim reconstr_line_string, prefix_string As String
        Dim byte_counter As Integer
        Dim switch_end_pos As Integer
        Dim total_vbles As Integer

        Dim change_string_arr() As String
        Dim file_temp, file_temp1 As Integer

        opt_line_counter = 0
        ' The loop runs from 0 to UBound, so every element is visited, and empty names are skipped
        ' inside it.
        total_vbles = UBound(router_vbles)

        reconstr_line_string = ""

        ' A value holding the token SPACE becomes a bracketed list: "aSPACEb" turns into "[a b]".
        If InStr(router_vble_value, "SPACE") Then
            router_vble_value = Replace(router_vble_value, "SPACE", " ")
            router_vble_value = "[" + router_vble_value + "]"
        End If

        ' With an empty search path, splitting a single blank still gives search_substrings two
        ' empty elements. InStr on the empty search_string then returns 0, so no block matches and
        ' each pass copies the file unchanged.
        If search_string <> "" Then
            search_substrings = Split(search_string, " ")
        Else
            search_string = " "
            search_substrings = Split(search_string, " ")
            search_string = ""
        End If

        ' Lines before this exact top line are copied verbatim; once it is found, the inner loop
        ' reads the rest of the file.
        config_stmt = system_device
        config_stmt = "Begin " + config_stmt

        For line_subble_counter = 0 To total_vbles


            If router_vbles(line_subble_counter) <> "" Then
                reconstr_line_string = ""
                ' opt_line_counter is the depth inside Begin blocks that are off the search path;
                ' a Begin line is compared with the path only while it is zero.
                opt_line_counter = 0
                file_temp = FreeFile()
                FileOpen(file_temp, gstrpath + "\jconfig_tmp.jcf", OpenMode.Input)

                file_temp1 = FreeFile()
                FileOpen(file_temp1, gstrpath + "\jconfig_tmp1.jcf", OpenMode.Output)

                Do While Not EOF(file_temp)

                    line_read = LineInput(file_temp)

                    If line_read = config_stmt Then

                        PrintLine(file_temp1, line_read)

                        Do While Not EOF(file_temp)
                            line_read = LineInput(file_temp)

                            ' Any line containing Begin anywhere in its text opens a block, and
                            ' its words after Begin extend the path built so far.
                            If InStr(line_read, "Begin") <> 0 Then
                                line_string_arr = Split(Trim(line_read), " ")

                                ' For the first matched block the path starts fresh from the words
                                ' after Begin; below a matched block those words are appended to
                                ' reconstr_line_string, so reconstr "a" and the line "Begin b"
                                ' give "a b".
                                If reconstr_line_string = "" Then
                                    prefix_string = line_string_arr(1)

                                    For k = 2 To UBound(line_string_arr)
                                        prefix_string = prefix_string + " " + line_string_arr(k)
                                    Next
                                Else
                                    prefix_string = reconstr_line_string

                                    For k = 1 To UBound(line_string_arr)
                                        prefix_string = prefix_string + " " + line_string_arr(k)
                                    Next
                                End If

                                change_string_arr = Split(prefix_string, " ")

                                ' The candidate path must occur inside search_string
                                ' (case-sensitive), and its last word must equal the search word
                                ' at the same position. The path "a b" occurs in the search "a bc"
                                ' but fails the word test, because "bc" differs from "b".
                                If InStr(search_string, prefix_string) <> 0 And opt_line_counter = 0 Then

                                    If search_substrings(UBound(change_string_arr)) = change_string_arr(UBound(change_string_arr)) Then
                                        reconstr_line_string = prefix_string

                                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                        cmds_show(UBound(cmds_show)) = line_read

                                        ' StrComp with CompareMethod.Text ignores case, so the
                                        ' full-path test is case-insensitive even though the InStr
                                        ' test above is not; only a full match leads into the scan
                                        ' of the block body.
                                        If StrComp(search_string, prefix_string, CompareMethod.Text) = 0 Then

                                            PrintLine(file_temp1, line_read)

                                            Do
                                                line_read = LineInput(file_temp)
                                                ' Body lines are those with neither Begin nor End;
                                                ' the name is the trimmed text before the first "=",
                                                ' and switch_end_pos is the column where it starts.
                                                If InStr(line_read, "Begin") = 0 And InStr(line_read, "End") = 0 Then
                                                    line_string_arr = Split(line_read, "=")
                                                    line_string_arr(0) = Trim(line_string_arr(0))
                                                    switch_end_pos = InStr(line_read, line_string_arr(0))

                                                    If line_string_arr(0) = router_vbles(line_subble_counter) Then

                                                        ' The replacement keeps the original indentation: a
                                                        ' name starting at column 5 gets four leading
                                                        ' spaces. configured and config_modified are set
                                                        ' only on this replace path.
                                                        line_read = Space(switch_end_pos - 1) + line_string_arr(0) + " = " + router_vble_value

                                                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                                        cmds_show(UBound(cmds_show)) = line_read

                                                        configured = True
                                                        config_modified = True

                                                        PrintLine(file_temp1, line_read)

                                                        ' After the replacement the rest of the file is
                                                        ' copied unchanged and control jumps to last_line,
                                                        ' where the inner loop sees EOF and the pass ends.
                                                        Do While Not EOF(file_temp)
                                                            line_read = LineInput(file_temp)
                                                            PrintLine(file_temp1, line_read)
                                                        Loop
                                                        GoTo last_line
                                                    Else
                                                        PrintLine(file_temp1, line_read)
                                                    End If
                                                Else
                                                    Exit Do
                                                End If
                                            Loop

                                            ' No line with the name came before a Begin or End.
                                            ' The new line is indented to the column of a nested
                                            ' Begin, or five columns past an End: an End with two
                                            ' leading spaces (InStr 3) gives byte_counter 8 and
                                            ' seven spaces.
                                            If InStr(line_read, "Begin") <> 0 Then
                                                byte_counter = InStr(line_read, "Begin")
                                            ElseIf InStr(line_read, "End") <> 0 Then
                                                byte_counter = InStr(line_read, "End")
                                                byte_counter = byte_counter + 5
                                            End If

                                            ' The new line goes before the Begin or End that
                                            ' stopped the scan, and then that line and the rest of
                                            ' the file are copied.
                                            line_write = Space(byte_counter - 1) + router_vbles(line_subble_counter) + " = " + router_vble_value
                                            PrintLine(file_temp1, line_write)
                                            PrintLine(file_temp1, line_read)

                                            Do While Not EOF(file_temp)
                                                line_read = LineInput(file_temp)
                                                PrintLine(file_temp1, line_read)
                                            Loop

                                        Else

                                            ' Only a prefix of the search path matched, so the
                                            ' Begin line is copied, and reconstr_line_string now
                                            ' holds the path used by the next nested Begin.
                                            PrintLine(file_temp1, line_read)
                                        End If
                                    Else
                                        ' A Begin off the search path raises opt_line_counter, so
                                        ' Begin lines nested inside it are not matched until its
                                        ' End lowers the counter again.
                                        PrintLine(file_temp1, line_read)
                                        opt_line_counter = opt_line_counter + 1
                                    End If
                                Else
                                    PrintLine(file_temp1, line_read)
                                    opt_line_counter = opt_line_counter + 1
                                End If

                            ElseIf InStr(line_read, "End") <> 0 Then
                                ' Any line containing End closes one block. Leaving a matched
                                ' block takes the counter from zero to -1, after which no later
                                ' Begin matches.
                                opt_line_counter = opt_line_counter - 1
                                PrintLine(file_temp1, line_read)
                            Else
                                PrintLine(file_temp1, line_read)
                            End If
last_line:
                        Loop

                    Else
                        PrintLine(file_temp1, line_read)
                    End If

                Loop
                FileClose(file_temp)
                FileClose(file_temp1)
                FileCopy(gstrpath + "\jconfig_tmp1.jcf", gstrpath + "\jconfig_tmp.jcf")
            End If
        Next

        ' Each pass reads jconfig_tmp.jcf, rewrites jconfig_tmp1.jcf from it and copies that back,
        ' so the next pass sees the change. This final copy moves the result back into
        ' jconfig_tmp.jcf, the file that show_search_rvble reads.
        file_temp = FreeFile()
        ' Output mode empties jconfig_tmp.jcf before the copy. If every name is empty, no pass
        ' runs and this copies whatever jconfig_tmp1.jcf already holds.
        FileOpen(file_temp, gstrpath + "\jconfig_tmp.jcf", OpenMode.Output)
        file_temp1 = FreeFile()
        FileOpen(file_temp1, gstrpath + "\jconfig_tmp1.jcf", OpenMode.Input)

        Do While Not EOF(file_temp1)
            line_read = LineInput(file_temp1)
            PrintLine(file_temp, line_read)
        Loop

        FileClose(file_temp)
        FileClose(file_temp1)
    End Sub

    ''' <summary>
    ''' Builds a hierarchy path and a statement from the words in commands up to index intCmdsLevel
    ''' and passes them to AddStatement; leaf statements are ignored. The shared field
    ''' intHierMinInd, where zero means unset, remembers the level at which a next-level sequence
    ''' began, so a later call can fold the words from that level onward into one statement.
    ''' </summary>
    Public Sub ChkForHieriarchy(ByVal blnNxtLvl As Boolean, _
             ByVal blnLeafStmt As Boolean, ByVal intCmdsLevel As Integer)
        Dim BegHirearchy As String
        Dim i As Integer
        Dim strstmt As String
        If blnLeafStmt = False Then
            If blnNxtLvl = True Then
                ' Only the first next-level call records its level; later calls keep that level
                ' until a statement is emitted.
                If intHierMinInd = 0 Then
                    intHierMinInd = intCmdsLevel
                End If
            Else
                ' With commands {"a","b","c","d"}, intHierMinInd 2 and intCmdsLevel 3, the path is
                ' "a b" and the statement "c d"; with no recorded level the same call gives "a b
                ' c" and "d".
                If intHierMinInd <> 0 Then
                    BegHirearchy = commands(0)
                    For i = 1 To intHierMinInd - 1
                        BegHirearchy = BegHirearchy & " " & commands(i)
                    Next
                    strstmt = commands(intHierMinInd)
                    For i = intHierMinInd + 1 To intCmdsLevel
                        strstmt = strstmt & " " & commands(i)
                    Next
                    ' Resetting to zero lets the next sequence record its own starting level.
                    intHierMinInd = 0
                Else
                    BegHirearchy = commands(0)
                    For i = 1 To intCmdsLevel - 1
                        BegHirearchy = BegHirearchy & " " & commands(i)
                    Next
                    strstmt = commands(intCmdsLevel)
                End If
                AddStatement(BegHirearchy, strstmt)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds cmd_status for a one-word show from config_stmt.txt. Under the [edit] banner it
    ''' returns the whole file. Otherwise it loads the first block of statements into cmds_show,
    ''' finds the first entry containing the word that follows the banner path, and prints from
    ''' there as brace-indented text; command_typed is only checked for a blank.
    ''' </summary>
    Public Sub show_check(ByVal command_typed)
        Dim show_cmd_found1, hier_level_cntr, quot_diff As Integer
        Dim line_read, show_cmd_check As String
        Dim search_nsc() As String
        Dim i As Integer
        Dim head_cmd As String
        Dim showcmds_modified As String
        Dim file_config As Integer

        file_config = FreeFile()

        'Check for space in typed command
        If InStr(command_typed, " ") <> 0 Then
            cmd_status = "Command Not Found"
            Exit Sub
        End If

        FileOpen(file_config, gstrpath + "\config_stmt.txt", OpenMode.Input)

        'Check for command "edit"
        If cmd_banner = "[edit]" Then

            ' Lines are joined with CRLF and no separator before the first, so an empty file
            ' leaves cmd_status as it was.
            If Not EOF(file_config) Then
                line_read = LineInput(file_config)
                cmd_status = line_read
            End If

            Do While Not EOF(file_config)
                line_read = LineInput(file_config)
                cmd_status = cmd_status & vbCrLf & line_read
            Loop

        Else

            ' cmds_show restarts with "edit", so the joined statements read like a banner path.
            ' Reading stops before the first line containing "}", and "{" is stripped from each
            ' line.
            ReDim cmds_show(0)
            cmds_show(0) = "edit"

            Do While Not EOF(file_config)
                line_read = LineInput(file_config)
                If InStr(line_read, "}") <> 0 Then
                    Exit Do
                End If
                ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                showcmds_modified = Replace(line_read, "{", "", , , CompareMethod.Text)
                showcmds_modified = Trim(showcmds_modified)
                cmds_show(UBound(cmds_show)) = showcmds_modified
            Loop

            ' Joining {"edit","a","b","c;"} gives show_cmd_check "edit a b c;".
            show_cmd_check = cmds_show(0)

            For i = 1 To UBound(cmds_show)
                show_cmd_check = show_cmd_check + " " + cmds_show(i)
                show_cmd_check = Trim(show_cmd_check)
            Next

            ' Drops the first and last characters of the banner, so "[edit a]" becomes "edit a".
            head_cmd = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
            head_cmd = Strings.Right(head_cmd, Len(head_cmd) - 1)

            If InStr(show_cmd_check, head_cmd) <> 0 Then
                ' Keeps what follows the banner path and its blank. The first remaining word is
                ' then matched as a substring of the cmds_show entries.
                head_cmd = Strings.Mid(show_cmd_check, Len(head_cmd) + 2)
                search_nsc = Split(head_cmd, " ")

                For i = 1 To UBound(cmds_show)
                    If search_nsc(0) <> "" And InStr(cmds_show(i), search_nsc(0)) <> 0 Then

                        show_cmd_found1 = i
                        Exit For

                    End If

                Next

            End If

            ' show_cmd_found1 stays 0 when the banner path is absent or no entry matches, and the
            ' output is then empty. The file is closed here because this exit skips the close at
            ' the end.
            If show_cmd_found1 = 0 Then
                cmd_status = ""
                FileClose(file_config)
                Exit Sub
            End If

            cmd_status = cmds_show(show_cmd_found1)

            quot_diff = 0
            hier_level_cntr = 1

            ' Each entry after the match goes on its own line. If the entry before it has no ";",
            ' that entry opened a block: " {" is appended and the indent grows by four spaces;
            ' otherwise the entry stays at the current level. quot_diff counts the braces opened.
            For i = show_cmd_found1 + 1 To UBound(cmds_show) - 1
                If InStr(cmds_show(i - 1), ";") = 0 Then
                    cmd_status = cmd_status + " {" & vbCrLf & Space((hier_level_cntr) * 4) + cmds_show(i)
                    hier_level_cntr = hier_level_cntr + 1
                    quot_diff = quot_diff + 1
                Else
                    cmd_status = cmd_status & vbCrLf & Space((hier_level_cntr - 1) * 4) & cmds_show(i)
                End If

            Next

            ' The last entry is added separately. After the For, i equals UBound(cmds_show) when
            ' the loop ran to its end or when the match was the second-to-last entry; when the
            ' match is the last entry, i is one past it and nothing more is added.
            If i = UBound(cmds_show) Then
                If InStr(cmds_show(i - 1), ";") = 0 Then
                    cmd_status = cmd_status + " {" & vbCrLf & Space((hier_level_cntr) * 4) + cmds_show(UBound(cmds_show))
                    hier_level_cntr = hier_level_cntr + 1
                    quot_diff = quot_diff + 1
                Else
                    cmd_status = cmd_status & vbCrLf & Space((hier_level_cntr - 1) * 4) & cmds_show(UBound(cmds_show))
                End If
            End If

            ' Closes with quot_diff - 1 indented braces, each stepping back four spaces, then one
            ' brace at column 0. {"edit","a","b","c;"} matched at "a" yields "a {", "b {" at four
            ' spaces, "c;" at eight, "}" at four, then "}".
            hier_level_cntr = hier_level_cntr - 2

            For i = 1 To quot_diff - 1
                cmd_status = cmd_status & vbCrLf & Space((hier_level_cntr) * 4) & "}"
                hier_level_cntr = hier_level_cntr - 1
            Next


            If quot_diff > 0 Then
                cmd_status = cmd_status & vbCrLf & "}"
            End If

        End If
        FileClose(file_config)
    End Sub

    ''' <summary>
    ''' Returns the value of router_vble in the block whose Begin path equals search_string, using
    ''' the same path walk and depth count as config_modify without writing anything. The value is
    ''' the trimmed text after the first "=" on the first body line whose name matches. An empty
    ''' string comes back when the block is missing or a Begin or End line comes before the name.
    ''' </summary>
    Public Function show_search_rvble(ByVal router_vble As String, ByVal search_string As String) As String
        Dim line_read, nextsearch_string, config_stmt, router_vble_value, prefix_string As String
        Dim search_substrings() As String
        Dim opt_line_counter As Integer
        Dim line_string_arr() As String
        Dim isFileOpen As Integer
        Dim change_string_arr() As String

        isFileOpen = FreeFile()
        router_vble_value = ""
        nextsearch_string = ""

        search_substrings = Split(search_string, " ")

        config_stmt = system_device
        config_stmt = "Begin " + config_stmt

        FileOpen(isFileOpen, gstrpath + "\jconfig_tmp.jcf", OpenMode.Input)

        Do While Not EOF(isFileOpen)

            line_read = LineInput(isFileOpen)

            If line_read = config_stmt Then

                Do While Not EOF(isFileOpen)
                    line_read = LineInput(isFileOpen)

                    If InStr(line_read, "Begin") <> 0 Then
                        line_string_arr = Split(Trim(line_read), " ")

                        If nextsearch_string = "" Then
                            prefix_string = line_string_arr(1)

                            For k = 2 To UBound(line_string_arr)
                                prefix_string = prefix_string + " " + line_string_arr(k)
                            Next

                        Else
                            prefix_string = nextsearch_string

                            For k = 1 To UBound(line_string_arr)
                                prefix_string = prefix_string + " " + line_string_arr(k)
                            Next
                        End If

                        change_string_arr = Split(prefix_string, " ")

                        ' AndAlso runs the word-position test only when both the substring test
                        ' and the depth test pass; a match extends nextsearch_string, and any
                        ' other Begin raises the depth.
                        If InStr(search_string, prefix_string) <> 0 And opt_line_counter = 0 AndAlso search_substrings(UBound(change_string_arr)) = change_string_arr(UBound(change_string_arr)) Then

                            nextsearch_string = prefix_string

                            If StrComp(search_string, prefix_string, CompareMethod.Text) = 0 Then
                                ' Body lines are read until a trimmed name equals router_vble; a
                                ' Begin or End line ends the search with no value.
                                Do
                                    line_read = LineInput(isFileOpen)
                                    If InStr(line_read, "Begin") = 0 And InStr(line_read, "End") = 0 Then

                                        line_string_arr = Split(line_read, "=")
                                        line_string_arr(0) = Trim(line_string_arr(0))

                                    Else
                                        GoTo line1
                                    End If
                                Loop While line_string_arr(0) <> router_vble

                                router_vble_value = Trim(line_string_arr(1))
                                ' Both exits close the file and jump to line2, which skips the
                                ' close after the outer loop.
                                FileClose(isFileOpen)
                                GoTo line2
line1:
                                FileClose(isFileOpen)
                                GoTo line2
                            End If
                        Else
                            opt_line_counter = opt_line_counter + 1
                        End If

                    ElseIf InStr(line_read, "End") <> 0 Then
                        opt_line_counter = opt_line_counter - 1
                    End If
                Loop
            End If
        Loop

        ' Reached only when the whole file has been read without finding the block.
        FileClose(isFileOpen)
line2:
        show_search_rvble = router_vble_value
    End Function

    ''' <summary>
    ''' Maps an exact show command to the routine that fills cmd_status. Where both variants exist,
    ''' dev_used_ind 1 selects the router one and 2 the switch one. Branches are tested in order, so
    ''' fixed commands such as "show interfaces terse" win over the "show interfaces " + commands(2)
    ''' forms. A command with no matching branch leaves cmd_status unchanged.
    ''' </summary>
    Private Sub show_cmd(ByVal sh_cmd As String)
        If sh_cmd = "show cli" And dev_used_ind = 1 Then
            cmd_status = "CLI screen length set to 60" & vbCrLf & "CLI screen width  set to 80" & vbCrLf & "CLI complete-on-space set to on"
        ElseIf sh_cmd = "show cli" And dev_used_ind = 2 Then
            procto_showcli_foswitch()
        ElseIf sh_cmd = "show cli history" Then
            procto_showcli_history()
        ElseIf sh_cmd = "show version" Or sh_cmd = "show version brief" Then
            procto_showversion_brief()
        ElseIf sh_cmd = "show ospf interface" Then
            cmd_status = functoret_show_ospfinterface()
        ElseIf sh_cmd = "show ospf neighbor" Then
            cmd_status = functoret_show_ospfneighbourdet()
        ElseIf sh_cmd = "show rip neighbor" Then
            cmd_status = functoret_show_ripneighbourdet()
        ElseIf sh_cmd = "show interfaces terse" Then
            cmd_status = functoret_showinterface_tersedet()
        ElseIf sh_cmd = "show interfaces brief" Then
            cmd_status = functoret_interfacebrief_det()
        ElseIf sh_cmd = "show system users" Then
            cmd_status = functoret_system_usersdet()
        ElseIf sh_cmd = "show chassis environment" Then
            cmd_status = functoret_chassisenvdet()
        ElseIf sh_cmd = "show chassis hardware" Then
            cmd_status = functoret_chassishardware()
        ElseIf sh_cmd = "show chassis pic pic-slot 3 fpc-slot 1" Then
            cmd_status = functoret_chassis_picslotdet()
        ElseIf sh_cmd = "show interfaces " + commands(2) And dev_used_ind = 1 Then
            cmd_status = functoret_interfaces_det()
        ElseIf sh_cmd = "show ospf database" Then
            cmd_status = functoret_ospfdatabase_det()
        ElseIf sh_cmd = "show vlans" And dev_used_ind = 2 Then
            cmd_status = functoret_vlan_det()
        ElseIf sh_cmd = "show ethernet-switching interfaces" Then
            cmd_status = functoret_ethernetswitchdet()
        ElseIf sh_cmd = "show interfaces " + commands(2) And dev_used_ind = 2 Then
            cmd_status = functoret_interfaces_det_forswitch()
        ElseIf sh_cmd = "show poe interface" Then
            cmd_status = functoret_poeinterfacedet()
        ElseIf sh_cmd = "show spanning-tree interface" Or sh_cmd = "show spanning-tree interface brief" Then
            cmd_status = functoret_spanningtree_interfacebriefdet()
        ElseIf sh_cmd = "show spanning-tree interface detail" Then
            cmd_status = functoret_spanningtree_interfacedet()
        ElseIf sh_cmd = "show spanning-tree interface " + commands(3) Then
            cmd_status = functoret_spanningtree_interfacenamedet()
        ElseIf sh_cmd = "show spanning-tree interface vlan-id " + commands(4) Then
            cmd_status = functoret_spanningtree_interfacevlanid()
        ElseIf sh_cmd = "show bgp group" Then
            cmd_status = functo_retBGPgroupdet()
        ElseIf sh_cmd = "show bgp summary" Then
            cmd_status = functo_retBGPsummarydet()
        ElseIf sh_cmd = "show bgp neighbor" Then
            cmd_status = functo_retBGPneighbordet()
        ElseIf sh_cmd = "show configuration" And dev_used_ind = 1 Then
            cmd_status = functoret_routershowconfdet()
        ElseIf sh_cmd = "show configuration" And dev_used_ind = 2 Then
            cmd_status = functoret_switchshowconfdet()
        End If
    End Sub
End Class
