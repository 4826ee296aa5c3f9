' Runs the simulator console's "up" command, refreshes the lab-progress strip whenever the form is
' activated, saves and loads configurations, and remembers window placement. Activation calls
' proctocheckfor_labcompletion, which hides or rebuilds the step indicators from the OleDb tables
' through fetch_labsteps and then colours them through
' procto_increment_labprogresstext_forlabsuccess. The indicator arrays txtincsteps, txtlabsteps
' and lblincsteps share one index, and fetch_labsteps must fill their Tag values before the
' colouring step can match devices. Saving copies the working file jconfig_pmt.jcf to the chosen
' path and writes a sibling .tbl file; loading copies the chosen file back into the three working
' files, loads its .tbl, and rebuilds the device mapping and the console prompt.
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    'variable definitions

    Public Function up_check(ByVal cmd_typed As String) As Boolean
        ' Moves the edit level up by dropping trailing words from the bracketed banner until
        ' statementpath_check accepts the path or only "edit" remains. A command with more than
        ' one word leaves cmd_status at the failure text, and the function returns True on every
        ' path.
        Dim flg As Boolean
        Dim i As Integer
        Dim cmd_split() As String
        Dim up_cmd As String

        ' Both exits of the level walk clear this text, so it stays set only when the typed
        ' command has more than one word.
        cmd_status = "Cannot move to the required level"
        up_config = True
        flg = True

        'code to check the up command
        If UBound(Split(cmd_typed, " ")) = 0 Then
            ' Strips the brackets from the banner, so "[edit a b]" becomes "edit a b".
            up_cmd = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
            up_cmd = Strings.Right(up_cmd, Len(up_cmd) - 1)
            ' Each pass keeps only the words between the first and last ones. For "edit a b", the
            ' split gives three words, i runs from 1 to 1, and the result is "edit a". If
            ' statementpath_check rejects "edit a", the next pass yields "edit".
            Do
                cmd_split = Split(up_cmd, " ")
                up_cmd = "edit"
                For i = 1 To UBound(cmd_split) - 1
                    up_cmd = up_cmd & " " & cmd_split(i)
                Next
                mode = "cm"
                ' Reaching the top level ends the loop without calling statementpath_check. A
                ' banner of "[edit]" yields "edit" on the first pass, because the For body never
                ' runs.
                If up_cmd = "edit" Then
                    cmd_banner = up_cmd
                    cmd_banner = "[" & cmd_banner & "]"
                    cmd_status = ""
                    Exit Do
                End If
            Loop Until statementpath_check(up_cmd) = True
            ' Both the Exit Do path and the accepted path reach these lines, so the banner is
            ' always rebuilt from up_cmd.
            cmd_banner = up_cmd
            cmd_banner = "[" & cmd_banner & "]"
            cmd_status = ""
            not_bkspace = True
            ' Keeps a copy of the new banner together with not_bkspace.
            cmd_banner_backup = cmd_banner
        End If
        'code to check the up command
        Return flg
    End Function

    Private Sub cmdexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdexit.Click
        Me.Close()
    End Sub

    Private Sub frmswitchsim_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each activation reruns the full refresh, for example on returning from another window.
        proctocheckfor_labcompletion()
    End Sub

    ''' <summary>
    ''' Hides the lab UI when no lab is selected. Otherwise it resets the indicators while no device
    ''' is marked successful, then applies any pending success and finalizes completion.
    ''' </summary>
    Private Sub proctocheckfor_labcompletion()
        'code to make the label's visible at the time of selection of the lab
        enabledisablecontrols()
        'code to make the label's visible at the time of selection of the lab
        If gintlabind <> 0 Then
            ' False means no Lab_DemoAnswers row for this lab has labsuccess set, so the strip is
            ' rebuilt from defaults.
            If checkfor_labsuccess() = False Then
                proctoset_defvalues_labprogresstext()
                ' Row 5 gets a fixed 65-pixel height to show the strip. enabledisablecontrols
                ' collapses it to 0 percent when no lab is selected.
                TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Absolute
                TableLayoutPanel1.RowStyles(5).Height = 65
                Panel2.BorderStyle = BorderStyle.FixedSingle
                lbllabsteps.Visible = True
                lblnote.Visible = True
                proctoset_txtcontents()
            End If
        End If

        ' Everything below runs only while check_labattempted_completed returns False.
        If check_labattempted_completed() = False Then
            ' gblnlabsuccess is used once: the bars are updated and the flag is cleared, so later
            ' activations do not repeat the update.
            If gblnlabsuccess = True Then
                procto_increment_labprogresstext_forlabsuccess()
                gblnlabsuccess = False
            End If
            If gintlabind <> 0 Then
                If checkfor_labcompletion() = True Then
                    ' Completion is finalized only when gintlabcomplete equals 1: the bar is
                    ' filled, the lab is reset in the database and saved, and the console buffers
                    ' and attempt counter are cleared.
                    If gintlabcomplete = 1 Then
                        ProgressBar1.Value = ProgressBar1.Maximum
                        procto_increment_labprogresstext_forcompletion()
                        ' lab_reset becomes no on this lab's row of Lab_DemoExercises only.
                        Dim cmdreset As New OleDb.OleDbCommand("update Lab_DemoExercises set lab_reset=no where labind=?", con)
                        cmdreset.Parameters.AddWithValue("@labind", gintlabind)
                        cmdreset.ExecuteNonQuery()
                        save_labcompleted()
                        strconsoleres1 = ""
                        strtmpuserconsolecommands = ""
                        intlabattemptedcnt = 0
                        txtconsole.Focus()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each device of the current lab, this finds the indicator whose Tag starts with that
    ''' device name, then counts its console answers whose fifth column is true. The bar width is 5
    ''' pixels plus 3 per done step, and the text shows done/total. For example, 2 of 4 steps done
    ''' gives width 11 and "2/4".
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forlabsuccess()
        Dim devarr() As String
        Dim k As Integer
        Dim strtmpdevname As String
        Dim rstlabanswers As OleDb.OleDbDataReader
        Dim cmdlabanswers As OleDb.OleDbCommand

        Dim rstlabconsoleans As OleDb.OleDbDataReader
        Dim cmdlabco As OleDb.OleDbCommand
        Dim strtmpstepcnt As Integer

        Dim i, tmpamtcounter As Integer

        cmdlabanswers = New OleDb.OleDbCommand("select * from Lab_DemoAnswers where labind=?", con)
        cmdlabanswers.Parameters.AddWithValue("@labind", gintlabind)
        rstlabanswers = cmdlabanswers.ExecuteReader()
        Do While rstlabanswers.Read()
            ' The second column of Lab_DemoAnswers is used as the device name, which is compared
            ' with the part of the Tag before "#".
            strtmpdevname = rstlabanswers(1)
            ' The loop stops at UBound - 1, so the last array element is never examined. The other
            ' indicator loops in this class have the same bound.
            For k = 0 To UBound(txtincsteps) - 1
                devarr = Split(CStr(txtincsteps(k).Tag), "#")
                If devarr(0) = strtmpdevname Then
                    i = CInt(devarr(1))
                    ' The total comes from the Tag that fetch_labsteps stored as the device's
                    ' command count.
                    strtmpstepcnt = CInt(txtlabsteps(i).Tag)
                    cmdlabco = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where labind=? and devname=?", con)
                    cmdlabco.Parameters.AddWithValue("@labind", gintlabind)
                    cmdlabco.Parameters.AddWithValue("@devname", strtmpdevname)
                    tmpamtcounter = 0
                    rstlabconsoleans = cmdlabco.ExecuteReader()
                    Do While rstlabconsoleans.Read()
                        ' Rows that are not done leave the indicator unchanged, so a device with
                        ' no done steps keeps its default look.
                        If CBool(rstlabconsoleans.Item(4)) = True Then
                            tmpamtcounter = tmpamtcounter + 1
                            txtincsteps(i).Height = 16
                            txtincsteps(i).BackColor = Color.LightGreen
                            txtincsteps(i).Width = 5 + tmpamtcounter * 3
                            txtlabsteps(i).Text = CStr(tmpamtcounter) & "/" & CStr(strtmpstepcnt)
                        End If
                    Loop
                    rstlabconsoleans.Close()
                    ' Only the first indicator that matches a device is updated.
                    Exit For
                End If
            Next
        Loop
        rstlabanswers.Close()
    End Sub

    ''' <summary>
    ''' Counts done steps (fifth column true) across all devices of the lab. The indicators are
    ''' reset and rebuilt only when that count is zero, so a lab with any progress keeps its current
    ''' layout.
    ''' </summary>
    Private Sub proctoset_defvalues_labprogresstext()
        Dim rstvar As OleDb.OleDbDataReader
        Dim cmdvar As OleDb.OleDbCommand
        Dim lngcntlabsteps As Integer = 0
        Dim i As Integer
        cmdvar = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where labind=?", con)
        cmdvar.Parameters.AddWithValue("@labind", gintlabind)
        rstvar = cmdvar.ExecuteReader
        Do While rstvar.Read
            If CBool(rstvar.Item(4)) = True Then
                lngcntlabsteps = lngcntlabsteps + 1
            End If
        Loop
        rstvar.Close()
        If lngcntlabsteps = 0 Then
            For i = 0 To UBound(txtincsteps) - 1
                txtincsteps(i).BackColor = Color.White
                txtincsteps(i).Width = 5
                txtincsteps(i).Height = 16
                txtlabsteps(i).Text = ""
                ' Shrinks the text box back to its default size before fetch_labsteps positions it
                ' again.
                txtlabsteps(i).Size = New Size(10, 20)
                txtlabsteps(i).Visible = False
                txtincsteps(i).Visible = False
                lblincsteps(i).Visible = False
            Next
            fetch_labsteps()
        End If
    End Sub

    ''' <summary>
    ''' For each device row of the lab, this counts that device's console answer rows to get its
    ''' total and shows "0/total". It then lays the label, text and bar out left to right. lngcnt
    ''' and lngcnt1 rise together, so one index addresses all three arrays.
    ''' </summary>
    Private Sub fetch_labsteps()
        Dim rstincsteps As OleDb.OleDbDataReader
        Dim cmdincsteps As OleDb.OleDbCommand
        Dim strtmpdevname As String
        Dim rstlabsteps As OleDb.OleDbDataReader
        Dim cmdlabsteps As OleDb.OleDbCommand
        Dim lngcnt1, lngcnt As Integer
        lngcnt = 0
        lngcnt1 = 0
        cmdincsteps = New OleDb.OleDbCommand("select devname from Lab_DemoAnswers where labind=?", con)
        cmdincsteps.Parameters.AddWithValue("@labind", gintlabind)
        rstincsteps = cmdincsteps.ExecuteReader()
        Do While rstincsteps.Read()
            Dim lngitems As Integer = 0
            strtmpdevname = rstincsteps.Item(0)
            functoret_numberofsteps_foradevice(strtmpdevname)
            cmdlabsteps = New OleDb.OleDbCommand("select command from LabDemoConsole_Answers where devname=? and labind=?", con)
            cmdlabsteps.Parameters.AddWithValue("@devname", strtmpdevname)
            cmdlabsteps.Parameters.AddWithValue("@labind", gintlabind)
            rstlabsteps = cmdlabsteps.ExecuteReader()
            Do While rstlabsteps.Read
                lngitems = lngitems + 1
            Loop
            rstlabsteps.Close()
            ' A device with three command rows shows "0/3".
            txtlabsteps(lngcnt1).Text = "0" & "/" & CStr(lngitems)
            lblincsteps(lngcnt1).Visible = True
            lblincsteps(lngcnt1).Text = strtmpdevname & ":"
            ' Stores a Tag such as "SW1#0", which procto_increment_labprogresstext_forlabsuccess
            ' splits on "#" to find the index.
            txtincsteps(lngcnt).Tag = strtmpdevname & "#" & CStr(lngcnt)
            ' The total count is kept as the Tag and later read back with CInt.
            txtlabsteps(lngcnt1).Tag = lngitems
            If lngcnt = 0 Then
                ' The first device starts 10 pixels right of lbllabsteps. Each text box sits 2
                ' pixels right of its label, and each bar sits at top 28 under its text box.
                lblincsteps(lngcnt).Left = lbllabsteps.Left + lbllabsteps.Width + 10
                lblincsteps(lngcnt).Top = 9
                txtlabsteps(lngcnt).Top = 9
                txtlabsteps(lngcnt).Left = lblincsteps(lngcnt).Left + lblincsteps(lngcnt).Width + 2
                txtincsteps(lngcnt).Top = 28
                txtincsteps(lngcnt).Left = txtlabsteps(lngcnt).Left
            Else
                txtlabsteps(lngcnt).Top = 9
                lblincsteps(lngcnt).Top = 9
                ' Each later label starts 10 pixels right of the previous device's text box, so
                ' the label widths set by the text above decide the spacing.
                lblincsteps(lngcnt).Left = txtlabsteps(lngcnt - 1).Left + txtlabsteps(lngcnt - 1).Width + 10
                txtlabsteps(lngcnt).Left = lblincsteps(lngcnt).Left + lblincsteps(lngcnt).Width + 2
                txtincsteps(lngcnt).Top = 28
                txtincsteps(lngcnt).Left = txtlabsteps(lngcnt).Left
            End If
            txtlabsteps(lngcnt1).Visible = True
            lngcnt1 = lngcnt1 + 1
            lngcnt = lngcnt + 1
        Loop
        rstincsteps.Close()
    End Sub

    ''' <summary>
    ''' Returns the number of LabDemoConsole_Answers rows for the device in the current lab. A
    ''' Nothing name is sent as an empty string.
    ''' </summary>
    Private Function functoret_numberofsteps_foradevice(ByVal strtmpdevname As String) As Integer
        Dim numlabsteps As Integer
        Dim rstlabsteps As OleDb.OleDbDataReader
        Dim cmdlabsteps As OleDb.OleDbCommand
        Dim numitems As Integer
        cmdlabsteps = New OleDb.OleDbCommand("select command from LabDemoConsole_Answers where devname=? and labind=?", con)
        cmdlabsteps.Parameters.AddWithValue("@devname", If(strtmpdevname, ""))
        cmdlabsteps.Parameters.AddWithValue("@labind", gintlabind)
        rstlabsteps = cmdlabsteps.ExecuteReader()
        Do While rstlabsteps.Read()
            numitems = numitems + 1
        Loop
        rstlabsteps.Close()
        numlabsteps = numitems
        Return numlabsteps
    End Function

    ''' <summary>
    ''' Acts only when no lab is selected (gintlabind = 0). It collapses rows 4 and 5 to zero,
    ''' clears the stored console result and the attempt counter, and hides the indicators.
    ''' </summary>
    Private Sub enabledisablecontrols()
        Dim k As Integer
        If gintlabind = 0 Then
            lbllabsteps.Visible = False
            lblnote.Visible = False
            TableLayoutPanel1.RowStyles.Item(4).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles.Item(4).Height = 0
            TableLayoutPanel1.RowStyles.Item(5).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles.Item(5).Height = 0
            strconsoleres1 = ""
            intlabattemptedcnt = 0
            ' The indicator arrays may not exist yet, so they are hidden only when txtincsteps has
            ' been created.
            If Not txtincsteps Is Nothing Then
                For k = 0 To UBound(txtincsteps) - 1
                    txtincsteps(k).Visible = False
                Next
                For k = 0 To UBound(txtlabsteps) - 1
                    txtlabsteps(k).Visible = False
                Next
                For k = 0 To UBound(lblincsteps) - 1
                    lblincsteps(k).Visible = False
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The query already filters on labsuccess=yes, so any returned row makes the result True.
    ''' </summary>
    Private Function checkfor_labsuccess() As Boolean
        Dim labsuccessflag As Boolean
        Dim rstlabselect As OleDb.OleDbDataReader
        Dim cmdlabselect As OleDb.OleDbCommand
        Dim cntrecs As Integer
        cntrecs = 0
        cmdlabselect = New OleDb.OleDbCommand("select labsuccess from Lab_DemoAnswers where labind=? and labsuccess=yes", con)
        cmdlabselect.Parameters.AddWithValue("@labind", gintlabind)
        rstlabselect = cmdlabselect.ExecuteReader()
        Do While rstlabselect.Read()
            If CBool(rstlabselect.Item(0)) = True Then
                cntrecs = cntrecs + 1
            End If
        Loop
        rstlabselect.Close()
        If cntrecs > 0 Then
            labsuccessflag = True
        Else
            labsuccessflag = False
        End If
        Return labsuccessflag
    End Function

    ''' <summary>
    ''' SaveSetting writes under the current user's VB and VBA program-settings registry key. A
    ''' maximized window stores only Max=2 and keeps the last normal bounds, a normal window stores
    ''' its bounds with Max=0, and a minimized window stores nothing.
    ''' </summary>
    Private Sub saveform_settingstoregistry()
        If Me.WindowState = FormWindowState.Maximized Then
            SaveSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Max", CStr(2))
        ElseIf Me.WindowState = FormWindowState.Normal Then
            SaveSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Left", CStr(Me.Left))
            SaveSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Top", CStr(Me.Top))
            SaveSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Width", CStr(Me.Width))
            SaveSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Height", CStr(Me.Height))
            SaveSetting("CiscoJunos_SwitchSim", "frmswitchsim", "Max", CStr(0))
        End If
    End Sub

    Private Sub checkforadobereader_toopenthemanual()
    End Sub

    ''' <summary>
    ''' Copies the working file jconfig_pmt.jcf line by line to the chosen .jcf path, then saves the
    ''' tables beside it under the same name with a .tbl extension. The progress bar advances from
    ''' 10 to 40 out of a maximum of 70.
    ''' </summary>
    Private Sub cmdsaveconf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdsaveconf.Click
        Dim svdconffile As SaveFileDialog = New SaveFileDialog
        Dim strger As String = ""
        Dim strtmpbuf As String
        Dim tmpfilenum As Integer
        Dim tmpfilenum2 As Integer
        Dim lngprogress As Integer = 10
        Dim strtmpfilepath As String
        Dim strarytable() As String
        Dim lngvarcntr As Integer
        svdconffile.Title = "Save Config As"
        svdconffile.Filter = "jconfig(*.jcf)|*.jcf"
        svdconffile.FilterIndex = 1
        svdconffile.InitialDirectory = gstrpath & "\user_conf\"
        If svdconffile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strger = svdconffile.FileName
            If strger <> "" Then
                ProgressBar1.Visible = True
                ProgressBar1.Minimum = 0
                ProgressBar1.Maximum = 70
                ProgressBar1.Value = lngprogress
                lngprogress = lngprogress + 10
                ' FreeFile is called again only after the first FileOpen, so the two channels get
                ' different numbers. The nested Finally blocks close both channels even if the
                ' copy throws.
                tmpfilenum = FreeFile()
                FileOpen(tmpfilenum, gstrpath & "\jconfig_pmt.jcf", OpenMode.Input, , )
                Try
                    tmpfilenum2 = FreeFile()
                    FileOpen(tmpfilenum2, strger, OpenMode.Output, , )
                    Try
                        Do While Not EOF(tmpfilenum)
                            strtmpbuf = LineInput(tmpfilenum)
                            PrintLine(tmpfilenum2, strtmpbuf)
                        Loop
                    Finally
                        FileClose(tmpfilenum2)
                    End Try
                Finally
                    FileClose(tmpfilenum)
                End Try
                ProgressBar1.Value = lngprogress
                lngprogress = lngprogress + 10
                Dim lngvar As Integer
                ' Splits the chosen path into folder and file name at the last backslash.
                lngvar = InStrRev(strger, "\")
                strtmpfilepath = Strings.Left(strger, lngvar)
                strger = Strings.Right(strger, Len(strger) - lngvar)
                strarytable = Split(strger, ".")
                strger = strarytable(0)
                ' Rejoins every part except the last extension. "lab1.v2.jcf" becomes "lab1.v2",
                ' and then "lab1.v2.tbl". A name without a dot, such as "lab1", becomes
                ' "lab1.tbl".
                For lngvarcntr = 1 To UBound(strarytable) - 1
                    strger = strger & "." & strarytable(lngvarcntr)
                Next
                ProgressBar1.Value = lngprogress
                lngprogress = lngprogress + 10
                strger = strger & "."
                strger = strtmpfilepath & strger & "tbl"
                save_tables(strger)
                ProgressBar1.Value = lngprogress
                lngprogress = lngprogress + 30
                MsgBox("Configuration saved successfully")
                txtconsole.Focus()
                ProgressBar1.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen file into jconfig_pmt.jcf, jconfig_tmp.jcf and jconfig_tmp1.jcf in one
    ''' pass, then loads the matching .tbl file and rebuilds the device names and indexes. Finally
    ''' it appends a fresh prompt to the console. Cancelling the dialog leaves strfile empty and
    ''' skips everything except focusing the console.
    ''' </summary>
    Private Sub cmdloadconfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdloadconfig.Click
        Dim ldconffile As OpenFileDialog = New OpenFileDialog
        Dim strfile As String = ""
        Dim lngpos As Integer
        Dim strtmplpath1 As String
        Dim tmpbkfilenum As Integer
        Dim tmpmainfilenum As Integer
        Dim tmpfilenum As Integer
        Dim tmpfilenum2 As Integer
        Dim strarytable() As String
        Dim vartbledles As Integer
        Dim strtmpfname As String
        Dim tmpchar As String
        Dim lngprogress As Integer = 10
        ldconffile.Filter = "jconfig(*.jcf)|*.jcf"
        ldconffile.Title = "Load Configuration"
        ldconffile.InitialDirectory = gstrpath & "\user_conf"
        If ldconffile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strfile = ldconffile.FileName
        End If
        'code to move the config file to the jconfig_pmt.jcf
        If strfile <> "" Then
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = lngprogress
            lngprogress = lngprogress + 10
            ' Each FreeFile comes after the previous FileOpen so all four channels differ. The
            ' Finally blocks close them innermost first.
            tmpbkfilenum = FreeFile()
            FileOpen(tmpbkfilenum, strfile, OpenMode.Input, , )
            Try
                tmpmainfilenum = FreeFile()
                FileOpen(tmpmainfilenum, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output, , )
                Try
                    tmpfilenum = FreeFile()
                    FileOpen(tmpfilenum, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output, , )
                    Try
                        tmpfilenum2 = FreeFile()
                        FileOpen(tmpfilenum2, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output, , )
                        Try
                            ProgressBar1.Value = lngprogress
                            lngprogress = lngprogress + 10
                            Do While Not EOF(tmpbkfilenum)
                                strtmpfname = LineInput(tmpbkfilenum)
                                PrintLine(tmpmainfilenum, strtmpfname)
                                PrintLine(tmpfilenum, strtmpfname)
                                PrintLine(tmpfilenum2, strtmpfname)
                            Loop
                        Finally
                            FileClose(tmpfilenum2)
                        End Try
                    Finally
                        FileClose(tmpfilenum)
                    End Try
                Finally
                    FileClose(tmpmainfilenum)
                End Try
            Finally
                FileClose(tmpbkfilenum)
            End Try
            ProgressBar1.Value = lngprogress
            lngprogress = lngprogress + 10
            net_des = ""
            ' Derives the .tbl path the same way cmdsaveconf_Click does, so a saved pair loads
            ' back together.
            lngpos = InStrRev(strfile, "\")
            strtmplpath1 = Strings.Left(strfile, lngpos)
            tmpchar = Strings.Right(strfile, Len(strfile) - lngpos)
            strarytable = Split(tmpchar, ".")
            tmpchar = strarytable(0)
            For vartbledles = 1 To UBound(strarytable) - 1
                tmpchar = tmpchar & "." & strarytable(vartbledles)
            Next
            tmpchar = tmpchar & "."
            tmpchar = strtmplpath1 & tmpchar & "tbl"
            ProgressBar1.Value = lngprogress
            lngprogress = lngprogress + 10
            load_tables1(tmpchar)
            ProgressBar1.Value = lngprogress
            lngprogress = lngprogress + 10
            fetch_devicenames()
            ProgressBar1.Value = lngprogress
            lngprogress = lngprogress + 10
            ' The first row of user_System_devices_map holds the system device in column 0 and the
            ' user device in column 1. It is read before and after fetch_deviceused_index.
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            fetch_deviceused_index()
            ProgressBar1.Value = lngprogress
            lngprogress = lngprogress + 10
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            ' For a user device named "SW1", the prompt becomes "user@SW1>".
            user_host = "user@" & user_device
            prompt = ">"
            cli_prompt = user_host & prompt
            ' Replacing the whole text through the selection appends a new line and the prompt,
            ' and leaves the caret after the prompt.
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
            ProgressBar1.Value = lngprogress
            lngprogress = lngprogress + 20
            MsgBox("Configuration loaded successfully to the simulator")
            ProgressBar1.Visible = False
        End If
        strfile = ""
        txtconsole.Focus()
    End Sub

    ''' <summary>
    ''' Overwrites the three working files with the lines of strfname, in the same way the loader
    ''' copies a chosen file. The channels are opened in sequence so FreeFile returns a new number
    ''' each time.
    ''' </summary>
    Private Sub readfrom_exportedfile(ByVal strfname As String)
        Dim lngjcfbackupfilenum As Integer
        Dim lngjcfpermnentfilenum As Integer
        Dim lngjcfwrtabkufilenum As Integer
        Dim lngjcfabsfilenum As Integer
        Dim strtmpbuf As String = ""
        lngjcfbackupfilenum = FreeFile()
        FileOpen(lngjcfbackupfilenum, strfname, OpenMode.Input, , )
        lngjcfpermnentfilenum = FreeFile()
        FileOpen(lngjcfpermnentfilenum, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output, , )
        lngjcfwrtabkufilenum = FreeFile()
        FileOpen(lngjcfwrtabkufilenum, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output, , )
        lngjcfabsfilenum = FreeFile()
        FileOpen(lngjcfabsfilenum, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output, , )
        Do While Not EOF(lngjcfbackupfilenum)
            strtmpbuf = LineInput(lngjcfbackupfilenum)
            PrintLine(lngjcfpermnentfilenum, strtmpbuf)
            PrintLine(lngjcfwrtabkufilenum, strtmpbuf)
            PrintLine(lngjcfabsfilenum, strtmpbuf)
        Loop
        FileClose(lngjcfbackupfilenum)
        FileClose(lngjcfpermnentfilenum)
        FileClose(lngjcfwrtabkufilenum)
        FileClose(lngjcfabsfilenum)
    End Sub

    ''' <summary>
    ''' Returns the chosen path under exp_conf, or an empty string when the dialog is cancelled.
    ''' </summary>
    Private Function fetch_exported_filename() As String
        Dim strfilename As String
        Dim tmpbkconffile As OpenFileDialog = New OpenFileDialog
        Dim strtmpfile As String = ""
        tmpbkconffile.Title = "Load Exported (jcf) File"
        tmpbkconffile.Filter = "jconfig(*.jcf)|*.jcf"
        tmpbkconffile.InitialDirectory = gstrpath & "\exp_conf\"
        If tmpbkconffile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strtmpfile = tmpbkconffile.FileName
        End If
        strfilename = strtmpfile
        Return strfilename
    End Function

    ''' <summary>
    ''' Re-enables the save, load and diagram buttons, stops the ping display timer, clears the
    ''' status and destination address, and appends a fresh prompt line to the console.
    ''' </summary>
    Private Sub procfor_keyascii3()
        'code to enable the command buttons
        cmdsaveconf.Enabled = True
        cmdloadconfig.Enabled = True
        cmdnetwdgm.Enabled = True
        'code to enable the command buttons

        tmrPingDisplay.Enabled = False
        ping_res_display = False
        cmd_status = ""
        des_ip = ""
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
    End Sub

    ''' <summary>
    ''' Sets the console to read-only once the current line is no longer than the prompt. For
    ''' example, with the prompt "user@SW1&gt;" (9 characters), a line of exactly "user@SW1&gt;"
    ''' sets it.
    ''' </summary>
    Private Sub procfor_keyascii8()
        Dim intcmpstrarylen As String()
        Dim strcmpstrlen As String
        ' The segment before the last one is taken as the current line.
        intcmpstrarylen = Split(txtconsole.Text & vbLf, vbLf)
        If intcmpstrarylen(UBound(intcmpstrarylen)) <> "" Then
            strcmpstrlen = intcmpstrarylen.GetValue(UBound(intcmpstrarylen) - 1)
        Else
            strcmpstrlen = intcmpstrarylen.GetValue(UBound(intcmpstrarylen) - 1)
        End If
        If Len(strcmpstrlen) <= Len(cli_prompt) Then
            txtconsole.ReadOnly = True
        End If
    End Sub
End Class
