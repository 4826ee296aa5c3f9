Partial Module modswitchsim

    ''' <summary>
    ''' Checks tblsublabcmds6 for an end_cmd row under the node in tblind(5). If one exists, its
    ''' values are applied and the prompt moves to prompttemp.
    ''' </summary>
    Private Sub checkfor_endcmd_inseventhlevel(ByVal prompttemp As String)
        Dim iii As Integer
        Dim con_count As Integer
        Dim rvbles_count As Integer
        Dim checkforendcmd_rdr As OleDb.OleDbDataReader
        Dim chk_full_command As String
        Dim end_cmd_txt As String

        ' A child row whose command is end_cmd marks that the path matched so far may end here,
        ' and it carries the values to apply.
        end_cmd_txt = "end_cmd"
        ' Each nested SELECT ties a level to the node chosen one level up through tblind, and the
        ' innermost one ties the root entry to dev_used_ind. Only entries under the exact path
        ' already matched for this device can be found.
        Dim check_endcmd_sqlstatement = "SELECT * From tblsublabcmds6 " _
                                & "WHERE tblsublabcmds6.command like '" & end_cmd_txt & "' and ref in " _
                                & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " _
                                & "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in " _
                                & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " _
                                & "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in " _
                                & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " _
                                & "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " _
                                & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " _
                                & "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " _
                                & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " _
                                & "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " _
                                & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))"

        Dim checkforendcmd_cmd As New OleDb.OleDbCommand(check_endcmd_sqlstatement, Connection)
        checkforendcmd_rdr = checkforendcmd_cmd.ExecuteReader()

        If checkforendcmd_rdr.HasRows = True Then   'we did find something so we are at the end of a command, so now check what variables we need and configure
            checkforendcmd_rdr.Read()
            incompcmd = False
            If checkforendcmd_rdr(2) = True Then  'check that we have variable need for end_cmd?
                rvbles_count = CInt(checkforendcmd_rdr(3)) 'find out how many variable we need from field rvble
                ' A count of 0 gives ReDim an upper bound of -1, which makes an empty array, and
                ' the loop below then runs no times.
                ReDim rvbles(rvbles_count - 1)
                con_count = 4 'the first variables connected to command is in field con_5
                iii = 0
                ' Columns 4, 5 and 6 fill the first three slots, and the fourth slot always comes
                ' from column 11 and ends the loop. For a count of 5, slots 0 to 2 hold columns 4
                ' to 6, slot 3 holds column 11 and slot 4 stays Nothing. For a count of 2, only
                ' columns 4 and 5 are used.
                For g As Integer = 0 To rvbles_count - 1
                    If con_count > 6 Then 'con_5 to con_10
                        rvbles(iii) = checkforendcmd_rdr(11) 'field con_11 holds the variable that will be typed by user
                        Exit For
                    Else
                        rvbles(iii) = checkforendcmd_rdr(con_count) 'build the rvbles array to send to configure device
                        iii = iii + 1
                        con_count = con_count + 1
                    End If
                Next
                ' The string is built from the stored words in CommandWords, so it holds full
                ' keywords, not abbreviations.
                chk_full_command = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6)
                ' prompt still holds the mode the command was typed in, because it is replaced by
                ' prompttemp only afterwards. The routing therefore follows the current mode, not
                ' the mode the command leads to.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then 'if we are in interface config mode and device 2 is not used
                    add_int_details(rvbles, chk_full_command)
                Else
                    'send command and values array to be configured on the device
                    ConfigureDevice(rvbles, chk_full_command)
                End If
            End If
            ' Prompt and interface state change only when an end_cmd row was found. Otherwise both
            ' stay as they were and incompcmd keeps whatever the caller set.
            prompt = prompttemp  'the real prompt for the device
            'if we are NOT in interface_config mode prompt then we set ifacetype=nill
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then ifacetype = "nill"
            ' Only slots 1 to 12 are reset, so slot 0 of ifacetype_range is never touched here.
            If prompt <> "(config-if-range)#" Then
                For k As Integer = 1 To 12
                    ifacetype_range(k) = "nill"
                Next
            End If
        End If
        checkforendcmd_rdr.Close()
    End Sub

    ''' <summary>
    ''' Matches the seventh typed word against tblsublabcmds6 entries under the path held in
    ''' tblind(0) to tblind(5). It then reports ambiguity, descends, applies the command, or marks
    ''' it incomplete.
    ''' </summary>
    Private Sub checkthecommand_inseventhlevel(ByVal cmdtyped As String, ByVal prompttemp As String)

        Dim rowscount As Integer = 0
        Dim full_curr_cmd As String
        Dim sqlparameter_checkvar As String
        Dim iii As Integer
        Dim con_count As Integer
        Dim rvbles_count As String
        Dim checkfcmdrdr As OleDb.OleDbDataReader

        sqlparameter_checkvar = "<%"

        ' The appended % makes this a prefix match, so "sh" finds every entry at this level
        ' beginning with "sh". A word typed in full is taken as that entry even when another entry
        ' here starts with the same letters.
        Dim exactword As String = ""
        cmdtyped = cmdtyped & "%"
        'find if the cmd typed exist in this command mode
        CommandFound = False

        Dim checkifcommandfnd_sqlstatement = "SELECT * From tblsublabcmds6 " _
                                & "WHERE tblsublabcmds6.command like ? and ref in " _
                                & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " _
                                & "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" _
                                & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " _
                                & "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in " _
                                & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " _
                                & "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " _
                                & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " _
                                & "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " _
                                & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " _
                                & "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " _
                                & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) "
        Dim checkifcommandfnd_cmd As New OleDb.OleDbCommand(checkifcommandfnd_sqlstatement, Connection)
        ' OleDb binds ? placeholders by position, not by name, so this value must stay the only
        ' parameter in the statement.
        checkifcommandfnd_cmd.Parameters.AddWithValue("@cmdtyped", cmdtyped)
        checkfcmdrdr = checkifcommandfnd_cmd.ExecuteReader

        ' Rows are read to count them: 0 means not found, 1 means unique, and 2 or more means
        ' ambiguous unless one of them equals the typed word.
        Do While checkfcmdrdr.Read()
            rowscount = rowscount + 1
            If String.Equals(CStr(checkfcmdrdr(1)), cmdtyped.Substring(0, cmdtyped.Length - 1), StringComparison.OrdinalIgnoreCase) Then exactword = CStr(checkfcmdrdr(1))
        Loop
        checkfcmdrdr.Close()
        If rowscount >= 2 And exactword <> "" Then
            cmdtyped = exactword
            rowscount = 1
        End If

        ' When no keyword matched, only rows whose command begins with "<" are passed on, so the
        ' typed word can still be tested against those entries.
        If rowscount = 0 Then
            CommandFound = False
            'check for variables conditions - if we get a cmd that is not there
            checkthecondwhen_iiszero_forseventhlevel("SELECT * From tblsublabcmds6 " _
                                & "WHERE tblsublabcmds6.command like '" & sqlparameter_checkvar & "' and ref in" _
                                & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " _
                                & "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" _
                                & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " _
                                & "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in" _
                                & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " _
                                & "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" _
                                & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " _
                                & "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " _
                                & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " _
                                & "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" _
                                & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) ", prompttemp)

        ElseIf rowscount >= 2 Then   'we have found ambiguous command
            ' On two or more prefix matches, matching stops here. CommandFound is set together
            ' with AmbiguousCommand, and nothing is applied and the prompt stays unchanged.
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Exit Sub

        ElseIf rowscount = 1 Then

            ' The first reader was read to the end just to count rows and then closed, and an
            ' OleDb data reader cannot rewind, so the same query runs again to fetch the single
            ' matching row.
            Dim checkifcommandfnd1_cmd As New OleDb.OleDbCommand(checkifcommandfnd_sqlstatement, Connection)
            checkifcommandfnd1_cmd.Parameters.AddWithValue("@cmdtyped", cmdtyped)
            checkfcmdrdr = checkifcommandfnd1_cmd.ExecuteReader
            checkfcmdrdr.Read()
            'GET THE COMMAND WE HAVE FOUND
            CommandWords(6) = checkfcmdrdr(1)
            ' Column 0 is this row's tbl_index. Every deeper query filters its parent chain
            ' through tblind, so this must be set before descending or checking for end_cmd.
            tblind(6) = checkfcmdrdr(0)

            'check if we have variable in the command
            'since the cmd that we put exist as is in the tbl then we check if it needs variable or not
            If checkfcmdrdr(7) = True And UBound(cmdtypedsplit) > 6 Then
                ' The found entry needs another word and more words were typed, so matching
                ' continues with cmdtypedsplit(7), which the next level decides.
                CommandFound = False
                'if the cmd found needs a variable and the cmdtyped is more than cmdfond then we check against the next level
                checkthecommand_ineighthlevel(cmdtypedsplit(7), prompttemp)
            ElseIf checkfcmdrdr(7) = False And UBound(cmdtypedsplit) = 6 Then  'if the cmd we found dont need any variable and the cmdtyped is the same cmd then we execute

                ' A null response column gives an empty response instead of DBNull.
                response = IIf(IsDBNull(checkfcmdrdr(8)), "", checkfcmdrdr(8)) 'GIVE RESPONSE VALUE IF .. VALUE FROM DB
                'what variables we need - the necessary not more
                If checkfcmdrdr(2) = True Then  'check that we have variable need for this
                    rvbles_count = checkfcmdrdr(3)    'find out how many variable we need from field rvble
                    ReDim rvbles(rvbles_count - 1)
                    con_count = 4 'the first variables connected to command is in field con_5
                    iii = 0
                    For g As Double = 0 To rvbles_count - 1
                        If con_count > 6 Then 'con_5 to con_10
                            rvbles(iii) = checkfcmdrdr(11) 'field con_11 holds the variable that will be typed by user
                            Exit For
                        Else
                            rvbles(iii) = checkfcmdrdr(con_count) 'build the rvbles array to send to configure device
                            iii = iii + 1
                            con_count = con_count + 1
                        End If
                    Next

                    full_curr_cmd = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6)
                    ' prompt is tested before it is replaced by prompttemp, so routing follows the
                    ' mode the command was typed in.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then 'if we are in interface config mode and device 2 is not used
                        add_int_details(rvbles, full_curr_cmd)
                    Else
                        'send command and values array to be configured on the device
                        ConfigureDevice(rvbles, full_curr_cmd)
                    End If
                End If

                CommandFound = True
                incompcmd = False
                cmdstatus = True
                ' The prompt switches only after the command has been applied in full.
                prompt = prompttemp  'the real prompt for the device
                'if we are NOT in interface_config mode prompt then we set ifacetype=nill
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then ifacetype = "nill"
                If prompt <> "(config-if-range)#" Then
                    For G As Integer = 1 To 12
                        ifacetype_range(G) = "nill"
                    Next
                End If
            ElseIf checkfcmdrdr(7) = True And UBound(cmdtypedsplit) <= 6 Then   'the command found needs variable and we have reached the end of it=> ask for it
                CommandFound = True
                cmdstatus = True
                ' incompcmd is raised before the end_cmd lookup. The lookup clears it only when an
                ' end_cmd row exists under this node, so without such a row the command is
                ' reported as incomplete.
                incompcmd = True
                tblind(6) = checkfcmdrdr(0)
                checkfor_endcmd_ineighthlevel(prompttemp)
            End If

        End If
        checkfcmdrdr.Close()
    End Sub

    ''' <summary>
    ''' Checks tblsublabcmds7 for an end_cmd row under the node in tblind(6). If one exists, its
    ''' values are applied with a command string of eight words.
    ''' </summary>
    Private Sub checkfor_endcmd_ineighthlevel(ByVal prompttemp As String)
        Dim iii As Integer
        Dim con_count As Integer
        Dim rvbles_count As Integer
        Dim checkforendcmd_rdr As OleDb.OleDbDataReader
        Dim chk_full_command As String
        Dim end_cmd_txt As String

        end_cmd_txt = "end_cmd"
        Dim check_endcmd_sqlstatement = "SELECT * From tblsublabcmds7 " _
                                & "WHERE tblsublabcmds7.command like '" & end_cmd_txt & "' and ref in " _
                                & "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 " _
                                & "WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in " _
                                & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " _
                                & "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in " _
                                & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " _
                                & "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in " _
                                & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " _
                                & "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " _
                                & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " _
                                & "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " _
                                & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " _
                                & "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " _
                                & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))) "

        Dim checkforendcmd_cmd As New OleDb.OleDbCommand(check_endcmd_sqlstatement, Connection)
        checkforendcmd_rdr = checkforendcmd_cmd.ExecuteReader()

        If checkforendcmd_rdr.HasRows = True Then   'we did find something so we are at the end of a command, so now check what variables we need and configure
            checkforendcmd_rdr.Read()
            incompcmd = False
            If checkforendcmd_rdr(2) = True Then  'check that we have variable need for end_cmd?
                rvbles_count = CInt(checkforendcmd_rdr(3)) 'find out how many variable we need from field rvble
                ReDim rvbles(rvbles_count - 1)
                con_count = 4 'the first variables connected to command is in field con_5
                iii = 0
                For g As Integer = 0 To rvbles_count - 1
                    If con_count > 6 Then 'con_5 to con_10
                        rvbles(iii) = checkforendcmd_rdr(11) 'field con_11 holds the variable that will be typed by user
                        Exit For
                    Else
                        rvbles(iii) = checkforendcmd_rdr(con_count) 'build the rvbles array to send to configure device
                        iii = iii + 1
                        con_count = con_count + 1
                    End If
                Next
                chk_full_command = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then 'if we are in interface config mode and device 2 is not used
                    add_int_details(rvbles, chk_full_command)
                Else
                    'send command and values array to be configured on the device
                    ConfigureDevice(rvbles, chk_full_command)
                End If
            End If
            prompt = prompttemp  'the real prompt for the device
            'if we are NOT in interface_config mode prompt then we set ifacetype=nill
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then ifacetype = "nill"
            If prompt <> "(config-if-range)#" Then
                For k As Integer = 1 To 12
                    ifacetype_range(k) = "nill"
                Next
            End If
        End If
        checkforendcmd_rdr.Close()
    End Sub

    ''' <summary>
    ''' Matches the eighth typed word against tblsublabcmds7 entries under the path held in
    ''' tblind(0) to tblind(6). It follows the same outcomes as the seventh level.
    ''' </summary>
    Private Sub checkthecommand_ineighthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)

        Dim rowscount As Integer = 0
        Dim full_curr_cmd As String
        Dim sqlparameter_checkvar As String
        Dim iii As Integer
        Dim con_count As Integer
        Dim rvbles_count As String
        Dim checkfcmdrdr As OleDb.OleDbDataReader

        sqlparameter_checkvar = "<%"

        ' The appended % makes this a prefix match, so a word typed in full is taken as that
        ' entry even when another entry at this level starts with the same letters.
        Dim exactword As String = ""
        cmdtyped = cmdtyped & "%"
        'find if the cmd typed exist in this command mode
        CommandFound = False

        Dim checkifcommandfnd_sqlstatement = "SELECT * From tblsublabcmds7 " _
                                & "WHERE tblsublabcmds7.command like ? and ref in" _
                                & "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 " _
                                & "WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" _
                                & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " _
                                & "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" _
                                & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " _
                                & "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in" _
                                & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " _
                                & "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" _
                                & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " _
                                & "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" _
                                & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " _
                                & "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" _
                                & "(SELECT tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
        Dim checkifcommandfnd_cmd As New OleDb.OleDbCommand(checkifcommandfnd_sqlstatement, Connection)
        checkifcommandfnd_cmd.Parameters.AddWithValue("@cmdtyped", cmdtyped)
        checkfcmdrdr = checkifcommandfnd_cmd.ExecuteReader

        Do While checkfcmdrdr.Read()
            rowscount = rowscount + 1
            If String.Equals(CStr(checkfcmdrdr(1)), cmdtyped.Substring(0, cmdtyped.Length - 1), StringComparison.OrdinalIgnoreCase) Then exactword = CStr(checkfcmdrdr(1))
        Loop
        checkfcmdrdr.Close()
        If rowscount >= 2 And exactword <> "" Then
            cmdtyped = exactword
            rowscount = 1
        End If

        ' When no keyword matched, only rows whose command begins with "<" are passed on for
        ' checking.
        If rowscount = 0 Then
            CommandFound = False
            'check for variables conditions - if we get a cmd that is not there
            checkthecondwhen_iiszero_foreighthlevel("SELECT * From tblsublabcmds7 " _
                                & "WHERE tblsublabcmds7.command like '" & sqlparameter_checkvar & "' and ref in" _
                                & "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 " _
                                & "WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in" _
                                & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " _
                                & "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in" _
                                & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " _
                                & "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in" _
                                & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " _
                                & "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" _
                                & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " _
                                & "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" _
                                & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " _
                                & "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" _
                                & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) ", prompttemp)

        ElseIf rowscount >= 2 Then   'we have found ambiguous command
            ' On two or more prefix matches, matching stops here. Nothing is applied and the
            ' prompt stays unchanged.
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Exit Sub

        ElseIf rowscount = 1 Then

            ' The first reader was read to the end just to count rows and then closed, so the same
            ' query runs again to fetch the single matching row.
            Dim checkifcommandfnd1_cmd As New OleDb.OleDbCommand(checkifcommandfnd_sqlstatement, Connection)
            checkifcommandfnd1_cmd.Parameters.AddWithValue("@cmdtyped", cmdtyped)
            checkfcmdrdr = checkifcommandfnd1_cmd.ExecuteReader
            checkfcmdrdr.Read()
            'GET THE COMMAND WE HAVE FOUND
            CommandWords(7) = checkfcmdrdr(1)
            ' Column 0 is this row's tbl_index. The ninth-level queries filter their parent chain
            ' through tblind(7), so it must be set before descending.
            tblind(7) = checkfcmdrdr(0)

            'check if we have variable in the command
            'since the cmd that we put exist as is in the tbl then we check if it needs variable or not
            If checkfcmdrdr(7) = True And UBound(cmdtypedsplit) > 7 Then
                ' The found entry needs another word and more words were typed, so matching
                ' continues with cmdtypedsplit(8) at the ninth level.
                CommandFound = False
                'if the cmd found needs a variable and the cmdtyped is more than cmdfond then we check against the next level
                checkthecommand_inninethlevel(cmdtypedsplit(8), prompttemp)
            ElseIf checkfcmdrdr(7) = False And UBound(cmdtypedsplit) = 7 Then  'if the cmd we found dont need any variable and the cmdtyped is the same cmd then we execute

                response = IIf(IsDBNull(checkfcmdrdr(8)), "", checkfcmdrdr(8)) 'GIVE RESPONSE VALUE IF .. VALUE FROM DB
                'what variables we need - the necessary not more
                If checkfcmdrdr(2) = True Then  'check that we have variable need for this
                    rvbles_count = checkfcmdrdr(3)    'find out how many variable we need from field rvble
                    ReDim rvbles(rvbles_count - 1)
                    con_count = 4 'the first variables connected to command is in field con_5
                    iii = 0
                    For g As Double = 0 To rvbles_count - 1
                        If con_count > 6 Then 'con_5 to con_10
                            rvbles(iii) = checkfcmdrdr(11) 'field con_11 holds the variable that will be typed by user
                            Exit For
                        Else
                            rvbles(iii) = checkfcmdrdr(con_count) 'build the rvbles array to send to configure device
                            iii = iii + 1
                            con_count = con_count + 1
                        End If
                    Next

                    full_curr_cmd = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then 'if we are in interface config mode and device 2 is not used
                        add_int_details(rvbles, full_curr_cmd)
                    Else
                        'send command and values array to be configured on the device
                        ConfigureDevice(rvbles, full_curr_cmd)
                    End If
                End If

                CommandFound = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp  'the real prompt for the device
                'if we are NOT in interface_config mode prompt then we set ifacetype=nill
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then ifacetype = "nill"
                If prompt <> "(config-if-range)#" Then
                    For G As Integer = 1 To 12
                        ifacetype_range(G) = "nill"
                    Next
                End If
            ElseIf checkfcmdrdr(7) = True And UBound(cmdtypedsplit) <= 7 Then   'the command found needs variable and we have reached the end of it=> ask for it
                CommandFound = True
                cmdstatus = True
                ' incompcmd is raised before the end_cmd lookup. The lookup clears it only when an
                ' end_cmd row exists under this node, so without such a row the command is
                ' reported as incomplete.
                incompcmd = True
                tblind(7) = checkfcmdrdr(0)
                checkfor_endcmd_inninethlevel(prompttemp)
            End If

        End If
        checkfcmdrdr.Close()
    End Sub

    ''' <summary>
    ''' Checks tblsublabcmds8 for an end_cmd row under the node in tblind(7). If one exists, its
    ''' values are applied with a command string of nine words.
    ''' </summary>
    Private Sub checkfor_endcmd_inninethlevel(ByVal prompttemp As String)
        Dim iii As Integer
        Dim con_count As Integer
        Dim rvbles_count As Integer
        Dim checkforendcmd_rdr As OleDb.OleDbDataReader
        Dim chk_full_command As String
        Dim end_cmd_txt As String

        end_cmd_txt = "end_cmd"
        Dim check_endcmd_sqlstatement = "SELECT * From tblsublabcmds8 " _
                                & "WHERE tblsublabcmds8.command like '" & end_cmd_txt & "' and ref in " _
                                & "(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 " _
                                & "WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in " _
                                & "(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 " _
                                & "WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in " _
                                & "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " _
                                & "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in " _
                                & "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " _
                                & "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in " _
                                & "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " _
                                & "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " _
                                & "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " _
                                & "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " _
                                & "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " _
                                & "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " _
                                & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))))) "

        Dim checkforendcmd_cmd As New OleDb.OleDbCommand(check_endcmd_sqlstatement, Connection)
        checkforendcmd_rdr = checkforendcmd_cmd.ExecuteReader()

        If checkforendcmd_rdr.HasRows = True Then   'we did find something so we are at the end of a command, so now check what variables we need and configure
            checkforendcmd_rdr.Read()
            incompcmd = False
            If checkforendcmd_rdr(2) = True Then  'check that we have variable need for end_cmd?
                rvbles_count = CInt(checkforendcmd_rdr(3)) 'find out how many variable we need from field rvble
                ReDim rvbles(rvbles_count - 1)
                con_count = 4 'the first variables connected to command is in field con_5
                iii = 0
                For g As Integer = 0 To rvbles_count - 1
                    If con_count > 6 Then 'con_5 to con_10
                        rvbles(iii) = checkforendcmd_rdr(11) 'field con_11 holds the variable that will be typed by user
                        Exit For
                    Else
                        rvbles(iii) = checkforendcmd_rdr(con_count) 'build the rvbles array to send to configure device
                        iii = iii + 1
                        con_count = con_count + 1
                    End If
                Next
                chk_full_command = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And (dev_used_ind <> 2) Then 'if we are in interface config mode and device 2 is not used
                    add_int_details(rvbles, chk_full_command)
                Else
                    'send command and values array to be configured on the device
                    ConfigureDevice(rvbles, chk_full_command)
                End If
            End If
            prompt = prompttemp  'the real prompt for the device
            'if we are NOT in interface_config mode prompt then we set ifacetype=nill
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then ifacetype = "nill"
            If prompt <> "(config-if-range)#" Then
                For k As Integer = 1 To 12
                    ifacetype_range(k) = "nill"
                Next
            End If
        End If
        checkforendcmd_rdr.Close()
    End Sub

End Module
