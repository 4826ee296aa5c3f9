' Runs the switch simulator's console form and its lab-exercise progress tracking. Loading the
' form resets the lab state in files and the database, picks the first mapped device, shows the
' start banner and builds a hidden row of progress boxes. Each console key goes through KeyDown,
' which first checks the lab against database answer tables and then handles Up/Down history
' recall, and KeyPress, which sends Enter, Tab, space, '?', backspace and Ctrl+C to their
' handlers. Lab progress lives in shared state: the captured console text in strconsoleres1,
' gintlabind, system_device, gintlabcomplete and the progress-box arrays, whose Tags link a device
' to its box.
Imports System.Data.OleDb

Partial Public Class frmswitchsim
    Inherits Form


    Private Sub frmswitchsim_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        Dim txtconsoleload As String

        ' The file number is reserved before any other file is opened so that the truncation of
        ' config_stmt.txt below gets its own handle.
        i = FreeFile()
        Call procto_restoreformsettings()

        ' The diagram, table path and description set here are used by the default-lab copy and
        ' device-name loading called just after.
        net_des = ""
        net_des = "The default lab consists of 3 switches SW1, SW2, and SW3 with console terminals attached.The physical configuration is as shown in the diagram."

        ndgmpath = gstrpath & "\jdef_switchsim.jpg"
        strjfilepath = gstrpath & "\jdef_switchsim.tbl"

        Call procto_copydeftotempandpermanent()
        Call procto_loaddevnametableswith_defvalue()

        Call delete_table_entry()

        'reset test command in file

        FileOpen(i, gstrpath & "\config_stmt.txt", OpenMode.Output)
        FileClose(i)

        Call user_devicenames_find()
        ' The virtual link pair list keeps only its first slot.
        ReDim Preserve gstrVLinkPair(0)

        ' The first row of the device map gives the internal device name and its user-facing name;
        ' the user name builds the prompt, e.g. "user@SW1>".
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(0, 1)

        Call fetch_devicedet()

        txtconsoleload = "          The Switch Simulator is a software-based tool provided for learning purpose." + ControlChars.NewLine + "                                  Press " + Chr(34) + "Enter" + Chr(34) + " to start"

        user_host = "user@" & user_device

        prompt = ">"

        cli_prompt = user_host & prompt
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        ' Replacing the whole selection swaps any existing console text for the banner, leaving it
        ' as the only text before Enter is pressed.
        txtconsole.SelectedText = txtconsoleload
        txtconsole.TabIndex = 1
        txtconsole.Focus()
        ' Operational mode is the starting CLI mode; the prompt ">" matches it.
        mode = "om"

        lbldate.Text = Date.Now.ToString("dddd, MMMM dd, yyyy")
        tmrTimeDisplay.Enabled = True
        ' The one-second interval drives the clock display in the timer handler.
        tmrTimeDisplay.Interval = 1000
        config_modified = False
        config_load = False

        blnCommited = False

        guard_band = 0

        poemanage = ""

        ' Command history starts with one empty slot at index 0, which the Up/Down recall in
        ' KeyDown indexes by UBound.
        ReDim cmdhis_time(0)
        ReDim cmdhis(0)

        ProgressBar1.Visible = False

        ' The hide step must run before the boxes are built, because it also resets the lab
        ' counters that the progress checks read later.
        Call procto_visinviscontrols()
        Call create_labprogresstextboxes()

    End Sub
    ''' <summary>
    ''' Hides the lab steps header, the note and progress rows 4 and 5 by giving them zero height,
    ''' then clears the captured console text and attempt counters.
    ''' </summary>
    Private Sub procto_visinviscontrols()
        lbllabsteps.Visible = False
        lblnote.Visible = False

        TableLayoutPanel1.RowStyles(4).SizeType = SizeType.Percent
        TableLayoutPanel1.RowStyles(4).Height = 0


        TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Percent
        TableLayoutPanel1.RowStyles(5).Height = 0
        Panel2.BorderStyle = BorderStyle.None

        strconsoleres1 = ""
        strtmpuserconsolecommands = ""
        intlabattemptedcnt = 0
        gintprevlabind = 0

        ' Clears the lab_reset flag on every row of Lab_DemoExercises, not just the current lab.
        Dim cmd As New OleDbCommand("update Lab_DemoExercises set lab_reset=no", con)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Builds ten sets of controls inside Panel2: a caption label, a count label showing
    ''' "done/total" and a bar text box under them, laid out left to right and all hidden until a
    ''' lab is shown.
    ''' </summary>
    Private Sub create_labprogresstextboxes()
        Dim i As Integer
        ReDim txtlabsteps(0)
        ReDim txtincsteps(0)
        ReDim lblincsteps(0)
        ' Each pass fills slot i and then grows every array by one, so after the loop each array
        ' has 11 slots with the last one empty; the loops that read these arrays stop at UBound -
        ' 1 for that reason.
        For i = 0 To 9
            txtlabsteps(i) = New Label()
            txtincsteps(i) = New TextBox()
            lblincsteps(i) = New Label()
            txtlabsteps(i).Name = "txtlabsteps" & i + 1
            txtincsteps(i).Name = "txtincsteps" & i + 1
            lblincsteps(i).Name = "lblincsteps" & i + 1
            lblincsteps(i).AutoSize = True
            txtlabsteps(i).Size = New Size(10, 20)
            txtincsteps(i).Size = New Size(10, 16)
            txtincsteps(i).BorderStyle = BorderStyle.Fixed3D
            lblincsteps(i).Font = New Font("Arial", 10, FontStyle.Regular)
            txtlabsteps(i).Font = New Font("Arial", 9, FontStyle.Regular)
            txtincsteps(i).Font = New Font("Arial", 10, FontStyle.Regular)
            txtlabsteps(i).AutoSize = True
            txtlabsteps(i).BorderStyle = BorderStyle.FixedSingle

            ' The first set starts at x = 134; each later caption starts 2 pixels right of the
            ' previous count label, and its bar lines up under its count label at y = 28.
            If i = 0 Then
                lblincsteps(i).Left = 134
                lblincsteps(i).Top = 5
                txtlabsteps(i).Top = 3
                txtlabsteps(i).Left = lblincsteps(i).Left + lblincsteps(i).Width + 2

                txtincsteps(i).Top = 28
                txtincsteps(i).Left = txtlabsteps(i).Left

            Else
                txtlabsteps(i).Top = 3
                lblincsteps(i).Top = 5
                lblincsteps(i).Left = txtlabsteps(i - 1).Left + txtlabsteps(i - 1).Width + 2

                txtlabsteps(i).Left = lblincsteps(i).Left + lblincsteps(i).Width + 2
                txtincsteps(i).Top = 28
                txtincsteps(i).Left = txtlabsteps(i - 1).Left + txtlabsteps(i - 1).Width + 2 + lblincsteps(i).Width + 2
            End If
            txtlabsteps(i).Visible = False
            txtincsteps(i).Visible = False
            lblincsteps(i).Visible = False
            Panel2.Controls.Add(txtlabsteps(i))
            Panel2.Controls.Add(txtincsteps(i))
            Panel2.Controls.Add(lblincsteps(i))
            ReDim Preserve txtincsteps(UBound(txtincsteps) + 1)
            ReDim Preserve txtlabsteps(UBound(txtlabsteps) + 1)
            ReDim Preserve lblincsteps(UBound(lblincsteps) + 1)

        Next

    End Sub


    ''' <summary>
    ''' Runs the lab progress check on every key, then does command-history recall for Up and Down
    ''' once a first command exists.
    ''' </summary>
    Private Sub txtconsole_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtconsole.KeyDown

        Dim prevstcmd As String
        ' Mono's RichTextBox inserts the Tab at key down; the Tab handler below expects it after key press.
        If e.KeyCode = Keys.Tab Then e.Handled = True

        ' The lab check runs before the display-mode exits below, so progress still updates while
        ' a delete prompt, ping or telnet output is showing.
        Call condition_progressbarcheckfor_consolelab()

        txtconsole.ReadOnly = False

        If del_response = True Then
            Exit Sub
        End If
        If ping_res_display = True Then
            Exit Sub
        End If

        If telnet_res_display = True Then
            Exit Sub
        End If
        Dim txtlines() As String
        ' Nothing is done until the console holds at least one paragraph break, i.e. until the
        ' banner has been turned into a prompt line.
        If InStr(txtconsole.Rtf, "\par") = 0 Then
            Exit Sub
        End If
        ' prevstcmd ends up as the console's last line, the prompt plus any partly typed command,
        ' whose length is cut off before a recalled command is written in.
        txtlines = Split(Trim(txtconsole.Text & vbLf), vbLf)
        If txtlines(UBound(txtlines)) <> "" Then
            prevstcmd = txtlines(UBound(txtlines) - 1)
            prevstcmd = prevstcmd.Trim
        Else
            prevstcmd = txtlines(UBound(txtlines) - 1)
        End If
        Dim str1 As String
        If e.KeyCode = Keys.Up And not_first_cmd = True Then
            If from_down = True Then
                from_down = False
                Exit Sub
            End If
            ' Example: with cmdhis holding 3 entries (UBound 2) and uparrow_cmd at 5, it is
            ' clamped to 3 and decremented to 2, recalling the newest entry; once it goes below 0
            ' the text is left as is.
            If uparrow_cmd > UBound(cmdhis) Then
                uparrow_cmd = UBound(cmdhis) + 1
            End If
            uparrow_cmd = uparrow_cmd - 1
            If uparrow_cmd >= 0 Then
                ' This takes everything except the last line (from Text: Mono's SelectedText is empty
                ' once the text was rewritten), then rewrites the whole text as that prefix + prompt
                ' + recalled command.
                str1 = Microsoft.VisualBasic.Left(txtconsole.Text, Len(txtconsole.Text) - Len(prevstcmd))
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = str1 + cli_prompt + cmdhis(uparrow_cmd)
            End If

            ' The synthetic Down key raises another KeyDown; from_up set below makes that event
            ' leave without moving the history index.
            SendKeys.Send("{DOWN}")
            SendKeys.Send("{END}")

            from_up = True
            Exit Sub
        End If
        If e.KeyCode = Keys.Down And not_first_cmd = True Then
            If from_up = True Then
                from_up = False
                Exit Sub

            End If
            ' Example: after recalling index 0, Down moves to 1 and shows cmdhis(1); going past
            ' UBound leaves the console text unchanged.
            If uparrow_cmd < 0 Then
                uparrow_cmd = 0
            End If

            uparrow_cmd = uparrow_cmd + 1
            If uparrow_cmd <= UBound(cmdhis) Then
                str1 = Microsoft.VisualBasic.Left(txtconsole.Text, Len(txtconsole.Text) - Len(prevstcmd))
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = str1 + cli_prompt + cmdhis(uparrow_cmd)
            End If

            SendKeys.Send("{END}")
        End If

    End Sub

    ''' <summary>
    ''' Only when the lab is neither shown as completed nor refreshed on its first attempt does it
    ''' go on to match the typed commands.
    ''' </summary>
    Private Sub condition_progressbarcheckfor_consolelab()

        'check if lab is attempted
        If check_labattempted_completed() = False Then
            Call procto_checkforlab()
        End If

    End Sub
    ''' <summary>
    ''' Reads the current lab's attempted and completed flags (fifth and sixth columns); with no
    ''' matching row both stay False and the function returns False.
    ''' </summary>
    Private Function check_labattempted_completed() As Boolean
        Dim cmd As New OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, con)
        Dim re As OleDbDataReader
        Dim labattempt, labcmplt As Boolean
        re = cmd.ExecuteReader()
        If re.HasRows Then
            re.Read()
            labattempt = re(4)
            labcmplt = re(5)

        End If
        re.Close()

        ' A lab already completed is shown fully filled each time a key is pressed and the
        ' function returns True, which skips command matching.
        If labattempt = True And labcmplt = True Then
            Call enablecontrolsforlabcompleted()
            ProgressBar1.Value = ProgressBar1.Maximum
            Call procto_increment_labprogresstext_forcompletion()
            gblnlabsuccess = False
            gintlabcomplete = 0
            txtconsole.Focus()
            Call proctoset_txtcontents()

            check_labattempted_completed = True

            Exit Function
        End If

        ' intlabattemptedcnt is raised inside enablecontrolsforlabcompleted, so this branch runs
        ' once per attempt until it is set back to 0.
        If labattempt = True And labcmplt = False And intlabattemptedcnt = 0 Then


            Call enablecontrolsforlabcompleted()
            ' Commands typed before the lab panel was shown are added to the captured console text
            ' so that they count toward the answers.
            If Not strtmpuserconsolecommands = "" Then
                strconsoleres1 = strconsoleres1 + vbCrLf + strtmpuserconsolecommands
            End If
            Call procto_increment_labprogresstext_forlabsuccess()
            gblnlabsuccess = False
            ' gintlabcomplete is raised on each successful completion check, so = 1 means this is
            ' the first time the lab is found complete.
            If checkfor_labcompletion() = True And gintlabcomplete = 1 Then
                ProgressBar1.Value = ProgressBar1.Maximum
                Call procto_increment_labprogresstext_forlabsuccess()
                gblnlabsuccess = False
                Call save_labcompleted()
                txtconsole.Focus()

                check_labattempted_completed = True

            End If
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Resets every progress set to an empty, hidden state, then shows row 5 at 65 pixels with its
    ''' border and the lab header, and reloads the steps for the current lab.
    ''' </summary>
    Private Sub enablecontrolsforlabcompleted()
        Dim i As Integer
        For i = 0 To UBound(txtincsteps) - 1
            txtincsteps(i).BackColor = Color.White
            txtincsteps(i).Width = 5
            txtincsteps(i).Height = 16
        Next

        For i = 0 To UBound(txtlabsteps) - 1
            txtlabsteps(i).Size = New Size(10, 20)
            txtlabsteps(i).Text = ""
            txtlabsteps(i).Visible = False
            txtincsteps(i).Visible = False
            lblincsteps(i).Visible = False
        Next
        Call proctoset_txtcontents()

        TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(5).Height = 65
        Panel2.BorderStyle = BorderStyle.FixedSingle
        lbllabsteps.Visible = True
        lblnote.Visible = True
        Call fetch_labsteps()
        intlabattemptedcnt = intlabattemptedcnt + 1

    End Sub
    ''' <summary>
    ''' Only when frm_load_labs is set: redraws the console as the banner followed by a fresh prompt
    ''' line and clears the captured text and attempt counter.
    ''' </summary>
    Private Sub proctoset_txtcontents()
        If frm_load_labs = True Then
            frm_load_labs = False
            txtconsole.Clear()
            txtconsole.Text = "          The switch simulator is a software-based tool provided for learning purpose." + ControlChars.NewLine + "                                  Press " + Chr(34) + "Enter" + Chr(34) + " to start"
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            txtconsole.SelectedText = txtconsole.Text + ControlChars.NewLine + cli_prompt
            txtconsole.Focus()
            strconsoleres1 = ""
            intlabattemptedcnt = 0
        End If

    End Sub

    ''' <summary>
    ''' Fills the current device's bar if the previous match found all its commands, then, with a
    ''' lab selected (index not 0), checks whether every device has succeeded.
    ''' </summary>
    Private Sub procto_checkforlab()


        If gblnlabsuccess = True Then
            Call procto_increment_labprogresstext_forlabsuccess1()
            gblnlabsuccess = False
        End If

        If gintlabind = 0 Then
            Exit Sub
        End If


        If checkfor_labcompletion() = True Then

            ' Acting only on a gintlabcomplete of 1 means the completion is saved and the captured
            ' text cleared just once, on the first complete check.
            If gintlabcomplete = 1 Then
                Call procto_increment_labprogresstext_forcompletion()
                gblnlabsuccess = False
                strconsoleres1 = ""
                intlabattemptedcnt = 0
                Call save_labcompleted()
                txtconsole.Focus()

                System.Windows.Forms.SendKeys.Send("{END}")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the bar and count of every device that has an answer row; bar width is 5 plus 3 pixels
    ''' per step, e.g. 4 steps gives 17, the same width reached by adding 3 per correct command.
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forcompletion()
        Dim cmd As New OleDbCommand("select * from Lab_DemoAnswers where labind=" & gintlabind, con)
        Dim re As OleDbDataReader
        Dim i As Integer
        Dim tstr() As String
        Dim labtxtind As Integer
        Dim atext As Integer
        Dim devnm As String


        re = cmd.ExecuteReader()
        Do While re.Read
            devnm = re(1)
            For i = 0 To UBound(txtincsteps) - 1

                ' Each bar's Tag has the form "device#index"; the index picks the matching
                ' caption, whose Tag holds the device's total number of steps.
                tstr = Split(txtincsteps(i).Tag, "#")
                If tstr(0) = devnm Then
                    labtxtind = tstr(1)
                    atext = txtlabsteps(labtxtind).Tag  'the no of attempts(answer) already entered into the console
                    txtincsteps(labtxtind).Width = 5
                    txtincsteps(labtxtind).Width = txtincsteps(labtxtind).Width + atext * 3
                    txtincsteps(labtxtind).Height = 16
                    txtincsteps(labtxtind).BackColor = Color.LightGreen
                    atext = txtlabsteps(labtxtind).Tag
                    txtlabsteps(labtxtind).Text = atext & "/" & atext
                End If
            Next i
        Loop
        re.Close()

    End Sub


    ''' <summary>
    ''' Matches the typed commands first, then compares the lab's total answer rows with those
    ''' marked successful; it returns True only when they are equal and not zero.
    ''' </summary>
    Private Function checkfor_labcompletion() As Boolean
        Dim re As OleDbDataReader
        Dim bl_lcmp As Boolean
        Dim ansno, labno As Integer

        bl_lcmp = False

        Call proctocheck_consolecommands()

        Dim cmd As New OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind, con)
        re = cmd.ExecuteReader()
        If re.HasRows Then
            re.Read()
            ansno = re(0)
        End If
        re.Close()

        Dim cmd1 As New OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
        re = cmd1.ExecuteReader()
        If re.HasRows Then
            re.Read()
            labno = re(0)
        End If
        re.Close()

        If labno <> 0 Then
            ' Example: three device rows with two successful gives 3 vs 2 and False; once the
            ' third succeeds both are 3 and gintlabcomplete is increased.
            If ansno = labno Then
                bl_lcmp = True
                gintlabcomplete = gintlabcomplete + 1
            End If
        End If

        checkfor_labcompletion = bl_lcmp

    End Function
    ''' <summary>
    ''' For each expected command of the current lab and device, builds the line the console would
    ''' show, "user@" + host + prompt + command, and looks for it case-insensitively among the
    ''' trimmed lines of the captured console text.
    ''' </summary>
    Private Sub proctocheck_consolecommands()

        Dim re As OleDbDataReader
        Dim str1 As String
        Dim fullcmd() As String
        Dim k, l As Integer
        Dim fcmd As String
        Dim b_res As Boolean
        Dim cmp_lab_bl As Boolean
        Dim totcmds As Integer
        Dim cmdtyp As String
        Dim cmdhostname As String
        Dim cmdprompt As String

        k = 0
        l = 0

        Dim cmd As New OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(system_device, ""))
        re = cmd.ExecuteReader()
        While re.Read
            b_res = False
            str1 = re(1) 'command
            cmdtyp = str1
            cmdhostname = re(2)
            cmdhostname = "user@" & cmdhostname
            cmdprompt = re(3)
            str1 = cmdhostname & cmdprompt & str1

            fullcmd = Split(strconsoleres1, vbCrLf)
            For k = 0 To UBound(fullcmd)
                fcmd = fullcmd(k)
                fcmd = Trim(fcmd)
                If UCase(str1) = UCase(fcmd) Then
                    Call update_lab_consoleanswers_table(cmdtyp)
                    b_res = True
                    l = l + 1
                    ' Only the first matching line counts, so l rises at most once per expected
                    ' command.
                    Exit For
                End If
            Next
            totcmds = totcmds + 1
        End While
        re.Close()

        ' l equals totcmds only when every expected row matched; with no rows both are 0 and b_res
        ' stays False, so nothing is marked. Example: 3 expected, 2 found gives l = 2 and no
        ' success.
        If b_res = True And totcmds = l Then
            Dim cmd1 As New OleDbCommand("select labsuccess from Lab_DemoAnswers where labind=" & gintlabind & " and devname=?", con)
            cmd1.Parameters.AddWithValue("@devname", If(system_device, ""))
            re = cmd1.ExecuteReader()
            If re.HasRows Then
                re.Read()
                cmp_lab_bl = re(0)
            End If
            re.Close()
            ' The device's success is marked and gblnlabsuccess raised only the first time, so its
            ' bar is filled once in procto_checkforlab.
            If cmp_lab_bl = False Then
                gblnlabsuccess = True
                Dim cmd2 As New OleDbCommand("update Lab_DemoAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
                cmd2.Parameters.AddWithValue("@devname", If(system_device, ""))
                cmd2.ExecuteNonQuery()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Marks one expected command as answered and moves the device's count and bar forward; a
    ''' command already answered returns early, so repeating it does not count twice.
    ''' </summary>
    Private Sub update_lab_consoleanswers_table(ByVal strcmdtyped As String)
        Dim cmd As New OleDbCommand("select * from LabDemoConsole_Answers where command=? and labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@command", If(strcmdtyped, ""))
        cmd.Parameters.AddWithValue("@devname", If(system_device, ""))
        Dim re As OleDbDataReader
        Dim tstr() As String
        Dim labtxtind, labno As Integer
        Dim ufield As Boolean
        Dim txtcnt As Integer
        Dim no_steps As Integer

        re = cmd.ExecuteReader()
        re.Read()
        ufield = re(4)
        re.Close()

        If ufield = True Then
            Exit Sub
        End If
        Dim cmd1 As New OleDbCommand("update LabDemoConsole_Answers set userans=yes where command=? and labind=" & gintlabind & " and devname=?", con)
        cmd1.Parameters.AddWithValue("@command", If(strcmdtyped, ""))
        cmd1.Parameters.AddWithValue("@devname", If(system_device, ""))
        cmd1.ExecuteNonQuery()

        ' Finds the first bar tagged for the current device; its caption Tag gives the total step
        ' count.
        For labtxtind = 0 To UBound(txtincsteps) - 1
            tstr = Split(txtincsteps(labtxtind).Tag, "#")
            If tstr(0) = system_device Then
                txtcnt = tstr(1)
                labno = txtlabsteps(labtxtind).Tag
                Exit For
            End If
        Next
        ' Example: with 5 steps in all and 2 rows now answered, the count shows "2/5" and the bar
        ' grows by 3 pixels.
        no_steps = functoret_numberofsteps()
        txtlabsteps(txtcnt).Text = no_steps & "/" & labno
        txtincsteps(txtcnt).Width = txtincsteps(txtcnt).Width + 3
        txtincsteps(txtcnt).Height = 16
        txtincsteps(txtcnt).BackColor = Color.LightGreen

    End Sub
    ''' <summary>
    ''' Counts the answered command rows for the current lab and device by stepping through the
    ''' reader.
    ''' </summary>
    Private Function functoret_numberofsteps() As Integer
        Dim cmd As New OleDbCommand("select * from LabDemoConsole_Answers where userans=yes and labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(system_device, ""))
        Dim re As OleDbDataReader
        Dim i As Integer

        re = cmd.ExecuteReader()
        While re.Read
            i = i + 1
        End While
        re.Close()

        functoret_numberofsteps = i

    End Function
    ''' <summary>
    ''' Fills the first bar tagged for the current device and shows its count as "total/total".
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forlabsuccess1()
        Dim i As Integer
        Dim tstr() As String
        Dim labtxtind As Integer
        Dim atext As Integer

        For i = 0 To UBound(txtincsteps) - 1

            tstr = Split(txtincsteps(i).Tag, "#")
            If tstr(0) = system_device Then
                labtxtind = tstr(1)
                txtincsteps(labtxtind).Width = txtincsteps(labtxtind).Width + 3
                txtincsteps(labtxtind).Height = 16
                txtincsteps(labtxtind).BackColor = Color.LightGreen
                atext = txtlabsteps(labtxtind).Tag
                txtlabsteps(labtxtind).Text = atext & "/" & atext
                Exit For
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Sends each typed character to its handler by character code; while ping or telnet output is
    ''' showing, only Ctrl+C (code 3) is handled.
    ''' </summary>
    Private Sub txtconsole_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtconsole.KeyPress
        ' The top-level command names are reloaded on every key press before any of the exits
        ' below.
        top_levelcmds(0) = "edit"
        top_levelcmds(1) = "set"
        top_levelcmds(2) = "top"
        top_levelcmds(3) = "run"
        top_levelcmds(4) = "run"
        If InStr(txtconsole.Rtf, "\par") = 0 Then
            Exit Sub
        End If
        Dim keycode1 As Integer
        keycode1 = Convert.ToInt32(e.KeyChar)

        If keycode1 = 13 And ping_res_display = False And telnet_res_display = False Then
            ' Mono's RichTextBox adds Enter's newline after key press (Windows' at key down): put in here.
            e.Handled = True : txtconsole.AppendText(vbLf)
            Call procfor_keyascii13()
            Exit Sub
        End If
        If (keycode1 = 9 Or keycode1 = 32) And ping_res_display = False And telnet_res_display = False Then
            Call procfor_keyascii9and32(keycode1)
            ' A Tab is added to the console only after its handler runs, since KeyDown already
            ' stopped the control from inserting it.
            If keycode1 = 9 Then txtconsole.AppendText(vbTab)
            Exit Sub
        End If
        If keycode1 = 63 And ping_res_display = False And telnet_res_display = False Then '63 is ascii for question (?)
            Call procfor_keyascii63()
            Exit Sub
        End If
        If keycode1 = 8 And not_bkspace = False And ping_res_display = False And telnet_res_display = False Then
            Call procfor_keyascii8()
            Exit Sub
        End If

        ' When not_bkspace is set, one backspace is swallowed without calling the handler and the
        ' flag is cleared.
        If keycode1 = 8 And not_bkspace = True And ping_res_display = False And telnet_res_display = False Then
            not_bkspace = False
            Exit Sub
        End If

        If keycode1 = 3 And ping_res_display = True Then
            Call procfor_keyascii3()
            Exit Sub
        End If

    End Sub
    Private Sub txtconsole_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtconsole.MouseMove

    End Sub


End Class
