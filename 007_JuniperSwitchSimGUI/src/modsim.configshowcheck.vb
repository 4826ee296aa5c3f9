' Reads and rewrites a text configuration in jconfig_tmp.jcf, where a line "Begin <system_device>"
' is followed by nested "Begin <words>" / "End" blocks holding "name = value" lines.
' config_rename_check, config_modify and show_search_rvble all walk these blocks the same way:
' they build a path from the words of each matched block, and they count the depth of non-matching
' blocks so that only blocks on the searched path extend it. config_modify writes each pass to
' jconfig_tmp1.jcf and copies the result back, so later passes and readers see earlier edits.
' find_rout_vbles fills routvbles from the first row of a database query. show_check turns the
' chain of opening lines in config_stmt.txt into brace-indented text in cmd_status, and
' ChkForHieriarchy splits the words in commands into a statement part and an object part for
' AddStatement.
Imports System.Data.OleDb

Partial Module modsim

    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    ' + + + + + + + + + APPLICATION SPECIFIC FUNCTIONS + + + + + + +
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    '    SHOW COMMANDS APPLICATION-SPECIFIC ROUTINES 
    '       show_check
    '           (08-09-2002)
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    '       find_rout_vbles
    '           (08-09-2002)
    '          08-11-2002
    '          08-13-2002
    '          08-15-2002
    '          04-03-2003
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    Public Sub find_rout_vbles(ByVal strsql As String)
        ' Runs strsql on Connection and reads only the first row, which must have the columns
        ' routvar1 through routvar4.
        Dim cmd_tmp As New OleDbCommand(strsql, Connection)
        Dim rr As OleDbDataReader
        rr = cmd_tmp.ExecuteReader
        rr.Read()

        ' A DBNull and an empty column both end up as "" in the slot. The four columns map in
        ' order to routvbles(0) through routvbles(3); for example, if routvar1 is NULL,
        ' routvbles(0) becomes "".
        If IIf(IsDBNull(rr.Item("routvar1")), "", rr.Item("routvar1")) <> "" Then
            routvbles(0) = rr.Item("routvar1")
        Else
            routvbles(0) = ""
        End If
        If IIf(IsDBNull(rr.Item("routvar2")), "", rr.Item("routvar2")) <> "" Then
            routvbles(1) = rr.Item("routvar2")
        Else
            routvbles(1) = ""
        End If
        If IIf(IsDBNull(rr.Item("routvar3")), "", rr.Item("routvar3")) <> "" Then
            routvbles(2) = rr.Item("routvar3")
        Else
            routvbles(2) = ""
        End If
        If IIf(IsDBNull(rr.Item("routvar4")), "", rr.Item("routvar4")) <> "" Then
            routvbles(3) = rr.Item("routvar4")
        Else
            routvbles(3) = ""
        End If
        ' Closing the reader lets Connection run its next command, because an OleDb connection
        ' allows only one open reader at a time.
        rr.Close()

    End Sub
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    '        CONFIG_RENAME_CHECK
    '           (08-08-2002)
    '           05-05-2003
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    Public Function config_rename_check(ByVal router_vbles() As String, ByVal search_string As String, Optional ByVal router_vble_value As String = "") As Boolean

        ' The result stays True when no router_vbles entry is non-empty. For each non-empty name,
        ' the check starts as False and turns True only if that name's value in the block whose
        ' path equals search_string matches router_vble_value.
        Dim pass_chk As Boolean
        Dim temp_hier_name() As String
        Dim temp_system_device As String
        Dim temp_line As String
        Dim current_string As String = ""
        Dim temp_line_tokens() As String
        Dim temp_search_string As String
        Dim kntr As Integer
        Dim k2, i, cmdsLevel As Integer
        Dim config_index As Integer

        ' One file number is reused for every pass, because each pass closes the file before the
        ' next pass opens it again.
        config_index = FreeFile()

        ' INITIALIZE
        pass_chk = True

        ' SPLITS SEARCH_STRING INTO ITS WORDS
        temp_hier_name = Split(search_string, " ")

        ' SETS THE VARIABLE temp_system_device TO "Begin system_device"
        temp_system_device = system_device
        ' The device header must match a file line exactly, with no trimming or case folding.
        temp_system_device = "Begin " + temp_system_device

        ' LOOP THRU THE ROUTER VARIABLES
        For k2 = 0 To UBound(router_vbles)

            ' Empty names are skipped. Each non-empty name resets pass_chk, so if no terminal
            ' block is reached, the result comes from the last name scanned.
            If router_vbles(k2) <> "" Then

                pass_chk = False

                ' OPEN THE jconfig_tmp.jcf FILE PRESENTING THE CURRENT CONFIGURATION
                FileOpen(config_index, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)

                ' Once the device header is found, the inner loop reads to the end of the file, so
                ' this outer loop finishes right after it.
                Do While Not EOF(config_index)
                    temp_line = LineInput(config_index)

                    If temp_line = temp_system_device Then

                        Do While Not EOF(config_index)
                            temp_line = LineInput(config_index)

                            ' CHECK "Begin NN" INSTANCES
                            If InStr(temp_line, "Begin") <> 0 Then
                                ' DELIMIT THE COMMAND
                                temp_line_tokens = Split(Trim(temp_line), " ")

                                ' The path is the words after "Begin" for the first matched block
                                ' and current_string plus those words after that. For example,
                                ' "Begin system" followed by "Begin login" gives "system" and then
                                ' "system login".
                                If current_string = "" Then

                                    temp_search_string = temp_line_tokens(1)
                                    For i = 2 To UBound(temp_line_tokens)
                                        temp_search_string = temp_search_string & " " & temp_line_tokens(i)
                                    Next

                                Else

                                    temp_search_string = current_string
                                    For i = 1 To UBound(temp_line_tokens)
                                        temp_search_string = temp_search_string & " " & temp_line_tokens(i)
                                    Next
                                End If

                                ' The trailing blanks make the match work on whole words: "system
                                ' " is found in "system login ", but "sys " is not. cmdsLevel must
                                ' be 0, which means the line is not inside a block that failed to
                                ' match.
                                If InStr(search_string & " ", temp_search_string & " ") <> 0 And cmdsLevel = 0 Then

                                    current_string = temp_search_string

                                    ' IF THE COMMAND IS TERMINAL THEN CHECK THE VARIABLES
                                    If StrComp(search_string, temp_search_string, CompareMethod.Text) = 0 Then

