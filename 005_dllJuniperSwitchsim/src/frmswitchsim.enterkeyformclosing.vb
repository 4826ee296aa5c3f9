' Handles the Enter key for a simulated switch console. It reads the last typed line from
' txtconsole and extracts the command after the current prompt, or a yes/no answer when a delete
' confirmation is pending. It records the command in history, then dispatches configuration-mode
' commands or handles quit and configure in operational mode, and finally appends status, banner
' and prompt to the console. Form-level state such as prompt, cli_prompt, cmd_status, cmd_banner,
' mode, del_response and the telnet flags carries results between these steps: handlers set
' cmd_status and the display routine prints it and clears it. The file also resets database tables
' and config files to defaults, restores window placement, animates ping and telnet output on a
' timer, and saves state and closes the connection when the form closes.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole Enter cycle: extract the command, log it, act on it, then redraw the console.
    ''' A quit outside a telnet session, and configure typed at the &gt; prompt, redraw the console
    ''' themselves and return early, so they skip proctodisp_resintextbox.
    ''' </summary>
    Private Sub procfor_keyascii13() 'Protocedure to handle number when enter key is pressed
        Dim command_typed As String = ""


        Dim lastline1() As String
        ' The typed line is taken as the third piece from the end of the text split on line ends
        ' (Mono's Rtf has no final paragraph mark after the text is rewritten).
        lastline1 = Split(Trim(Me.txtconsole.Text & vbLf), vbLf)
        Dim lastline As String = lastline1(UBound(lastline1) - 2)
        lastline = Trim_spaces(lastline)

        ' When del_response is set, the previous output was the delete confirmation question, so
        ' this line is read as its answer rather than as a prompt-prefixed command.
        If Not del_response Then
            command_typed = condfor_delresponsefalse(lastline)
        Else
            command_typed = condfor_delresponsetrue(lastline)
        End If

        ' An empty command is kept out of history, but procto_store_usertypedcommand is still
        ' called on every Enter, including an empty one.
        If Not command_typed = "" Then condfor_commandtyped(command_typed)
        procto_store_usertypedcommand(command_typed, "")

        If prompt = "#" Then ' Checks whether prompt is # if so show command pathways
            condfor_promptis_hash(command_typed)
        Else  'For Prompt 
            mode = "om" ' operational mode
            If Not command_typed = "" Then
                ' After statementpath_check succeeds, the command is rebuilt single-spaced from
                ' the commands array, stopping at the first empty slot. For example,
                ' {"show","version","",...} gives "show version".
                If statementpath_check(command_typed) Then
                    command_typed = commands(0)
                    For i As Integer = 1 To UBound(commands)
                        If commands(i) = "" Then Exit For
                        command_typed = command_typed & " " & commands(i)
                    Next
                    command_typed = Trim(command_typed)

                    If command_typed = "quit" Then
                        ' In a telnet session, quit returns to the originating device saved in
                        ' tel_from_use_dev and tel_from_sys_dev and removes that device's row from
                        ' userlogin_info. Outside a session it only redraws a fresh prompt.
                        If telnet_session Then
                            telnet_session = False
                            user_device = tel_from_use_dev
                            system_device = tel_from_sys_dev
                            user_host = "user" & "@" & user_device
                            prompt = ">"
                            cli_prompt = user_host & prompt
                            cmd_status = "Connection closed."
                            Dim del_com_rm_entry As OleDbCommand = New OleDbCommand("delete from userlogin_info where user_name=?", con)
                            ' Concatenating with "" turns Nothing into an empty string, so the
                            ' parameter value is never null.
                            del_com_rm_entry.Parameters.AddWithValue("user_name", tel_from_sys_dev & "")
                            del_com_rm_entry.ExecuteNonQuery()
                        Else
                            ' Setting the text to the bare prompt clears the screen.
                            Me.txtconsole.Text = cli_prompt
                            ' SendKeys goes to whichever control has focus, so this key reaches
                            ' the console only while it is focused. (A Backspace sent before it
                            ' took the prompt's ">" on Mono, which deletes after the End.)
                            SendKeys.Send("{END}")
                            Exit Sub
                        End If

                    ElseIf StrComp(command_typed, "configure", CompareMethod.Text) = 0 And prompt = ">" Then
                        prompt = "#"
                        cli_prompt = user_host & prompt
                        mode = "cm" 'Configuration mode.
                        cmd_status = "Entering into Configuration Mode"
                        cmd_banner = "[edit]"
                        ' Selecting all the text and assigning SelectedText rewrites the console
                        ' with its own text plus the new lines, leaving the caret after the
                        ' inserted text; the {END} keystroke keeps it at the end for typing.
                        Me.txtconsole.SelectionStart = 0
                        Me.txtconsole.SelectionLength = Len(Me.txtconsole.Text)
                        Me.txtconsole.SelectedText = Me.txtconsole.Text + cmd_status + vbCrLf + cmd_banner + vbCrLf + cli_prompt
                        ' cmd_status is cleared right away because this path returns before the
                        ' display routine that would normally consume it.
                        cmd_status = ""
                        not_bkspace = True
                        SendKeys.Send("{END}")
                        Exit Sub
                    End If
                End If
            End If
        End If

        proctodisp_resintextbox(command_typed)

    End Sub

    ''' <summary>
    ''' Ping and telnet output is animated by tmrPingDisplay. While either flag is set, only
    ''' cmd_status is appended, with no newline or prompt, and the timer adds the rest.
    ''' condition_progressbarcheckfor_consolelab runs first on every redraw.
    ''' </summary>
    Private Sub proctodisp_resintextbox(ByVal command_typed As Object)
        condition_progressbarcheckfor_consolelab()

        If ping_res_display = False And telnet_res_display = False Then
            condfor_pingandtelnetdisplay_false(command_typed)
        Else
            Me.txtconsole.SelectionStart = 0
            Me.txtconsole.SelectionLength = Len(Me.txtconsole.Text)
            Me.txtconsole.SelectedText = Me.txtconsole.Text + cmd_status
            SendKeys.Send("{END}")
        End If
    End Sub

    ''' <summary>
    ''' "delete" prints only the status, which is the confirmation question, and sets del_response
    ''' so the next Enter is parsed as yes/no. After "yes" or "no" under a banner, only banner and
    ''' prompt are printed; any other command prints status, banner and prompt. With an empty
    ''' cmd_status, only the banner (if any) and the prompt follow.
    ''' </summary>
    Private Sub condfor_pingandtelnetdisplay_false(ByVal command_typed As String)
        Me.txtconsole.SelectionStart = 0
        Me.txtconsole.SelectionLength = Len(Me.txtconsole.Text)
        If Not cmd_status = "" Then
            ' Without a banner (operational mode) the status goes on its own line after a CRLF.
            ' With a banner it is appended directly after the existing text.
            If cmd_banner = "" Then
                If command_typed = "delete" Then
                    Me.txtconsole.SelectedText = Me.txtconsole.Text + vbCrLf + cmd_status
                    del_response = True
                Else
                    Me.txtconsole.SelectedText = Me.txtconsole.Text + vbCrLf + cmd_status + vbCrLf + cli_prompt
                End If

            Else
                If command_typed = "delete" Then
                    del_response = True
                    Me.txtconsole.SelectedText = Me.txtconsole.Text + vbCrLf + cmd_status
                ElseIf command_typed = "yes" Or command_typed = "no" Then
                    Me.txtconsole.SelectedText = Me.txtconsole.Text + vbCrLf + cmd_banner + vbCrLf + cli_prompt
                Else
                    Me.txtconsole.SelectedText = Me.txtconsole.Text + cmd_status + vbCrLf + cmd_banner + vbCrLf + cli_prompt
                End If
            End If
            ' cmd_status is consumed here so each message is shown once.
            cmd_status = ""
        Else

            If cmd_banner = "" Then

                Me.txtconsole.SelectedText = Me.txtconsole.Text + cli_prompt
            Else
                Me.txtconsole.SelectedText = Me.txtconsole.Text + cmd_banner + vbCrLf + cli_prompt
            End If
        End If
        not_bkspace = True
        SendKeys.Send("{END}")
    End Sub




    ''' <summary>
    ''' Repeats the operational-mode handling of procfor_keyascii13, except that the configure
    ''' output starts with an extra CRLF and a Backspace keystroke is sent before {END}. It never
    ''' calls proctodisp_resintextbox, so output reaches the console only in the configure path and
    ''' the non-telnet quit path.
    ''' </summary>
    Private Sub condfor_promptisnot_hash(ByVal command_typed As String)
        mode = "om" ' operational mode
        If Not command_typed = "" Then
            If statementpath_check(command_typed) Then
                command_typed = commands(0)

                For i As Integer = 1 To UBound(commands)
                    If commands(i) = "" Then Exit For
                    command_typed = command_typed & " " & commands(i)
                Next

                command_typed = Trim(command_typed)
                If command_typed = "quit" Then
                    If telnet_session Then
                        telnet_session = False
                        user_device = tel_from_use_dev
                        system_device = tel_from_sys_dev
                        user_host = "user" & "@" & user_device
                        prompt = ">"
                        cli_prompt = user_host & prompt
                        cmd_status = "Connection closed."
                        Dim del_com_rm_entry As OleDbCommand = New OleDbCommand("delete from userlogin_info where user_name=?", con)
                        del_com_rm_entry.Parameters.AddWithValue("user_name", tel_from_sys_dev & "")
                        del_com_rm_entry.ExecuteNonQuery()
                    Else
                        Me.txtconsole.Text = cli_prompt
                        SendKeys.Send("{BACKSPACE}")
                        SendKeys.Send("{END}")
                        Exit Sub
                    End If

                ElseIf StrComp(command_typed, "configure", CompareMethod.Text) = 0 And prompt = ">" Then
                    prompt = "#"
                    cli_prompt = user_host & prompt
                    mode = "cm" 'Configuration mode.
                    cmd_status = "Entering into Configuration Mode"
                    cmd_banner = "[edit]"
                    Me.txtconsole.SelectionStart = 0
                    Me.txtconsole.SelectionLength = Len(Me.txtconsole.Text)
                    Me.txtconsole.SelectedText = Me.txtconsole.Text + vbCrLf + cmd_status + vbCrLf + cmd_banner + vbCrLf + cli_prompt
                    cmd_status = ""
                    not_bkspace = True
                    SendKeys.Send("{BACKSPACE}")
                    SendKeys.Send("{END}")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' configmode_topcheck validates the first word. The Select then branches on commands(0) as
    ''' that check leaves it, not on the split word, and passes the full line to each handler. A
    ''' commands(0) value outside the listed words does nothing here.
    ''' </summary>
    Private Sub condfor_promptis_hash(ByVal command_typed As String)
        Dim command_typed_array() As String
        command_typed_array = Split(command_typed, " ")


        If UBound(command_typed_array) >= 0 Then
            If configmode_topcheck(command_typed_array(0)) Then


                Select Case commands(0)
                    Case "edit"     'Query for Edit Command
                        edit_check(command_typed)
                    Case "set"     'Query for Set Command
                        set_check(command_typed)
                    Case "top"     'Query for Top Command
                        top_check(command_typed)
                    Case "run"     'Query for Run Command
                        run_check(command_typed)
                    Case "commit"     'Query for Commit Command
                        commit_check(command_typed)
                    Case "delete"    'Query for Delete Command
                        delete_check(command_typed)
                    Case "rollback"
                        roolback_check(command_typed)
                    Case "save"
                        save_check(command_typed)
                    Case "load"     'Query for Load Command
                        load_check(command_typed)
                    Case "rename"     'Query for Rename Command
                        rename_check(command_typed)
                    Case "annotate"     'Query for Annotate Command
                        annotate_check(command_typed)
                    Case "show"
                        show_check(command_typed)
                    Case "exit", "quit"
                        exit_quit_check(command_typed)
                    Case "up"
                        up_check(command_typed)
                End Select

            Else

                ' A message is set only while cmd_status is still empty, so a message already
                ' placed there is kept. "configure" typed while already at # gets its own message.
                If command_typed = "configure" And cmd_status = "" Then
                    cmd_status = "Command not supported in this mode"
                ElseIf cmd_status = "" Then
                    cmd_status = "Command not Supported"
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' cmdhis and cmdhis_time are parallel arrays: entry i holds a command and the time it was
    ''' entered. The first command recreates both with one slot; later commands grow each by one
    ''' through ReDim Preserve, which copies the array. uparrow_cmd ends one past the last index:
    ''' after three commands UBound is 2 and uparrow_cmd is 3.
    ''' </summary>
    Private Sub condfor_commandtyped(ByVal command_typed As String)
        If Not not_first_cmd Then
            ReDim cmdhis_time(0)
            cmdhis_time(0) = Date.Now
            ReDim cmdhis(0)
            cmdhis(0) = command_typed
            uparrow_cmd = 1
            not_first_cmd = True
        Else
            ReDim Preserve cmdhis_time(UBound(cmdhis_time) + 1)
            cmdhis_time(UBound(cmdhis_time)) = Date.Now
            ReDim Preserve cmdhis(UBound(cmdhis) + 1)
            cmdhis(UBound(cmdhis)) = command_typed
            uparrow_cmd = UBound(cmdhis) + 1 'Holds cmdhis_time index
        End If

    End Sub

    Private Function condfor_delresponsefalse(ByVal lastline As String) As String
        Dim command_typed As String

        ' InStr is 1-based and returns 0 when the prompt is absent, which the If treats as False,
        ' so a line without the prompt yields "".
        If InStr(lastline, cli_prompt) Then

            Dim loc As Integer
            loc = InStr(lastline, cli_prompt)


            ' Example with cli_prompt "user@sw1>" and lastline "xx user@sw1> show": loc is 4 and
            ' Mid gives "user@sw1> show" (14 chars). Right then takes 14-9 = 5 chars, " show", and
            ' trimming returns "show".
            lastline = Mid(lastline, loc)

            command_typed = Microsoft.VisualBasic.Right(lastline, Len(lastline) - Len(cli_prompt))
        Else
            command_typed = ""
        End If
        command_typed = Trim(command_typed)
        command_typed = Trim_spaces(command_typed)
        Return command_typed

    End Function


    Private Function condfor_delresponsetrue(ByVal lastline As String) As String



        Dim command_typed As String = ""
        ' The question text is 45 characters long, or 50 with the "(no) " default, and whatever
        ' follows it is the answer.
        Dim fstr As String = "Delete everything under this level [yes/no]? "
        If Len(lastline) >= Len(fstr) Then

            command_typed = Microsoft.VisualBasic.Right(lastline, Len(lastline) - Len("Delete everything under this level [yes/no]? "))
            If Len(lastline) >= Len("Delete everything under this level [yes/no]? (no) ") Then
                command_typed = Microsoft.VisualBasic.Right(lastline, Len(lastline) - Len("Delete everything under this level [yes/no]? (no) "))
            End If
            ' Only the last three characters are kept: "...[yes/no]? yes" gives "yes", and
            ' "...[yes/no]? no" gives " no", which is trimmed to "no". A line shorter than the
            ' question leaves the answer empty.
            command_typed = Microsoft.VisualBasic.Right(command_typed, 3)
        End If

        ' The pending flag is cleared whatever the answer, so a single Enter always ends the
        ' confirmation.
        del_response = False

        command_typed = Trim(command_typed)

        If StrComp(command_typed, "yes", CompareMethod.Text) = 0 Then
            Dim temp_conf_hir As String
            ' The hierarchy to delete comes from the banner. "[edit]" maps to "host"; any other
            ' banner loses its brackets and first word, so "[edit interfaces ge-0/0/1]" gives
            ' "interfaces ge-0/0/1". Such a banner must hold at least two words inside the
            ' brackets.
            If cmd_banner = "[edit]" Then
                temp_conf_hir = "host"
            Else
                temp_conf_hir = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
                temp_conf_hir = Microsoft.VisualBasic.Right(temp_conf_hir, Len(temp_conf_hir) - 1)
                Dim temp_conf_hir1() As String
                temp_conf_hir1 = Split(temp_conf_hir, " ")
                temp_conf_hir = temp_conf_hir1(1)
                For i As Integer = 2 To UBound(temp_conf_hir1)
                    temp_conf_hir = temp_conf_hir & " " & temp_conf_hir1(i)

                Next


            End If
            delete_config(temp_conf_hir, cmd_banner)
        End If
        ' The answer is returned as the command, so history records it and
        ' condfor_pingandtelnetdisplay_false prints banner and prompt for "yes" or "no".
        Return command_typed
    End Function


    ''' <summary>
    ''' Saves settings and lab state, clears the session globals, then closes and disposes con, so
    ''' no later code on this form can use it. save_labcompleted runs before the lab counters are
    ''' zeroed, so it sees their current values.
    ''' </summary>
    Private Sub frmswitchsim_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        Me.Cursor = Cursors.WaitCursor

        update_database()
        saveform_settingstoregistry()

        cmd_banner = ""
        user_host = ""
        prompt = ""
        mode = ""
        cli_prompt = ""
        cmd_status = ""
        cmd_banner = ""
        user_device = ""
        system_device = ""
        telnet_session = False
        mnulabmanual = False
        frm_load_labs = False

        save_labcompleted()

        gintlabcomplete = 0
        gintlabind = 0
        gintprevlabind = 0
        intlabattemptedcnt = 0
        gblnlabsuccess = False
        strconsoleres1 = ""
        con.Close()
        con.Dispose()
        Dim cancelClose = e.Cancel
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = cancelClose
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub update_database()
        ' Only deletes the lab text file under gstrpath\labs if it exists; no table is touched.
        Dim lab_file As String = gstrpath & "\labs\juniper_switchsim.txt"
        If IO.File.Exists(lab_file) Then
            IO.File.Delete(lab_file)
        End If
    End Sub

    Private Sub procto_loaddevnametableswith_defvalue()
        ' Each working table is emptied before being refilled from its _def table so rows are not
        ' duplicated; hostnames is only cleared. The temp and pmt copies both start equal to the
        ' defaults.
        Call New OleDbCommand("DELETE * from dev_names", con).ExecuteNonQuery()
        Call New OleDbCommand("INSERT INTO dev_names SELECT * FROM dev_names_def ", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from hostnames", con).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from interface_details_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from interface_details_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("INSERT INTO interface_details_temp SELECT * FROM interface_details_def", con).ExecuteNonQuery()
        Call New OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_def", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_intdetails_pmt", con).ExecuteNonQuery()
        Call New OleDbCommand("delete * from poe_intdetails_temp", con).ExecuteNonQuery()
        Call New OleDbCommand("INSERT INTO poe_intdetails_temp SELECT * FROM poe_intdetails_def", con).ExecuteNonQuery()
        Call New OleDbCommand("INSERT INTO poe_intdetails_pmt SELECT * FROM poe_intdetails_def", con).ExecuteNonQuery()

        ' Column 1 of each dev_names row fills both columns of user_System_devices_map, so every
        ' device starts out mapped to itself. The array needs at least as many rows as the table.
        Dim cmd_devnames As OleDbCommand = New OleDbCommand("select * from dev_names", con)
        Dim dr_devnames As OleDbDataReader = cmd_devnames.ExecuteReader()
        Dim row_index As Integer = 0
        While dr_devnames.Read()
            user_System_devices_map(row_index, 0) = CStr(dr_devnames(1))
            user_System_devices_map(row_index, 1) = CStr(dr_devnames(1))
            row_index += 1
        End While
        dr_devnames.Close()
    End Sub

    Private Sub procto_copydeftotempandpermanent()

        Dim jdef_swsim_file, jdef_swsimtxt, temp_config_file As String
        jdef_swsim_file = gstrpath & "\jdef_switchsim.jcf"
        jdef_swsimtxt = ""
        ' Each line read is stored with a CRLF ending. If jdef_switchsim.jcf is missing, the text
        ' stays empty and an existing jconfig_def.jcf is overwritten with nothing.
        If IO.File.Exists(jdef_swsim_file) Then

            Dim sr As StreamReader = New StreamReader(jdef_swsim_file)
            Do While sr.Peek <> -1
                Dim line As String
                line = sr.ReadLine()
                jdef_swsimtxt = jdef_swsimtxt & line & vbCrLf
            Loop
            sr.Close()
        End If

        temp_config_file = gstrpath & "\jconfig_def.jcf"

        ' The defaults file is rewritten only if it already exists, and it must exist for the
        ' Input open below, which throws otherwise.
        If IO.File.Exists(temp_config_file) Then

            Dim sw_config_def_sr As StreamWriter = New StreamWriter(temp_config_file)
            sw_config_def_sr.Write(jdef_swsimtxt)
            sw_config_def_sr.Close()
        End If

        'Copy default formt configuration to temporary and permanent files
        Dim filetoopenintemp, filetoopeninpmt, filetoopeninmaneditable, filetoopeninmaneditable1 As Integer
        ' FreeFile returns an unused file number, so each call must follow the previous FileOpen
        ' or two handles would get the same number. Output mode creates or truncates each target,
        ' so pmt, tmp and tmp1 become line-for-line copies of jconfig_def.jcf.
        filetoopenintemp = FreeFile()
        FileOpen(filetoopenintemp, gstrpath & "\jconfig_def.jcf", OpenMode.Input)
        filetoopeninpmt = FreeFile()
        FileOpen(filetoopeninpmt, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)
        filetoopeninmaneditable = FreeFile()
        FileOpen(filetoopeninmaneditable, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)

        filetoopeninmaneditable1 = FreeFile()
        FileOpen(filetoopeninmaneditable1, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
        Dim temp_config_file_line As String
        While Not EOF(filetoopenintemp)
            temp_config_file_line = LineInput(filetoopenintemp)
            PrintLine(filetoopeninpmt, temp_config_file_line)
            PrintLine(filetoopeninmaneditable, temp_config_file_line)
            PrintLine(filetoopeninmaneditable1, temp_config_file_line)
        End While
        FileClose(filetoopenintemp)
        FileClose(filetoopeninpmt)
        FileClose(filetoopeninmaneditable)
        FileClose(filetoopeninmaneditable1)
    End Sub



    ''' <summary>
    ''' GetSetting reads each value from the registry, defaulting to "". Max follows FormWindowState
    ''' numbering: 2 maximizes the form, 1 (minimized) leaves the designer placement, and any other
    ''' value restores the saved bounds. If Max was never saved, nothing is applied.
    ''' </summary>
    Private Sub procto_restoreformsettings()
        Dim form_left As String = GetSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Left", "")
        Dim form_top As String = GetSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Top", "")
        Dim form_width As String = GetSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Width", "")
        Dim form_height As String = GetSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Height", "")
        Dim form_max As String = GetSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Max", "")

        If form_max <> "" Then
            If CDbl(form_max) = 2 Then
                Me.WindowState = FormWindowState.Maximized
            ElseIf CDbl(form_max) = 1 Then

            Else
                ' Bounds are applied only if at least one is saved, and the implicit
                ' string-to-integer conversions then need all four to be numeric.
                If form_left = "" And form_top = "" And form_width = "" And form_height = "" Then

                Else
                    Me.Left = form_left
                    Me.Top = form_top
                    Me.Width = form_width
                    Me.Height = form_height

                End If

            End If

        End If

    End Sub



    ''' <summary>
    ''' Updates the clock label in 24-hour format on every tick.
    ''' </summary>
    Private Sub tmrTimeDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTimeDisplay.Tick
        'Timer display time.

        lbltime.Text = Now.ToString("HH:mm:ss")
    End Sub


    ''' <summary>
    ''' One timer drives both animations. For ping, when tel_dot_num is 1 a single reply line is
    ''' shown and the counter drops; the next tick stops the timer, re-enables the three buttons and
    ''' shows the prompt. For telnet, each tick adds a dot until tel_dot_num reaches tel_dot_max.
    ''' Starting from 0 with a max of 3, three ticks add dots and the fourth opens the session.
    ''' </summary>
    Private Sub tmrPingDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPingDisplay.Tick

        If ping_res_display = True Then
            If tel_dot_num = 1 Then
                cmd_status = "64 bytes from " + des_ip + " :  icmp_seq=0 ttl=253 time=" + "1.028 ms"
                tel_dot_num -= 1
            Else
                tmrPingDisplay.Enabled = False
                cmdsaveconf.Enabled = True
                cmdloadconfig.Enabled = True
                cmdnetwdgm.Enabled = True
                tmrPingDisplay.Enabled = False
                ping_res_display = False
                cmd_status = ""
                des_ip = ""
                cmd_status = cli_prompt
            End If
        ElseIf telnet_res_display = True Then
            If tel_dot_num < tel_dot_max Then
                cmd_status = "."
                tel_dot_num += 1
            Else
                telnet_session = True
                tmrPingDisplay.Enabled = False
                cmd_status = "Connected to " + user_device + "." + vbCrLf + cli_prompt
                telnet_res_display = False
            End If
        End If

        Me.txtconsole.SelectionStart = 0
        Me.txtconsole.SelectionLength = Len(Me.txtconsole.Text)

        ' Reading SelectedText after selecting everything copies the current console text, which
        ' is then written back with the addition appended.
        Dim sel_txt As String = Me.txtconsole.SelectedText
        Me.txtconsole.SelectionStart = 0
        Me.txtconsole.SelectionLength = Len(Me.txtconsole.Text)
        ' While telnet is still connecting, dots are appended without a newline so they stay on
        ' one line. Otherwise the status goes on a new line and is cleared. The final telnet tick
        ' has already cleared telnet_res_display, so the connected message starts on a new line.
        If telnet_res_display Then
            Me.txtconsole.SelectedText = sel_txt + cmd_status
        Else
            Me.txtconsole.SelectedText = sel_txt + vbCrLf + cmd_status
            cmd_status = ""
        End If


    End Sub

    ''' <summary>
    ''' Draws the tooltip by hand: the background in its BackColor, the text in its ForeColor using
    ''' the form's Font within the bounds, then the border. The event fires only when the ToolTip's
    ''' OwnerDraw is set.
    ''' </summary>
    Private Sub ToolTip1_Draw(sender As System.Object, e As System.Windows.Forms.DrawToolTipEventArgs) Handles ToolTip1.Draw
        'Retrieve the ToolTip control that raised this event.
        Dim senderToolTip As ToolTip = DirectCast(sender, ToolTip)

        'Draw the background.
        Using backBrush As New SolidBrush(senderToolTip.BackColor)
            e.Graphics.FillRectangle(backBrush, e.Bounds)
        End Using

        'Draw the text.
        Using foreBrush As New SolidBrush(senderToolTip.ForeColor)
            Using stringFormat As New StringFormat()
                e.Graphics.DrawString(e.ToolTipText, Me.Font, foreBrush, e.Bounds, stringFormat)

                'Draw the rectangle that surrounds the tooltip.
                e.DrawBorder()

            End Using
        End Using
    End Sub



End Class
