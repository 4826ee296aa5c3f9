' Matches typed switch commands against a three-level command tree stored in an OLE DB database
' and applies the matched command to the simulated device. Rows in tblsublabcmds form the first
' level, tblsublabcmds1 rows hang under them through ref, and tblsublabcmds2 rows hang under
' those; a child row whose command is "end_cmd" holds the settings that finish its parent command.
' Each check fills an rvbles array from a row's count and value columns and hands it, with the
' command text, to add_int_details at an interface or subinterface prompt on a device other than
' index 2, or else to ConfigureDevice. The methods share module state: tblind holds the matched
' row index per level, prompt is switched and later set back to the caller's prompttemp, and
' CommandFound, incompcmd, cmdstatus and response report the outcome. Two helpers rewrite typed
' text before lookup, one dropping the leading word and one splitting an interface name from its
' number.
Imports System.Data.OleDb
Partial Module modswitchsim
#Region "GENERAL VARIABLES"
#End Region
#Region "Private Variables"
#End Region
#Region "checking the database tables for condition check-1 START"
    ''' <summary>
    ''' Walks the second-level rows returned by strsql and picks an outcome by comparing the row's
    ''' flags with how many words were typed, UBound of cmdtypedsplit. Column 7 marks a row with
    ''' deeper children and column 2 marks a row that carries settings of its own. For example, with
    ''' two typed words and column 7 true the row's end_cmd child is applied; with three words and
    ''' column 7 true the third word is checked one level down.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forseclevel(ByVal strsql As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)
        Dim dbcmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim endkeyword, condsql As String
        endkeyword = "end_cmd"
        condsql = ""
        Dim rvblescnt As Integer = 0
        dbcmd = New OleDbCommand(strsql, Connection)
        datareader = dbcmd.ExecuteReader()
        While datareader.Read()
            ' cmd is not declared in this method, so this writes shared state; column 1 is the
            ' stored command text that syntaxtblecheck tests against the second typed word.
            cmd = datareader(1)
            CommandValue = cmdtypedsplit(1)
            If (syntaxtblecheck(cmd, CommandValue) = True) Then
                cmdstatus = True
                ' Two typed words and a row with children: the command is complete only through
                ' its end_cmd child, so the lookup is handed to condtocheck_endcommand and the
                ' loop stops.
                If datareader(7) = True And UBound(cmdtypedsplit) <= 1 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(1) = datareader(0)
                    ' The nested query finds the end_cmd row under this second-level row, whose
                    ' parent must match the first typed word at the current prompt on the current
                    ' device; quotes in typed text are doubled so they stay inside the SQL
                    ' literals.
                    condsql = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & endkeyword & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.command like '" & Replace(cmdtypedsplit(0), "'", "''") & "' and commandprompt = '" & Replace(prompt, "'", "''") & "' and tblsublabcmds.ref = " & dev_used_ind & "))"
                    Dim finalcmd As String = CommandWords(0) + CommandWords(1)
                    condtocheck_endcommand(condsql, prompttemp, finalcmd)
                    Exit While
                ElseIf datareader(7) = False And UBound(cmdtypedsplit) >= 2 Then
                    Exit While
                ElseIf datareader(7) = False And UBound(cmdtypedsplit) = 1 And datareader(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True
                    response = IIf(IsDBNull(datareader(8)), "", datareader(8))
                    ' Outside interface, line and subinterface prompts the current interface type
                    ' is cleared, and outside range mode all twelve range slots are cleared; the
                    ' other end checks below repeat this reset.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then ifacetype = "nill"
                    If prompt <> "(config-if-range)#" Then
                        Dim i As Integer
                        For i = 1 To 12
                            ifacetype_range(i) = "nill" 'Reinitializing the interface type array to nill
                        Next
                    End If
                    Exit While
                ElseIf datareader(7) = True And UBound(cmdtypedsplit) > 1 Then
                    CommandFound = True
                End If
                ' A row reaching this test with two words can only have column 7 false, since the
                ' other two-word cases already left the loop; its settings are read by re-running
                ' strsql.
                If datareader(2) = True And UBound(cmdtypedsplit) = 1 Then
                    incompcmd = False
                    CommandFound = True
                    tblind(1) = datareader(0)
                    checkfor_incompcommand_inseclevel(strsql, prompttemp, strdocmd, docmdpmt)
                    Exit While
                ElseIf datareader(7) = True Then
                    tblind(1) = datareader(0)
                    checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)
                End If
            End If
        End While
        datareader.Close()
    End Sub
