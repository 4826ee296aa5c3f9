' Checks and completes a typed command line for a simulated switch CLI, using an Access database
' opened through Jet OLE DB. Tables commands1 to commands4 hold the command words for each level,
' and each row's ref column points to its parent's cmd_index. procto_accdatabase must open
' Connection first. command_complete then normalises the line into the module-level
' cmd_typed_split and descends one level per word. At each level, a prefix query either fully
' checks a word that has more words after it, or completes the last word. Rows whose command
' starts with "<" stand for typed values. The commands() and cmdindex() arrays carry each level's
' match down to the next query.
Partial Module modsim
    ''' <summary>
    ''' Current command mode. It filters commands1 rows by their commandmode column, and the value
    ''' "om" makes command_complete put "omcmd " in front of the line.
    ''' </summary>
    Public mode As String
    Public cmd_response As String
    ''' <summary>
    ''' Set by the full-word checks at levels two and three to "", "Command Not Found" or "Ambigiuos
    ''' Command". It can differ from the string that command_complete returns.
    ''' </summary>
    Public cmd_status As String
    ''' <summary>
    ''' Words of the line being checked, shared by every level check. After command_complete
    ''' rebuilds the line, index n is looked up in table commands(n+1).
    ''' </summary>
    Public cmd_typed_split() As String
    ''' <summary>
    ''' Equals UBound of the split minus one: -1 for one word, 0 for two words, 1 for three. At
    ''' level n, a value of n-1 means the next word is the last one and is prefix-completed. A value
    ''' of n or more means that word has others after it and gets the full check.
    ''' </summary>
    Private cmd_typed_words As Integer
    ''' <summary>
    ''' First word of the raw line. When it is "edit", a row flagged leaf_stmt is not offered as a
    ''' completion.
    ''' </summary>
    Private cmd_edit As String
    Private ping_host As Boolean
    Private intHierMinInd As Integer
    Private statementpathcheck As Boolean
    Public ping_res_display As Boolean
    Public telnet_res_display As Boolean
    Public DestinationIp As String
    Public tel_dot_num As Integer
    Public tel_dot_max As Integer
    Private configured As Boolean
    Private cmds_show() As String
    Private Hlp_CmdMid As Boolean
    Private cmd_help As String
    Public cmdhis_time() As String
    Public CmdHistory() As String
    Private blnCommited As Boolean
    Private config_load As Boolean
    Public up_config As Boolean
    Public cmd_banner_backup As String
    Public from_up As Boolean
    Public from_down As Boolean
    Public del_response As Boolean
    Private src_dev As String
    Private ip_next As String
    Private ip_prev As String
    Private ip_current As String
    Private currentip_index As Integer
    Private path_intiindex As Integer
    Private all_paths() As String
    Private all_paths_ind() As String
    Private src_ipaddress() As String
    Private path() As String
    Private used_ip() As String
    Private temp_path() As String
    Private path_exists As Boolean
    Private IpAddress() As String
    Private leaset_path_end As Integer
    Private stripaddarr() As String
    Private deviceinfoarr() As String
    Private stripvaddr As String
    Private strentaddr As String
    Private prflen As Integer
    Private ipv6ping As Boolean
    Private in_check As Boolean
    Private source_ip As String
    Public config_modified As Boolean
    Public cmd_banner As String
    Public system_device As String
    Public user_device As String
    Public user_host As String
    Public cli_prompt As String
    Public prompt As String
    Public device_cat As String
    Public dev_used_ind As Integer
    Public telnet_session As Boolean
    Public guard_band As Integer
    Public poemanage As String
    Public gstrVLinkPair() As String
    Public tel_from_sys_dev As String
    Public tel_from_use_dev As String
    Public strjfilepath As String
    Public not_bkspace As Boolean
    Public ndgmpath As String
    Public net_des As String
    Public pingtraceresponse As String
    Public uparrow_cmd As Integer
    Public not_first_cmd As Boolean
    Public consolertftext As String
    Public lab_name As String
    Public blnlabmanual As Boolean
    Public blnisfrunning As Boolean
    Public blnbutendis As Boolean
    Public gblnnetdgmclose As Boolean
    Public gstrpath As String
    Public gblnopenexp As Boolean
    Public gintlabind As Integer
    Public gblnlabsuccess As Boolean
    Public gintlabcomplete As Integer
    Public strconsoleres1 As String
    Public intlabattemptedcnt As Integer
    ''' <summary>
    ''' Matched command text for each level, filled at indexes 0 to 2 by the checks below.
    ''' command_complete clears indexes 0 to 9 at the start of every line.
    ''' </summary>
    Public commands(10) As String
    ''' <summary>
    ''' cmd_index of the row matched at each level. Each deeper query nests the earlier entries to
    ''' pick child rows, so an entry must be set before descending past its level.
    ''' </summary>
    Private cmdindex(10) As Integer
    Private cmd_smae_hier(10) As Boolean
    Private blnLeafStmt(10) As Boolean
    Private routvbles(3) As String
    Public top_levelcmds(4) As String
    Public user_System_devices_map(5, 1) As String
    Public strparentnode As String = ""
    Public gintprevlabind As Integer = 0
    ''' <summary>
    ''' Returns gstrpath, the folder holding the database file. Callers join it into a path string.
    ''' </summary>
    Public Function App_path() As Object
        Return gstrpath
    End Function
    ''' <summary>
    ''' Opens the module-wide Connection on junos_switchsim.mdb in the App_path folder. Every lookup
    ''' below runs its queries on this connection, so this must run before command_complete. An
    ''' exception while opening is caught and not reported.
    ''' </summary>
    Public Sub procto_accdatabase()
        Try
            Connection = New OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DATABASE_PASSWORD")
            Connection.Open()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opened by procto_accdatabase and then reused by every query in this module.
    ''' </summary>
    Public Connection As OleDb.OleDbConnection
    Public Function CheckValidate(ByVal strFindin As String) As Boolean
        Dim re As New System.Text.RegularExpressions.Regex("^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|25[0-5]|2[0-4]\d)$")
        ' Starts True and is cleared only when the pattern fails, so an empty string gives False.
        CheckValidate = True
        If re.IsMatch(strFindin) Then

        Else
            CheckValidate = False
        End If
    End Function
    ''' <summary>
    ''' Walks the typed line level by level against tables commands1 to commands4. The result is a
    ''' completed word, "Identifier", "Ambigiuos Command", "Command Not Found" or empty. The second-
    ''' and third-level full checks report a word not found in cmd_status only.
    ''' </summary>
    Function command_complete(ByVal cmd_typed_banner As String, ByVal cmd_typed As String) As String
        Dim match_found As Boolean
        Dim cmd_line As String
        Dim cmd_typed_split() As String
        Dim cmd_help_split() As String
        Dim cmd_help_replace As String
        Dim cmd_typed_help_split() As String
        Dim i As Integer
        ' Overwritten by the empty string a few lines below, so a path that sets no later result
        ' returns "".
        command_complete = "Command Not Found"
        cmd_response = ""
        ' Clears the matches left by an earlier line, so deeper queries do not pick up a stale
        ' cmd_index. Entry 10 is not cleared.
        For i = 0 To 9
            commands(i) = ""
            cmdindex(i) = 0
        Next
        ' In mode "om" the prefix becomes word 0, so dropping word 0 below keeps every word the
        ' user typed. In other modes the banner's own first word is dropped and survives only as
        ' cmd_edit.
        If mode = "om" Then
            cmd_typed_banner = "omcmd " + cmd_typed_banner
        End If
        command_complete = ""
        ' Doubles each apostrophe so the words can sit inside the quoted SQL literals that the
        ' level checks build. For example, it's becomes it''s.
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''")
        modsim.cmd_typed_split = Split(cmd_typed_banner, " ")

        ' Read before the line is rebuilt, so in mode "om" this holds "omcmd" and is never "edit".
        cmd_edit = modsim.cmd_typed_split(0)

        ' The branch depends on cmd_typed, not on the banner. A single word goes to the
        ' first-level fill helpers, and anything containing a space goes through the table walk.
        If InStr(cmd_typed, " ") = 0 Then
            match_found = procto_fillfirstlevelcommand(cmd_typed)
            If match_found = True Then
                command_complete = Cmd_Fill_Level1(cmd_typed)
                match_found = False
            Else
                command_complete = "Command Not Found"
            End If
        Else
            ' Rejoins words 1 onward with single spaces. Word 0 takes no part in the walk.
            cmd_typed_banner = modsim.cmd_typed_split(1)
            For i = 2 To UBound(modsim.cmd_typed_split)
                cmd_typed_banner = cmd_typed_banner & " " & modsim.cmd_typed_split(i)
            Next

            cmd_line = cmd_typed_banner
            ' A bracketed list is kept as one word by turning its inner spaces into the token
            ' SPACE. For "a [x y]", splitting at "[" gives "a " and "x y]", and splitting at "]"
            ' gives "x y" and "". That yields "a xSPACEy ", and after RTrim "a xSPACEy". Only the
            ' text after the first "[" is used.
            If InStr(cmd_line, "[") <> 0 Then
                cmd_help_split = Split(cmd_typed_banner, "[")
                If InStr(cmd_line, "]") <> 0 Then
                    cmd_typed_help_split = Split(cmd_help_split(1), "]")
                    cmd_help_replace = Replace(cmd_typed_help_split(0), " ", "SPACE")
                    cmd_line = cmd_help_split(0) + cmd_help_replace + " " + cmd_typed_help_split(1)
                    cmd_line = RTrim(cmd_line)
                Else
                    cmd_line = Replace(cmd_line, "[", "")
                    cmd_line = Replace(cmd_line, "]", "")
                End If
                cmd_help_split = Split(cmd_line, " ")

                modsim.cmd_typed_split = Split(cmd_line, " ")
                ' For "a b c", UBound is 2, so cmd_typed_words is 1.
                cmd_typed_words = UBound(modsim.cmd_typed_split) - 1
            Else

                modsim.cmd_typed_split = Split(cmd_typed_banner, " ")
                cmd_help_split = Split(cmd_typed_banner, " ")
                cmd_typed_words = UBound(modsim.cmd_typed_split) - 1
            End If

            ' The walk starts from the first word, and every deeper check reads
            ' modsim.cmd_typed_split as set above.
            command_complete = check_commandin_firstlevel(modsim.cmd_typed_split(0))
        End If

    End Function
    ''' <summary>
    ''' Prefix-matches the first word in commands1 for the current mode where ref equals
    ''' dev_used_ind. It counts the rows, then reruns the query to read the single match. One match
    ''' records its text and cmd_index at level 0. The row's nextlevel flag and cmd_typed_words then
    ''' decide the result: check the second word fully, complete it, accept the line with "", or
    ''' return the full first word.
    ''' </summary>
    Private Function check_commandin_firstlevel(ByVal cmdtyped As String) As String
        ' Appending % makes LIKE a prefix match, so "sh" finds "show". If two commands start with
        ' the typed text, the count is 2 and the result is ambiguous.
        cmdtyped = cmdtyped & "%"
        Dim cmd_typed_mode As String
        Dim match_count As Integer
        match_count = 0
        cmd_typed_mode = "SELECT * From commands1 WHERE command like '" & cmdtyped & "' and commandmode = '" & mode & "' and ref=" & dev_used_ind
        Dim command As New OleDb.OleDbCommand(cmd_typed_mode, Connection)
        Dim dtreader As OleDb.OleDbDataReader = command.ExecuteReader()

        ' Rows are read here only to count them. A forward-only reader cannot rewind, so it is
        ' closed and the query executed again to read the match.
        While dtreader.Read()
            match_count = match_count + 1
        End While
        dtreader.Close()
        If match_count = 0 Then
            check_commandin_firstlevel = "Command Not Found"
        ElseIf match_count >= 2 Then
            check_commandin_firstlevel = "Ambigiuos Command"
        ElseIf match_count = 1 Then
            command = New OleDb.OleDbCommand(cmd_typed_mode, Connection)
            dtreader = command.ExecuteReader()
            dtreader.Read()
            check_commandin_firstlevel = ""
            commands(0) = dtreader("command")
            cmdindex(0) = dtreader("cmd_index")
            ' With a next level and three or more words, the second word is checked as a complete
            ' word. The first assignment is replaced by that call's result.
            If dtreader("nextlevel") = True And cmd_typed_words >= 1 Then
                check_commandin_firstlevel = "Command Not Found"
                check_commandin_firstlevel = check_commandin_secondlevel()
            ElseIf dtreader("nextlevel") = False And cmd_typed_words >= 0 Then
            ElseIf dtreader("nextlevel") = True And cmd_typed_words = 0 Then
                ' A row with no next level and two or more words falls through the empty branch
                ' above and leaves the result "", which accepts the line. With a next level and
                ' exactly two words, the second word is the one being typed and is
                ' prefix-completed here.
                check_commandin_firstlevel = check_nextcommandin_seclevel()
            ElseIf UBound(cmd_typed_split) = 0 Then
                check_commandin_firstlevel = "Command Not Found"
                ' A leaf statement is still returned when the line does not start with "edit".
                ' Only "edit" combined with a leaf row gives "Command Not Found".
                If dtreader("leaf_stmt") = False Or cmd_edit <> "edit" Then
                    check_commandin_firstlevel = dtreader("command")
                End If
            End If
            dtreader.Close()
        End If
    End Function
    ''' <summary>
    ''' Prefix-completes the second word among commands2 rows under cmdindex(0). With no match it
    ''' falls back to the "&lt;" placeholders. Several matches are ambiguous, except for the words
    ''' rip and ospf. A single match returns the full word, subject to the edit and leaf rule.
    ''' </summary>
    Private Function check_nextcommandin_seclevel() As String
        Dim commandin_commands2, cmd_typed_firstsplit As String
        Dim check_ran_angbrac, cmd_typed_sec As String
        Dim cmd_typed_sec_nextlevel As String
        Dim match_count As Integer
        cmd_typed_firstsplit = cmd_typed_split(1)
        check_ran_angbrac = "<%"
        cmd_typed_sec = cmd_typed_split(1) & "%"
        ' The nested IN keeps only rows whose ref is the level-0 match. The LIKE pattern has no
        ' wildcard, so it matches that one index.
        cmd_typed_sec_nextlevel = "SELECT * From commands2 WHERE commands2.command like '" & cmd_typed_sec & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "') "
        Dim commandstwo As New OleDb.OleDbCommand(cmd_typed_sec_nextlevel, Connection)
        Dim dtreadertwo As OleDb.OleDbDataReader = commandstwo.ExecuteReader()

        match_count = 0
        While dtreadertwo.Read()
            match_count = match_count + 1
        End While
        dtreadertwo.Close()
        If match_count = 0 Then
            check_nextcommandin_seclevel = "Command Not Found"
            ' Each placeholder row is tried against the second word with
            ' identfier_syntax_validate. The first one that accepts the word ends the scan with
            ' "Identifier"; if none does, the result stays "Command Not Found".
            commandstwo = New OleDb.OleDbCommand("SELECT * From commands2 WHERE commands2.command like '" & check_ran_angbrac & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')", Connection)
            dtreadertwo = commandstwo.ExecuteReader()
            While dtreadertwo.Read()
                commandin_commands2 = dtreadertwo("command")
                If identfier_syntax_validate(commandin_commands2, cmd_typed_split(1)) = True Then
                    check_nextcommandin_seclevel = "Identifier"
                    Exit While
                End If
            End While
            dtreadertwo.Close()
        ElseIf match_count >= 2 Then
            ' For rip and ospf, several prefix matches are not treated as ambiguous. The first row
            ' the reader yields is taken as the match.
            If cmd_typed_firstsplit = "rip" Or cmd_typed_firstsplit = "ospf" Then
                commandstwo = New OleDb.OleDbCommand(cmd_typed_sec_nextlevel, Connection)
                dtreadertwo = commandstwo.ExecuteReader()
                dtreadertwo.Read()
                check_nextcommandin_seclevel = "Command Not Found"
                If dtreadertwo("leaf_stmt") = False Or cmd_edit <> "edit" Then
                    check_nextcommandin_seclevel = dtreadertwo("command")
                End If
                dtreadertwo.Close()
            Else
                check_nextcommandin_seclevel = "Ambigiuos Command"
            End If

        ElseIf match_count = 1 Then
            commandstwo = New OleDb.OleDbCommand(cmd_typed_sec_nextlevel, Connection)
            dtreadertwo = commandstwo.ExecuteReader()
            dtreadertwo.Read()
            check_nextcommandin_seclevel = "Command Not Found"
            ' The word is withheld only when it is a leaf row and the line starts with "edit"; in
            ' that case the result stays "Command Not Found".
            If dtreadertwo("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_seclevel = dtreadertwo("command")
            End If
            dtreadertwo.Close()

        End If
    End Function
    ''' <summary>
    ''' Checks a complete second word and descends. A word that is not found sets cmd_status and
    ''' leaves the return value unset; an ambiguous one is also returned.
    ''' </summary>
    Private Function check_commandin_secondlevel() As String
        Dim cmd_typed_sec As String
        Dim cmd_typed_firstsplit As String
        Dim match_count As Integer
        Dim check_commands_sec As String
        Dim dtreadertwo As OleDb.OleDbDataReader
        ' Uses the same prefix query as the completion check. The matched row's text and cmd_index
        ' become level 1, so the third-level queries can find its children.
        cmd_typed_sec = cmd_typed_split(1) & "%"
        cmd_typed_firstsplit = cmd_typed_split(1)
        check_commands_sec = "SELECT * From commands2 WHERE commands2.command like '" & cmd_typed_sec & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')"


        Dim commandstwo As New OleDb.OleDbCommand(check_commands_sec, Connection)
        dtreadertwo = commandstwo.ExecuteReader()
        match_count = 0
        While dtreadertwo.Read()
            match_count = match_count + 1
        End While
        dtreadertwo.Close()

        If match_count = 0 Then
            ' The status is set before the placeholders are tried, so it stays "Command Not Found"
            ' unless the deeper check called from there changes it.
            cmd_status = "Command Not Found"
            check_commandin_secondlevel = anglebrac_checkfor_seclevel()
        ElseIf match_count >= 2 Then
            ' rip and ospf again take the first row returned, and then apply the same word-count
            ' tests as a single match.
            If cmd_typed_firstsplit = "rip" Or cmd_typed_firstsplit = "ospf" Then
                cmd_status = ""
                commandstwo = New OleDb.OleDbCommand(check_commands_sec, Connection)
                dtreadertwo = commandstwo.ExecuteReader()
                dtreadertwo.Read()
                commands(1) = dtreadertwo("command")
                cmdindex(1) = dtreadertwo("cmd_index")
                If dtreadertwo("nextlevel") = True And cmd_typed_words >= 2 Then
                    check_commandin_secondlevel = check_commandin_thirdlevel()
                ElseIf dtreadertwo("nextlevel") = False And cmd_typed_words >= 1 Then
                ElseIf dtreadertwo("nextlevel") = True And cmd_typed_words = 1 Then
                    check_commandin_secondlevel = check_nextcommandin_thirdlevel()
                End If
                dtreadertwo.Close()
            Else
                cmd_status = "Ambigiuos Command"
                check_commandin_secondlevel = "Ambigiuos Command"
            End If
        ElseIf match_count = 1 Then
            cmd_status = ""
            commandstwo = New OleDb.OleDbCommand(check_commands_sec, Connection)
            dtreadertwo = commandstwo.ExecuteReader()
            dtreadertwo.Read()

            commands(1) = dtreadertwo("command")
            cmdindex(1) = dtreadertwo("cmd_index")

            ' A value of 2 or more means words follow the third one, so the third word is checked
            ' fully. Exactly 1 means the third word is last and is completed. A row with no next
            ' level leaves the result Nothing.
            If dtreadertwo("nextlevel") = True And cmd_typed_words >= 2 Then
                check_commandin_secondlevel = check_commandin_thirdlevel()
            ElseIf dtreadertwo("nextlevel") = False And cmd_typed_words >= 1 Then

            ElseIf dtreadertwo("nextlevel") = True And cmd_typed_words = 1 Then

                check_commandin_secondlevel = check_nextcommandin_thirdlevel()
            End If
            dtreadertwo.Close()
        End If
    End Function
    ''' <summary>
    ''' Tries each "&lt;" placeholder under cmdindex(0) against the second word and stops at the
    ''' first one the validator accepts. That row's first column is stored as cmdindex(1), so the
    ''' third word is looked up among the placeholder's children. If nothing validates, the result
    ''' is Nothing and the caller's status remains.
    ''' </summary>
    Private Function anglebrac_checkfor_seclevel() As String
        Dim check_command_angbrac, cmdtyped_angbrac_check, intype_cmd As String
        Dim dtreadersectwo As OleDb.OleDbDataReader
        Dim commandssectwo As OleDb.OleDbCommand
        check_command_angbrac = "<%"
        commandssectwo = New OleDb.OleDbCommand("SELECT * From commands2 WHERE commands2.command like '" & check_command_angbrac & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')", Connection)
        dtreadersectwo = commandssectwo.ExecuteReader()
        While dtreadersectwo.Read()
            cmdtyped_angbrac_check = dtreadersectwo("command")
            intype_cmd = cmd_typed_split(1)
            If identfier_syntax_validate(cmdtyped_angbrac_check, intype_cmd) = True Then
                If dtreadersectwo("nextlevel") = True And cmd_typed_words >= 2 Then
                    cmdindex(1) = dtreadersectwo(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_seclevel = check_commandin_thirdlevel()
                End If
                ' This test is separate from the one above. With a next level it fires only when
                ' exactly one word follows the second, and that word is then completed.
                If dtreadersectwo("nextlevel") = False And cmd_typed_words >= 1 Then
                ElseIf dtreadersectwo("nextlevel") = True And cmd_typed_words = 1 Then
                    cmdindex(1) = dtreadersectwo(0)
                    anglebrac_checkfor_seclevel = check_nextcommandin_thirdlevel()
                End If
                Exit While
            End If
        End While
        dtreadersectwo.Close()
    End Function
    ''' <summary>
    ''' Prefix-completes the third word among commands3 rows under the level-1 match, which must
    ''' itself sit under the level-0 match. There is no rip or ospf exception at this level, so two
    ''' or more matches give "Ambigiuos Command".
    ''' </summary>
    Private Function check_nextcommandin_thirdlevel() As String
        Dim cmd_typed_three_nextlevel As String
        Dim match_count As Integer
        Dim cmd_typed_third As String
        Dim dtreaderthree As OleDb.OleDbDataReader
        Dim commandsthree As OleDb.OleDbCommand
        Dim commndsthree, cmdtypedthree As String
        Dim check_ran_angbrac As String
        check_ran_angbrac = "<%"
        ' Callers reach this only when cmd_typed_words is 1, so the line has exactly three words
        ' and index 2 exists.
        cmd_typed_third = cmd_typed_split(2) & "%"
        cmd_typed_three_nextlevel = "SELECT * From commands3 WHERE commands3.command like '" & cmd_typed_third & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))"
        commandsthree = New OleDb.OleDbCommand(cmd_typed_three_nextlevel, Connection)
        dtreaderthree = commandsthree.ExecuteReader()
        match_count = 0
        While dtreaderthree.Read()
            match_count = match_count + 1
        End While
        dtreaderthree.Close()

        If match_count = 0 Then
            check_nextcommandin_thirdlevel = "Command Not Found"
            commandsthree = New OleDb.OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & check_ran_angbrac & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))", Connection)
            dtreaderthree = commandsthree.ExecuteReader()
            While dtreaderthree.Read()
                commndsthree = dtreaderthree("command")
                cmdtypedthree = cmd_typed_split(2)
                If identfier_syntax_validate(commndsthree, cmdtypedthree) = True Then
                    check_nextcommandin_thirdlevel = "Identifier"
                    Exit While
                End If
            End While
            dtreaderthree.Close()
        ElseIf match_count >= 2 Then
            check_nextcommandin_thirdlevel = "Ambigiuos Command"
        ElseIf match_count = 1 Then
            commandsthree = New OleDb.OleDbCommand(cmd_typed_three_nextlevel, Connection)
            dtreaderthree = commandsthree.ExecuteReader()
            dtreaderthree.Read()
            check_nextcommandin_thirdlevel = "Command Not Found"
            If dtreaderthree("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_thirdlevel = dtreaderthree("command")
            End If
            dtreaderthree.Close()
        End If
    End Function
    ''' <summary>
    ''' Full check of the third word. A single match fills commands(2) and cmdindex(2). It then
    ''' descends to the fourth word when cmd_typed_words is 3 or more, or completes the fourth word
    ''' when the value is exactly 2.
    ''' </summary>
    Private Function check_commandin_thirdlevel() As String
        Dim cmd_typed_third As String
        Dim match_count As Integer
        Dim dtreaderthree As OleDb.OleDbDataReader
        Dim commandsthree As OleDb.OleDbCommand
        Dim check_commands_third As String
        cmd_typed_third = cmd_typed_split(2) & "%"
        match_count = 0
        check_commands_third = "SELECT * From commands3 WHERE commands3.command like '" & cmd_typed_third & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))"
        commandsthree = New OleDb.OleDbCommand(check_commands_third, Connection)
        dtreaderthree = commandsthree.ExecuteReader()
        While dtreaderthree.Read()
            match_count = match_count + 1
        End While
        dtreaderthree.Close()
        ' With no named match the placeholders are tried, and the status stays "Command Not Found"
        ' unless a deeper check changes it.
        If match_count = 0 Then
            cmd_status = "Command Not Found"
            check_commandin_thirdlevel = anglebrac_checkfor_thirdlevel()
        ElseIf match_count >= 2 Then
            cmd_status = "Ambigiuos Command"
            check_commandin_thirdlevel = "Ambigiuos Command"
        ElseIf match_count = 1 Then
            cmd_status = "Command Not Found"
            commandsthree = New OleDb.OleDbCommand(check_commands_third, Connection)
            dtreaderthree = commandsthree.ExecuteReader()
            dtreaderthree.Read()
            commands(2) = dtreaderthree("command")
            cmdindex(2) = dtreaderthree("cmd_index")
            ' The first assignment is replaced by the result of the fourth-level full check.
            If dtreaderthree("nextlevel") = True And cmd_typed_words >= 3 Then
                check_commandin_thirdlevel = "Command Not Found"
                check_commandin_thirdlevel = check_commandin_fourthlevel()
            ElseIf dtreaderthree("nextlevel") = False And cmd_typed_words >= 2 Then
            ElseIf dtreaderthree("nextlevel") = True And cmd_typed_words = 2 Then
                check_commandin_thirdlevel = check_nextcommandin_fourthlevel()
            End If
            dtreaderthree.Close()
        End If
    End Function
    ''' <summary>
    ''' Same placeholder scan as at level two, one level down. The third word is tried against
    ''' "&lt;" rows under cmdindex(1), and the accepted row's first column becomes cmdindex(2) for
    ''' the fourth-level queries.
    ''' </summary>
    Private Function anglebrac_checkfor_thirdlevel() As String
        Dim check_command_angbrac, cmdtyped_angbrac_check, intype_cmd As String
        Dim dtreaderthree As OleDb.OleDbDataReader
        Dim commandsthree As OleDb.OleDbCommand
        check_command_angbrac = "<%"
        commandsthree = New OleDb.OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & check_command_angbrac & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))", Connection)
        dtreaderthree = commandsthree.ExecuteReader()
        While dtreaderthree.Read()
            cmdtyped_angbrac_check = dtreaderthree("command")
            intype_cmd = cmd_typed_split(2)
            If identfier_syntax_validate(cmdtyped_angbrac_check, intype_cmd) = True Then
                If dtreaderthree("nextlevel") = True And cmd_typed_words >= 3 Then
                    cmdindex(2) = dtreaderthree(0)
                    cmd_status = "Command Not Found"
                    anglebrac_checkfor_thirdlevel = check_commandin_fourthlevel()
                End If
                If dtreaderthree("nextlevel") = False And cmd_typed_words >= 2 Then
                ElseIf dtreaderthree("nextlevel") = True And cmd_typed_words = 2 Then
                    cmdindex(2) = dtreaderthree(0)
                    anglebrac_checkfor_thirdlevel = check_nextcommandin_fourthlevel()
                End If
                Exit While
            End If
        End While
        dtreaderthree.Close()
    End Function
    ''' <summary>
    ''' Prefix-completes the fourth word among commands4 rows under the chain cmdindex(2),
    ''' cmdindex(1), cmdindex(0). match_count is not assigned before counting, but a local Integer
    ''' starts at 0.
    ''' </summary>
    Private Function check_nextcommandin_fourthlevel() As String
        Dim cmd_typed_four_nextlevel, check_ran_angbrac, cmd_typed_four As String
        Dim dtreaderfour As OleDb.OleDbDataReader
        Dim commandsfour As OleDb.OleDbCommand
        Dim match_count As Integer
        Dim commandsfour_non_angbrac, cmd_type_four_nonangbrac As String
        check_ran_angbrac = "<%"
        ' Called only when cmd_typed_words is 2, so the line has four words and index 3 is the
        ' last one.
        cmd_typed_four = cmd_typed_split(3) & "%"
        cmd_typed_four_nextlevel = "SELECT * From commands4 WHERE commands4.command like '" & cmd_typed_four & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))"
        commandsfour = New OleDb.OleDbCommand(cmd_typed_four_nextlevel, Connection)
        dtreaderfour = commandsfour.ExecuteReader()
        While dtreaderfour.Read()
            match_count = match_count + 1
        End While
        dtreaderfour.Close()

        If match_count = 0 Then
            check_nextcommandin_fourthlevel = "Command Not Found"
            ' Placeholder rows under the same chain are tried against the fourth word, and the
            ' first one accepted gives "Identifier".
            commandsfour = New OleDb.OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & check_ran_angbrac & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))", Connection)
            dtreaderfour = commandsfour.ExecuteReader()
            While dtreaderfour.Read()
                commandsfour_non_angbrac = dtreaderfour("command")
                cmd_type_four_nonangbrac = cmd_typed_split(3)
                If identfier_syntax_validate(commandsfour_non_angbrac, cmd_type_four_nonangbrac) = True Then
                    check_nextcommandin_fourthlevel = "Identifier"
                    Exit While
                End If
            End While
            dtreaderfour.Close()
        ElseIf match_count >= 2 Then
            check_nextcommandin_fourthlevel = "Ambigiuos Command"
        ElseIf match_count = 1 Then
            ' This query has the same text as cmd_typed_four_nextlevel, so it returns the one row
            ' counted above.
            commandsfour = New OleDb.OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & cmd_typed_four & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))", Connection)
            dtreaderfour = commandsfour.ExecuteReader()
            dtreaderfour.Read()
            check_nextcommandin_fourthlevel = "Command Not Found"
            ' The same rule as the other levels applies: a leaf row is withheld only after "edit".
            If dtreaderfour("leaf_stmt") = False Or cmd_edit <> "edit" Then
                check_nextcommandin_fourthlevel = dtreaderfour("command")
            End If
            dtreaderfour.Close()

        End If
    End Function
End Module