' Reads the lines that directly follow the terminal Begin, one per jump back to this label.
DO_ANOTHER:
                                        temp_line = LineInput(config_index)
                                        ' A line with neither "Begin" nor "End" is treated as a
                                        ' variable line and split at "=".
                                        If InStr(temp_line, "Begin") = 0 And InStr(temp_line, "End") = 0 Then
                                            temp_line_tokens = Split(temp_line, "=")

                                            ' Temp_line_tokens(0) CONTAINS THE ROUTER VARIABLE
                                            temp_line_tokens(0) = Trim(temp_line_tokens(0))

                                            kntr = InStr(temp_line, temp_line_tokens(0))

                                            ' The name comparison is exact and case-sensitive. The
                                            ' value is compared after trimming, so the default ""
                                            ' of router_vble_value passes only for an empty value.
                                            If temp_line_tokens(0) = router_vbles(k2) Then
                                                temp_line_tokens(1) = Trim(temp_line_tokens(1))
                                                If temp_line_tokens(1) = router_vble_value Then
                                                    pass_chk = True
                                                End If

                                                FileClose(config_index)
                                                Return pass_chk
                                            Else
                                                GoTo DO_ANOTHER
                                            End If
                                        Else
                                            ' Reaching a nested Begin or an End before the name is
                                            ' found means the variable is not set in this block,
                                            ' so the check fails at once.
                                            pass_chk = False
                                            FileClose(config_index)
                                            Return pass_chk
                                        End If

                                    End If

                                Else

                                    cmdsLevel = cmdsLevel + 1

                                End If   ' TESTS IF THE STRING search_string EXISTS IN THE CONFIGURATION TEMPLATE

                            ElseIf InStr(temp_line, "End") <> 0 Then

                                cmdsLevel = cmdsLevel - 1

                            End If  ' END CONFIGURATION TEMPLATE "Begin NN" CHECK
                        Loop

                    End If      ' END "Begin SYSTEM-DEVICE" CHECK
                Loop
                ' Closes the file when the device section ends without reaching the terminal
                ' block, so that the next name can reopen it.
                FileClose(config_index)

            End If           '   IF router_vbles(k2) <> "" Then
        Next
        config_rename_check = pass_chk
    End Function
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    '        CONFIG_MODIFY
    '           (08-08-2002)
    '           08-09-2002
    '           08-11-2002
    '           04-03-2003
    '           05-17-2003
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    Private Sub config_modify(ByVal router_vbles() As String, ByVal search_string As String, Optional ByVal router_vble_value As String = "")

        ' For each non-empty name, copies jconfig_tmp.jcf line by line into jconfig_tmp1.jcf. In
        ' the block whose path equals search_string, it either replaces the line for that name or
        ' inserts one before the first nested Begin or End. Each matched Begin line and each
        ' replaced line is also appended to cmds_show, which must already hold an array.
        Dim temp_hier_name() As String
        Dim temp_system_device As String
        Dim temp_line As String
        Dim current_string As String = ""
        Dim temp_line_tokens() As String
        Dim temp_search_string As String
        Dim kntr As Integer
        Dim k2, i, cmdsLevel As Integer
        Dim temp_router_vble_value As String
        Dim sys_index, config_index As Integer

        ' REPLACES THE PLACEHOLDER "SPACE" IN THE ROUTER VARIABLE VALUE
        '            WITH A BLANK AND PUTS THE VALUE IN BRACKETS
        If InStr(router_vble_value, "SPACE") <> 0 Then
            ' For example, "mySPACEhost" becomes "my host" and is then stored as "[my host]".
            router_vble_value = Replace(router_vble_value, "SPACE", " ")
            ' 05-17-2003
            router_vble_value = "[" & router_vble_value & "]"
        End If

        ' Splitting a single blank gives two empty words, so temp_hier_name still has indexes 0
        ' and 1 for the last-word test. search_string is then set back to "".
        If search_string <> "" Then
            temp_hier_name = Split(search_string, " ")
        Else
            search_string = " "
            temp_hier_name = Split(search_string, " ")
            search_string = ""
        End If

        temp_system_device = system_device
        temp_system_device = "Begin " & temp_system_device

        For k2 = 0 To UBound(router_vbles)

            If router_vbles(k2) <> "" Then
                ' The path and depth are reset because each pass scans the rewritten file again
                ' from its first line.
                current_string = ""
                cmdsLevel = 0

                ' Each pass reads jconfig_tmp.jcf and writes jconfig_tmp1.jcf from scratch
                ' under fresh file numbers; the result is copied back so the next pass sees it.
                sys_index = FreeFile()
                FileOpen(sys_index, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)

                ' FreeFile is called after the input file is open, so it returns a different
                ' number. Output mode empties jconfig_tmp1.jcf before it is written.
                config_index = FreeFile()
                FileOpen(config_index, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)

                Do While Not EOF(sys_index)
                    temp_line = LineInput(sys_index)

                    ' Lines outside the device section are copied unchanged by the Else branch
                    ' further down.
                    If temp_line = temp_system_device Then

                        ' SAVES THE LINE "Begin system device"
                        PrintLine(config_index, temp_line)

                        Do While Not EOF(sys_index)
                            temp_line = LineInput(sys_index)

                            ' CHECK "Begin NN" INSTANCES
                            If InStr(temp_line, "Begin") <> 0 Then
                                ' DELIMIT THE COMMAND
                                temp_line_tokens = Split(Trim(temp_line), " ")

                                If current_string = "" Then

                                    temp_search_string = temp_line_tokens(1)
                                    For i = 2 To UBound(temp_line_tokens)
                                        temp_search_string = temp_search_string & " " & temp_line_tokens(i)
                                    Next

                                Else

                                    temp_search_string = current_string
                                    For i = 1 To UBound(temp_line_tokens)
                                        temp_search_string = temp_search_string & " " & temp_line_tokens(i)
                                    Next
                                End If

                                ' Splitting the full path again gives its word count, which is
                                ' used as the index for the last-word test.
                                temp_line_tokens = Split(temp_search_string, " ")

                                ' Unlike the other searches, this InStr has no trailing-blank
                                ' guard, so partial words also pass here; the next test rejects
                                ' them.
                                If InStr(search_string, temp_search_string) <> 0 And cmdsLevel = 0 Then

                                    ' THIS TEST HANDLES COMMANDS LIKE: ROOT-AUTHENTICATION KEY
                                    ' DIFFERENT BUT WITH THE SAME TLD
                                    If temp_hier_name(UBound(temp_line_tokens)) = temp_line_tokens(UBound(temp_line_tokens)) Then

                                        current_string = temp_search_string

                                        ' LOADS THE COMMANDS TO A VARIABLE FOR LATER DISPLAY
                                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                        ' cmds_show gets every Begin line on the matched path, in
                                        ' file order.
                                        cmds_show(UBound(cmds_show)) = temp_line

                                        ' IF THE COMMAND IS TERMINAL THEN CHECK THE VARIABLES
                                        If StrComp(search_string, temp_search_string, CompareMethod.Text) = 0 Then

                                            ' SAVES THE LINE "Begin NN"
                                            PrintLine(config_index, temp_line)

                                            Do
                                                temp_line = LineInput(sys_index)
                                                If InStr(temp_line, "Begin") = 0 And InStr(temp_line, "End") = 0 Then
                                                    temp_line_tokens = Split(temp_line, "=")

                                                    ' Temp_line_tokens(0) CONTAINS THE ROUTER VARIABLE
                                                    temp_line_tokens(0) = Trim(temp_line_tokens(0))

                                                    ' kntr is the 1-based column of the name, so
                                                    ' Space(kntr - 1) keeps the indentation. For "
                                                    ' host-name = r1", kntr is 5 and four spaces are
                                                    ' kept.
                                                    kntr = InStr(temp_line, temp_line_tokens(0))

                                                    If temp_line_tokens(0) = router_vbles(k2) Then
                                                        temp_line = Space(kntr - 1) & temp_line_tokens(0) & " = " & router_vble_value

                                                        ' LOADS THE COMMANDS TO A VARIABLE FOR LATER DISPLAY
                                                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                                        cmds_show(UBound(cmds_show)) = temp_line

                                                        ' Both flags are set only when an existing line is
                                                        ' replaced, not when a new line is inserted.
                                                        configured = True
                                                        config_modified = True

                                                        ' SAVES THE LINE "router_variable = router_variable_value"
                                                        PrintLine(config_index, temp_line)

                                                        ' SAVES THE REMAINING LINES IN THE FILE SYSTEM
                                                        Do While Not EOF(sys_index)
                                                            ' Copies the rest of the file unchanged, so nothing
                                                            ' more is matched in this pass; the enclosing loops
                                                            ' then stop at the end of the file.
                                                            temp_line = LineInput(sys_index)
                                                            PrintLine(config_index, temp_line)
                                                        Loop
                                                        Exit Do

                                                    Else

                                                        ' SAVES THE LINE "router_variable = router_variable_value"
                                                        PrintLine(config_index, temp_line)

                                                    End If

                                                Else

                                                    ' The variable was not found before a nested Begin
                                                    ' or an End, so a new line is inserted there. Its
                                                    ' indentation comes from the column of "Begin", or
                                                    ' from the column of "End" plus five; an End at
                                                    ' column 5 gives kntr 10 and nine spaces.
                                                    If InStr(temp_line, "Begin") <> 0 Then
                                                        kntr = InStr(temp_line, "Begin")
                                                    ElseIf InStr(temp_line, "End") <> 0 Then
                                                        kntr = InStr(temp_line, "End")
                                                        kntr = kntr + 5
                                                    End If

                                                    ' The new line goes before the Begin or End line
                                                    ' that stopped the search, and that line is written
                                                    ' right after it.
                                                    temp_router_vble_value = Space(kntr - 1) & router_vbles(k2) & " = " & router_vble_value
                                                    ' SAVES THE LINE "router_variable = router_variable_value"
                                                    PrintLine(config_index, temp_router_vble_value)

                                                    ' TAKE CARE OF THE REMAINING Begins and End(s) 
                                                    PrintLine(config_index, temp_line)

                                                    ' SAVES THE REMAINING LINES IN THE FILE SYSTEM
                                                    Do While Not EOF(sys_index)
                                                        temp_line = LineInput(sys_index)
                                                        PrintLine(config_index, temp_line)
                                                    Loop
                                                    Exit Do
                                                End If
                                            Loop

                                        Else

                                            ' SAVES THE LINE "Begin NN"
                                            PrintLine(config_index, temp_line)
                                        End If

                                    Else

                                        ' SAVES THE LINE "Begin NN"
                                        PrintLine(config_index, temp_line)

                                        ' A block that fails the last-word test is skipped like
                                        ' any other non-matching block, but its line is still
                                        ' copied.
                                        cmdsLevel = cmdsLevel + 1

                                    End If

                                Else

                                    ' SAVES THE LINE "Begin NN"
                                    PrintLine(config_index, temp_line)

                                    cmdsLevel = cmdsLevel + 1

                                End If   ' TESTS IF THE STRING search_string EXISTS IN THE CONFIGURATION TEMPLATE

                            ElseIf InStr(temp_line, "End") <> 0 Then

                                ' End lines lower the skip depth and are always copied.
                                cmdsLevel = cmdsLevel - 1

                                ' SAVES THE LINE "End"
                                PrintLine(config_index, temp_line)

                            Else

                                ' SAVES THE LINE
                                PrintLine(config_index, temp_line)

                            End If  ' END CONFIGURATION TEMPLATE "Begin NN" CHECK
                        Loop

                    Else

                        ' SAVES THE LINE
                        PrintLine(config_index, temp_line)

                    End If      ' END "Begin SYSTEM-DEVICE" CHECK
                Loop

                ' Both files are closed before FileCopy, so the next name's pass reads this pass's
                ' output.
                FileClose(sys_index)
                FileClose(config_index)
                FileCopy(App_path() & "\jconfig_tmp1.jcf", App_path() & "\jconfig_tmp.jcf")

            End If           '   IF router_vbles(k2) <> "" Then
        Next

        ' Writes the lines of jconfig_tmp1.jcf back into jconfig_tmp.jcf once more; after at least
        ' one pass, both files already hold the same lines.
        config_index = FreeFile()
        FileOpen(config_index, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        sys_index = FreeFile()
        FileOpen(sys_index, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)
        Do While Not EOF(sys_index)
            temp_line = LineInput(sys_index)
            PrintLine(config_index, temp_line)
        Loop
        FileClose(config_index)
        FileClose(sys_index)

    End Sub

    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    '       ChkForHieriarchy
    '           (01-14-2003)
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +

    Public Sub ChkForHieriarchy(ByVal blnNxtLvl As Boolean, ByVal blnLeafStmt As Boolean, ByVal intCmdsLevel As Integer)

        ' Joins words from commands(0) through commands(intCmdsLevel) into a statement part and an
        ' object part and passes them to AddStatement. intHierMinInd carries a split index from a
        ' next-level call to the following call.
        Dim tmpStmts, tmpObjects As String
        Dim i As Integer

        ' TEST TO DETERMINE IF THE STATEMENT PRECEEDING
        ' THE CURRENT LEAF STATEMENT IS IN THE SAME HIERARCHY LEVEL
        If blnLeafStmt Then Exit Sub

        ' Records intCmdsLevel as the split point only when none is pending, so the first
        ' next-level call before a statement call sets it.
        If blnNxtLvl Then
            ' SAVES STARTING IND OF PREVIOUS STATEMENT AS POTENTIAL
            ' MIN IND OF NEXT HIER. LEVEL STMT, ASSUMING THE NEXT STATEMENT IS
            ' HIER. LEVEL LESS THAN CURRENT HIER. LEVEL
            If intHierMinInd = 0 Then intHierMinInd = intCmdsLevel
            Exit Sub
        Else
            ' With a pending split, words before intHierMinInd form the statement and words from
            ' it up to intCmdsLevel form the object. For example, with commands {system, login,
            ' user, admin}, split 2 and level 3, AddStatement gets "system login" and "user
            ' admin".
            If intHierMinInd Then
                tmpStmts = commands(0)
                For i = 1 To intHierMinInd - 1
                    tmpStmts = tmpStmts & " " & commands(i)
                Next
                tmpObjects = commands(intHierMinInd)
                For i = intHierMinInd + 1 To intCmdsLevel
                    tmpObjects = tmpObjects & " " & commands(i)
                Next
                ' SHOULD BE RESET TO ZERO HERE
                intHierMinInd = 0
            Else
                ' Without a split, only the last word is the object: level 2 gives "system login"
                ' and "user". At level 0, both parts are commands(0).
                tmpStmts = commands(0)
                For i = 1 To intCmdsLevel - 1
                    tmpStmts = tmpStmts & " " & commands(i)
                Next
                tmpObjects = commands(intCmdsLevel)
            End If
            AddStatement(tmpStmts, tmpObjects)
        End If

    End Sub
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    '       SHOW_CHECK(16_09_2002)
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    Public Sub show_check(ByVal command_typed)

        ' Prints config_stmt.txt unchanged at the "[edit]" banner. Otherwise it collects the
        ' opening lines of that file, finds the element matching the first word after the banner
        ' path, and prints that part nested with braces and four-space indentation in cmd_status.
        Dim search_string As String
        Dim temp_chkcmds_show, temp_search_string As String
        ' Nothing stores 0, so 0 means no starting element was found; the search below begins at
        ' index 1.
        Dim token_ind As Integer = Nothing
        Dim temp_index As Integer
        Dim tab_ind As Integer
        Dim k2 As Integer
        Dim find_string() As String
        Dim temp_line_token As String
        Dim show_index As Integer

        show_index = FreeFile()

        ' FIRST TEST ON COMMANDS TYPED. WAS NOT TYPED WITH 2 SPACES BETWEEN COMMAND NAMES
        If InStr(command_typed, " ") Then

            ' Any blank in command_typed rejects the command before config_stmt.txt is opened.
            cmd_status = "Command Not Found"

        Else

            FileOpen(show_index, App_path() & "\config_stmt.txt", OpenMode.Input)

            If cmd_banner = "[edit]" Then
                ' The file's lines are joined with CRLF. If the file is empty, cmd_status keeps
                ' its earlier value.
                If Not EOF(show_index) Then
                    search_string = LineInput(show_index)
                    cmd_status = search_string
                End If
                Do While Not EOF(show_index)
                    search_string = LineInput(show_index)
                    cmd_status = cmd_status & vbCrLf & search_string
                Loop
            Else
                ' cmds_show starts again with "edit" as element 0, followed by the file's lines
                ' with "{" removed and trimmed.
                ReDim cmds_show(0)
                cmds_show(0) = "edit"
                Do While Not EOF(show_index)
                    search_string = LineInput(show_index)

                    ' Stops at the first line with "}", so only the first chain of opening lines
                    ' is collected.
                    If InStr(search_string, "}") <> 0 Then Exit Do
                    ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                    temp_line_token = Replace(search_string, "{", "", 1, -1, CompareMethod.Text)
                    temp_line_token = Trim(temp_line_token)
                    cmds_show(UBound(cmds_show)) = temp_line_token
                Loop
                ' For example, the lines "system {", "login {" and "user admin {" join into "edit
                ' system login user admin".
                temp_chkcmds_show = cmds_show(0)
                For k2 = 1 To UBound(cmds_show)
                    temp_chkcmds_show = temp_chkcmds_show & " " & cmds_show(k2)
                    temp_chkcmds_show = Trim(temp_chkcmds_show)
                Next

                ' The next two steps drop the first and last characters of the banner, so "[edit
                ' system login]" becomes "edit system login". cmd_banner needs at least two
                ' characters.
                temp_search_string = Left(cmd_banner, Len(cmd_banner) - 1)

                temp_search_string = Right(temp_search_string, Len(temp_search_string) - 1)

                ' If the banner path does not occur in the joined chain, token_ind stays 0 and
                ' cmd_status ends up empty.
                If InStr(temp_chkcmds_show, temp_search_string) <> 0 Then

                    ' Keeps what follows the banner path and its blank: for "[edit system
                    ' login]" and "edit system login user admin", "user admin" remains, and
                    ' its first word is matched below by substring.
                    temp_search_string = Mid(temp_chkcmds_show, Len(temp_search_string) + 2)

                    find_string = Split(temp_search_string, " ")

                    For k2 = 1 To UBound(cmds_show)
                        ' The first element from index 1 whose text contains the first remaining
                        ' word becomes the start; an empty first word never matches.
                        If find_string(0) <> "" And InStr(cmds_show(k2), find_string(0)) <> 0 Then
                            token_ind = k2
                            Exit For
                        End If
                    Next
                End If

                If token_ind = 0 Then
                    cmd_status = ""
                    FileClose(show_index)
                    Exit Sub
                Else

                    ' Each following element opens a brace on the line before it, unless the
                    ' element before contains ";". For the banner "[edit system]" and the chain
                    ' above, the start is "login" and the result is "login {", then "    user
                    ' admin", then "}".
                    cmd_status = cmds_show(token_ind)
                    tab_ind = 0
                    temp_index = 1
                    ' The loop stops one short of the end; the last element is handled after it.
                    For k2 = token_ind + 1 To UBound(cmds_show) - 1

                        If InStr(cmds_show(k2 - 1), ";") = 0 Then
                            cmd_status = cmd_status & " {" & vbCrLf & Space(temp_index * 4) & cmds_show(k2)
                            temp_index = temp_index + 1
                            tab_ind = tab_ind + 1
                        Else
                            cmd_status = cmd_status & vbCrLf & Space((temp_index - 1) * 4) & cmds_show(k2)
                        End If
                    Next

                    ' After the For loop, k2 is one past its last value. It equals UBound only
                    ' when token_ind is below UBound, so a starting element that is already last
                    ' is printed alone.
                    If k2 = UBound(cmds_show) Then
                        If InStr(cmds_show(k2 - 1), ";") = 0 Then
                            cmd_status = cmd_status & " {" & vbCrLf & Space(temp_index * 4) & cmds_show(UBound(cmds_show))
                            temp_index = temp_index + 1
                            tab_ind = tab_ind + 1
                        Else
                            cmd_status = cmd_status & vbCrLf & Space((temp_index - 1) * 4) & cmds_show(UBound(cmds_show))
                        End If
                    End If

                    ' tab_ind counts the braces that were opened: tab_ind - 1 of them are closed
                    ' with decreasing indentation, and the outermost one is closed at column 1.
                    temp_index = temp_index - 2
                    For k2 = 1 To tab_ind - 1
                        cmd_status = cmd_status & vbCrLf & Space(temp_index * 4) & "}"
                        temp_index = temp_index - 1
                    Next

                    If tab_ind > 0 Then
                        cmd_status = cmd_status & vbCrLf & "}"

                    End If
                End If
            End If

            FileClose(show_index)

        End If

    End Sub

    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    '       show_search_rvble
    '           (08-08-2002)
    ' + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + + +
    Public Function show_search_rvble(ByVal router_vble As String, ByVal search_string As String) As String

        ' Returns the trimmed value of router_vble in the block whose path equals search_string.
        ' It returns "" if that block is not found, or if a nested Begin or an End comes before
        ' the variable.
        Dim temp_h_name() As String
        Dim temp_system_device As String
        Dim temp_line As String
        Dim curr_string As String = ""
        Dim temp_line_tokens() As String
        Dim temp_search_string As String
        Dim objekts_indx As Integer
        Dim k2 As Integer
        Dim show_index As Integer

        show_index = FreeFile()

        ' "" is the result for every path that leaves without a match.
        show_search_rvble = ""

        temp_h_name = Split(search_string, " ")

        temp_system_device = system_device
        temp_system_device = "Begin " + temp_system_device

        FileOpen(show_index, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)

        Do While Not EOF(show_index)
            temp_line = LineInput(show_index)

            ' SETS THE VARIABLE temp_line EQUAL TO THE CONFIGURATION TEMPLATE
            If temp_line = temp_system_device Then

                Do While Not EOF(show_index)
                    temp_line = LineInput(show_index)

                    ' CHECK "Begin NN" INSTANCES
                    If InStr(temp_line, "Begin") <> 0 Then
                        ' DELIMIT THE COMMAND
                        temp_line_tokens = Split(Trim(temp_line), " ")

                        If curr_string = "" Then

                            temp_search_string = temp_line_tokens(1)
                            For k2 = 2 To UBound(temp_line_tokens)
                                temp_search_string = temp_search_string & " " & temp_line_tokens(k2)
                            Next

                        Else

                            temp_search_string = curr_string
                            For k2 = 1 To UBound(temp_line_tokens)
                                temp_search_string = temp_search_string & " " & temp_line_tokens(k2)
                            Next
                        End If

                        ' Uses the same whole-word path match as config_rename_check, with
                        ' objekts_indx as the depth of skipped blocks.
                        If InStr(search_string & " ", temp_search_string & " ") <> 0 And objekts_indx = 0 Then

                            curr_string = temp_search_string

                            ' IF THE COMMAND IS TERMINAL THEN CHECK THE VARIABLES
                            If StrComp(search_string, temp_search_string, CompareMethod.Text) = 0 Then

                                ' Neither string changes inside this loop, so its condition stays
                                ' true, and it ends only through the Exit Function statements
                                ' below.
                                Do While StrComp(search_string, temp_search_string, CompareMethod.Text) = 0

                                    temp_line = LineInput(show_index)
                                    If InStr(temp_line, "Begin") = 0 And InStr(temp_line, "End") = 0 Then
                                        temp_line_tokens = Split(temp_line, "=")

                                        ' Temp_line_tokens(0) CONTAINS THE ROUTER VARIABLE
                                        temp_line_tokens(0) = Trim(temp_line_tokens(0))

                                        If temp_line_tokens(0) = router_vble Then
                                            ' Only the text between the first and second "=" is
                                            ' returned; for "a = b = c", the result is "b".
                                            show_search_rvble = Trim(temp_line_tokens(1))
                                            FileClose(show_index)
                                            Exit Function
                                        End If

                                    Else
                                        ' A Begin or End before the variable means it is not set
                                        ' in this block, so "" is returned.
                                        FileClose(show_index)
                                        Exit Function
                                    End If

                                Loop

                            End If
                        Else

                            objekts_indx = objekts_indx + 1

                        End If   ' TESTS IF THE STRING search_string EXISTS IN THE CONFIGURATION TEMPLATE

                    ElseIf InStr(temp_line, "End") <> 0 Then

                        objekts_indx = objekts_indx - 1

                    End If  ' END CONFIGURATION TEMPLATE "Begin NN" CHECK
                Loop

            End If
        Loop
        ' Reached only when the terminal block was never found, so the result stays "".
        FileClose(show_index)
    End Function

End Module