#End Region
#Region "checking the database tables for the incomplete command check START"
    ''' <summary>
    ''' Re-runs the second-level query, finds the row indexed by tblind(1), copies its settings into
    ''' rvbles and applies them with the first command word as text, then sets the prompt back to
    ''' prompttemp.
    ''' </summary>
    Private Sub checkfor_incompcommand_inseclevel(ByVal strsql As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)
        Dim i As Integer = 0
        Dim cmd As String = ""
        Dim splitrvblescnt As Integer = 0
        Dim cmd1 As OleDbCommand
        Dim dataread1 As OleDbDataReader
        Dim rvblescnt, j, k As Integer
        rvblescnt = 0
        cmd1 = New OleDbCommand(strsql, Connection)
        dataread1 = cmd1.ExecuteReader()
        ' The row used is the one whose index the caller stored in tblind(1), so strsql must
        ' return that row or reading column 3 fails.
        While dataread1.Read()
            If dataread1(0) = tblind(1) Then Exit While
        End While
        ' Column 3 is how many values the command carries; columns 4 to 6 hold the first three and
        ' column 11 the fourth. A count of 2 copies columns 4 and 5, a count of 4 copies 4, 5, 6
        ' and 11, and at most four values are copied. A count of 0 gives an empty array and the
        ' loop does not run.
        rvblescnt = dataread1(3)
        ReDim rvbles(rvblescnt - 1)
        i = 4
        splitrvblescnt = 0
        For j = 0 To rvblescnt - 1
            If i > 6 Then
                rvbles(splitrvblescnt) = dataread1(11)
                Exit For
            End If
            rvbles(splitrvblescnt) = dataread1(i)

            splitrvblescnt = splitrvblescnt + 1
            i = i + 1
        Next
        cmd = CommandWords(0)
        ' Interface and subinterface prompts record the values against the current interface,
        ' except on device index 2, which like every other prompt goes to ConfigureDevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmd)
        Else : ConfigureDevice(rvbles, cmd)
        End If

        prompt = prompttemp
        dataread1.Close()
    End Sub

#End Region
#Region "checking the database for the last level (the end key word) Check START"
    ''' <summary>
    ''' Applies the end_cmd row found under first-level index tblind(0) and second-level index
    ''' tblind(1), so both must be set by earlier matching; only the first matching row is read. The
    ''' command text is the first word, a space, then the second and third words joined, so words
    ''' "a", "b", "c" give "a bc".
    ''' </summary>
    Private Sub checkfor_endcmd_inthirdlevel(ByVal prompttemp As String)
        Dim conres As Integer
        Dim cmd As OleDbCommand
        Dim dataread As OleDbDataReader
        Dim cmdstring As String
        Dim endkeyword As String = "end_cmd"
        cmd = New OleDbCommand("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & endkeyword & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) ", Connection)
        dataread = cmd.ExecuteReader()
        ' With no end_cmd row the command is still incomplete, and incompcmd, prompt and the
        ' interface types are left unchanged.
        If (dataread.HasRows) Then
            dataread.Read()
            incompcmd = False
            If dataread(2) = True Then
                conres = dataread(3)
                ReDim rvbles(conres - 1)
                Dim i As Integer = 4
                Dim splitrvblescnt As Integer = 0
                Dim m As Integer
                For m = 0 To conres - 1
                    If i > 6 Then
                        rvbles(splitrvblescnt) = dataread(11)
                        Exit For
                    End If
                    rvbles(splitrvblescnt) = dataread(i)

                    splitrvblescnt = splitrvblescnt + 1
                    i = i + 1
                Next
                cmdstring = CommandWords(0) + " " + CommandWords(1) + CommandWords(2)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, cmdstring)
                Else : ConfigureDevice(rvbles, cmdstring)
                End If
            End If
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                Dim i As Integer
                For i = 1 To 12
                    ifacetype_range(i) = "nill" 'Reinitializing the interface type array to nill
                Next
            End If
        End If
        dataread.Close()
    End Sub

#End Region

#Region "manipulating the command to be searched in the database for check START"
    ''' <summary>
    ''' Drops the first word of qrec after counting prevmodecmds rows on this device whose command
    ''' starts with the second word. With zero or one match every word after the first is kept, so
    ''' "do show ip route" becomes "show ip route"; with two or more matches only the second word,
    ''' "show", is returned.
    ''' </summary>
    Private Function condtocheck_docommand(ByVal qrec As String) As String
        Dim splrc() As String
        Dim rccmd As String = ""
        Dim ccnt As Integer
        Dim cmt_str As String = ""
        Dim i As Integer
        splrc = Split(qrec, " ")

        If UBound(splrc) >= 1 Then
            ' The trailing % makes the LIKE test a prefix match on the second word; with a
            ' single-word qrec the pattern stays empty.
            rccmd = Replace(splrc(1), "'", "''") & "%"
        End If

        Dim cmd As OleDbCommand = New OleDbCommand("select * from prevmodecmds where command like '" & rccmd & _
                                                    "' and devindex =" & dev_used_ind, Connection)
        Dim dataread As OleDbDataReader = cmd.ExecuteReader()
        Dim rvalue As Integer = 0
        While dataread.Read()
            rvalue = rvalue + 1
        End While
        dataread.Close()
        If rvalue = 1 Then
            For i = 1 To UBound(splrc)
                cmt_str = cmt_str & splrc(i) & " "
            Next
        ElseIf rvalue = 0 Then
            If UBound(splrc) > 0 Then
                For i = 1 To UBound(splrc)
                    cmt_str = cmt_str & splrc(i) & " "
                Next
            End If
        End If
        cmt_str = Trim(cmt_str)
        cmt_str = Trim_spaces(cmt_str)
        ' Nothing is collected when the prefix matched more than one row, so the bare second word
        ' is returned instead.
        If cmt_str = "" Then
            cmt_str = splrc(1)
        End If
        Return cmt_str
    End Function
#End Region
#Region "manipulating the command query for checking the database for command check that include the interfaces START"

    ''' <summary>
    ''' Puts a space between an interface type and its number so the text matches the stored command
    ''' form, for "interface X", "interface X point-to-point" and "show interfaces X" when X is not
    ''' trunk. Any other input is returned unchanged.
    ''' </summary>
    Private Function functoret_interfacecombination(ByVal qrec As String) As String
        Dim cmd, trimmedcmd, intf, cmdtobesent As String
        Dim pos1, pos2, p1, p2 As Integer
        Dim rmvlstrtg As Boolean = False
        Dim splitd_cmd() As String = Split(qrec, " ")

        If UBound(splitd_cmd) > 0 Then
            If UBound(splitd_cmd) = 1 Then
                If splitd_cmd(0) = "interface" Then
                    cmd = qrec
                    ' "/" is looked for before ".", and the number part starts one character
                    ' before the separator found and runs to the end: "interface fastethernet0/1"
                    ' gives "interface fastethernet 0/1" and "interface serial0.1" gives
                    ' "interface serial 0.1". Only that single character before the separator
                    ' moves to the number part.
                    pos1 = InStr(cmd, "/")
                    pos2 = InStr(cmd, ".")

                    If pos1 > 0 Then
                        intf = Mid(cmd, pos1 - 1)
                        'Here means the command has both slot number and port number
                        trimmedcmd = Left(cmd, Len(cmd) - Len(intf))
                    ElseIf pos2 > 0 Then
                        intf = Mid(cmd, pos2 - 1)
                        'Here means the command has only port number
                        trimmedcmd = Left(cmd, Len(cmd) - Len(intf))
                    Else
                        'Here means the command has neither sl nor po
                        'Extracting the port only
                        ' With no "/" or "." the trailing digits are split off, so "interface
                        ' vlan10" becomes "interface vlan 10".
                        Dim dig_index As Integer = Len(cmd)
                        ' Char.IsDigit takes a zero-based index, so dig_index - 2 tests the
                        ' character just before 1-based position dig_index. The last character
                        ' always goes to the number part and each digit immediately before it
                        ' joins it, stopping at the first non-digit.
                        Do While dig_index > 1 AndAlso Char.IsDigit(cmd, dig_index - 2)
                            dig_index = dig_index - 1
                        Loop
                        trimmedcmd = Left(cmd, dig_index - 1)
                        intf = Mid(cmd, dig_index)
                    End If
                    cmdtobesent = trimmedcmd + " " + intf
                Else : cmdtobesent = qrec
                End If
            ElseIf UBound(splitd_cmd) = 2 Then
                If splitd_cmd(0) = "interface" And splitd_cmd(2) = "point-to-point" Then
                    cmd = qrec
                    ' Same split as the two-word case, but cmd is the whole line, so the number
                    ' part keeps the trailing keyword: "interface serial0.1 point-to-point"
                    ' becomes "interface serial 0.1 point-to-point". Without a separator only the
                    ' final character of the line is split off.
                    pos1 = InStr(cmd, "/")
                    pos2 = InStr(cmd, ".")

                    If pos1 > 0 Then
                        intf = Mid(cmd, pos1 - 1)
                        'Here means the command has both slot number and port number
                        trimmedcmd = Left(cmd, Len(cmd) - Len(intf))
                    ElseIf pos2 > 0 Then
                        intf = Mid(cmd, pos2 - 1)
                        'Here means the command has only port number
                        trimmedcmd = Left(cmd, Len(cmd) - Len(intf))
                    Else
                        'Here means the command has neither sl nor po
                        'Extracting the port only
                        trimmedcmd = Left(cmd, Len(cmd) - 1)
                        intf = Right(cmd, 1)
                    End If
                    cmdtobesent = trimmedcmd + " " + intf
                ElseIf splitd_cmd(0) = "show" And splitd_cmd(1) = "interfaces" And splitd_cmd(2) <> "trunk" And UBound(splitd_cmd) = 2 Then
                    cmd = qrec
                    pos1 = InStr(cmd, "/")
                    pos2 = InStr(cmd, ".")
                    If pos1 > 0 Then
                        intf = Mid(cmd, pos1 - 1)
                        'Here means the command has both slot number and port number
                        trimmedcmd = Left(cmd, Len(cmd) - Len(intf))
                    ElseIf pos2 > 0 Then
                        intf = Mid(cmd, pos2 - 1)
                        'Here means the command has only port number
                        trimmedcmd = Left(cmd, Len(cmd) - Len(intf))
                    Else
                        'Here means the command has neither sl nor po
                        'Extracting the port only
                        trimmedcmd = Left(cmd, Len(cmd) - 1)
                        intf = Right(cmd, 1)
                    End If
                    cmdtobesent = trimmedcmd + " " + intf
                Else : cmdtobesent = qrec
                End If
            Else : cmdtobesent = qrec
            End If

        Else : cmdtobesent = qrec
        End If
        Return cmdtobesent
    End Function
#End Region
#Region "The following function is used to check the database for executing 'do command' UPTO first level START"
    ''' <summary>
    ''' Looks up query_rec as a prefix of a first-level command at the "#" prompt on the current
    ''' device, then applies it, switches mode, or reports it missing or ambiguous through
    ''' CommandFound and AmbiguousCommand. The same query runs up to three times, to count, to read
    ''' the full command into CommandWords(0), and to act, so each read sees the single matching
    ''' row.
    ''' </summary>
    Private Sub condtocheck_docommandinfirstlevel()
        rval = 0
        CommandFound = False
        AmbiguousCommand = False
        cmdstatus = False
        incompcmd = False
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim datareader1 As OleDbDataReader
        Dim commandcount As Integer
        Dim endkeyword, condsql As String
        ' This local rvbles hides the module-level array, so values gathered here go straight to
        ' the call and leave the shared array the other checks fill unchanged.
        Dim rvbles() As String
        Dim prp As String = "#"
        Dim pos As Integer = InStr(query_rec, " ")
        ' query_rec is rewritten in place: quotes are doubled, each "[" becomes two quotes and "%"
        ' is appended for a prefix LIKE, so callers see the escaped pattern afterwards.
        query_rec = Replace(query_rec, "'", "''")
        query_rec = Replace(query_rec, "[", "''")
        query_rec = query_rec & "%"
        endkeyword = "end_cmd"
        commandcount = 0
        cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & query_rec & "' and commandprompt = '" & prp & "' And ref = " & dev_used_ind & " ", Connection)
        datareader = cmd.ExecuteReader()
        While datareader.Read()
            commandcount = commandcount + 1
        End While
        datareader.Close()
        ' Exactly one matching row is needed to act; a prefix fitting two or more rows is reported
        ' as ambiguous rather than guessed.
        If commandcount = 0 Then
            CommandFound = False 'No such commands are available in the database
        ElseIf commandcount >= 2 Then
            'Means ambigious command typed by the user . Hence return the command error as such
            CommandFound = True
            AmbiguousCommand = True
        Else
            cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & query_rec & "' and commandprompt = '" & prp & "' And ref = " & dev_used_ind & " ", Connection)
            datareader = cmd.ExecuteReader()
            datareader.Read()
            CommandFound = True 'Means there is the command in the database which user assumed it has.
            CommandWords(0) = datareader(3)
            datareader.Close()
        End If
        If (CommandFound = True And AmbiguousCommand = False) Then
            cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & query_rec & "' and commandprompt = '" & prp & "' And ref = " & dev_used_ind & " ", Connection)
            datareader = cmd.ExecuteReader()
            datareader.Read()
            Dim conres As Integer
            ' Column 13 marks a command finished by an end_cmd row in tblsublabcmds1; incompcmd
            ' stays True unless that row exists.
            If datareader(13) Then
                incompcmd = True
                tblind(0) = datareader(0)
                cmd = New OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like '" & endkeyword & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & ") ", Connection)
                datareader1 = cmd.ExecuteReader()
                If (datareader1.HasRows) Then
                    datareader1.Read()
                    incompcmd = False
                    ' The end_cmd row's settings are read as at the second level: count in column
                    ' 3, values in columns 4 to 6 and then 11.
                    If datareader1(2) = True Then
                        conres = datareader1(3)
                        ReDim rvbles(conres - 1)
                        Dim i As Integer = 4
                        Dim splitrvblescnt As Integer = 0
                        Dim m As Integer
                        For m = 0 To conres - 1

                            If i > 6 Then
                                rvbles(splitrvblescnt) = datareader1(11)
                                Exit For
                            End If
                            rvbles(splitrvblescnt) = datareader1(i)

                            splitrvblescnt = splitrvblescnt + 1
                            i = i + 1
                        Next
                        Dim cmdstring As String
                        cmdstring = CommandWords(0)
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(rvbles, cmdstring)
                        Else : ConfigureDevice(rvbles, cmdstring)
                        End If
                    End If
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                End If
                datareader1.Close()
            ElseIf datareader(5) Then
                'Here incomplete command so it assigns the preprompt  to the global variable 
                cmdstatus = True
                prompt = datareader(4)
                response = datareader(14)
                rcommand = datareader(3)

                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If

                ' Column 6 marks a mode command that also carries settings; the count is in column
                ' 9 and values in columns 10 to 12 then 17, so a count of 4 reads columns 10, 11,
                ' 12 and 17.
                If datareader(6) Then

                    Dim cmdstring As String
                    cmdstring = datareader(3)
                    conres = datareader(9)
                    ReDim rvbles(conres - 1)
                    Dim i As Integer = 10
                    Dim splitrvblescnt As Integer = 0
                    Dim m As Integer
                    For m = 0 To conres - 1

                        If i > 12 Then
                            rvbles(splitrvblescnt) = datareader(17)
                            Exit For
                        End If
                        rvbles(splitrvblescnt) = datareader(i)

                        splitrvblescnt = splitrvblescnt + 1
                        i = i + 1
                    Next
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, cmdstring)
                    Else : ConfigureDevice(rvbles, cmdstring)
                    End If
                End If
            Else
                'In this case the command should be valid command but incomplete command so dnt do anything in this case 
            End If
            datareader.Close()
        Else
        End If
    End Sub

#End Region
#Region "This sub is used to configure from configuration level upto all possible levels but there is 'end' command at the end CHECK START"
    ''' <summary>
    ''' Applies the first row of strsql, expected to be an end_cmd row, with con_query as the
    ''' command text, then sets prompttemp back and clears interface types like the other end
    ''' checks. Read runs before HasRows is tested; on an empty result it just returns False and
    ''' nothing else happens.
    ''' </summary>
    Private Sub condtocheck_endcommand(ByVal strsql As String, ByVal prompttemp As String, ByVal con_query As String)
        Dim cmd As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim intglvar1, intglvar2 As Integer
        Dim conres As Integer = 0
        cmd = New OleDbCommand(strsql, Connection)
        datareader = cmd.ExecuteReader()
        datareader.Read()
        If (datareader.HasRows) Then
            incompcmd = False
            If datareader(2) = True Then
                conres = datareader(3)
                ReDim rvbles(conres - 1)
                intglvar1 = 4
                intglvar2 = 0
                Dim m As Integer
                For m = 0 To conres - 1
                    If intglvar1 > 6 Then
                        rvbles(intglvar2) = datareader(11)
                        Exit For
                    End If
                    rvbles(intglvar2) = datareader(intglvar1)

                    intglvar2 = intglvar2 + 1
                    intglvar1 = intglvar1 + 1
                Next
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, con_query)
                Else : ConfigureDevice(rvbles, con_query)
                End If
            End If
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If

            If prompt <> "(config-if-range)#" Then
                Dim n As Integer
                For n = 1 To 12
                    ifacetype_range(n) = "nill" 'Reinitializing the interface type array to nill
                Next
            End If
        End If
        datareader.Close()

    End Sub

#End Region

End Module
