' Tracks a learner's progress through a lab on the switch simulator form. It reads the lab, answer
' and correct-answer tables over the shared OleDb connection con and shows the result as a row of
' indicators, one per device: a name label, a "done/total" box and a bar that widens by 3 pixels
' and turns light green for each correct step. When the form is activated it refreshes device
' data, and proctocheckfor_labcompletion then decides whether the lab is unset, already finished,
' resumed or in progress, and redraws the indicators to match. The indicators are linked through
' Tags set by fetch_labsteps: each bar's Tag holds "devname#index" and each count box's Tag holds
' that device's step total, so fetch_labsteps must run before any method that reads them. The
' globals gintlabind, deviceused, gintlabcomplete and intlabattemptedcnt carry state between
' calls.
Imports System.IO
Imports System.Data.oledb
Partial Public Class CiscoSwitchSimForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents butexit As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents navpanel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Device tree; the Activated handler enables it together with butconfigure only when neither
    ''' blnisfrunning nor gblnconsole is set.
    ''' </summary>
    Friend WithEvents trdevconf As System.Windows.Forms.TreeView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbocomumember As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbldate As System.Windows.Forms.Label
    Friend WithEvents lbltime As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Caption for the progress row; it is shown whenever row 5 of TableLayoutPanel1 is given its
    ''' fixed 69-pixel height.
    ''' </summary>
    Friend WithEvents lbllabsteps As System.Windows.Forms.Label

    ''' <summary>
    ''' Looks up deviceused in the device table named by swdevtbl and returns the first column of
    ''' the first matching row. It returns 0 when no row matches, and a Nothing device name is sent
    ''' as an empty string.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmdobj As OleDbCommand

        Dim dtrd As System.Data.OleDb.OleDbDataReader
        Dim intindex As Integer

        cmdobj = New OleDbCommand("SELECT * from " & swdevtbl & " where dev_name = ? ", con)
        cmdobj.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dtrd = cmdobj.ExecuteReader
        If dtrd.HasRows Then
            dtrd.Read()
            intindex = dtrd(0)

        End If
        dtrd.Close()
        Return intindex
    End Function
    ''' <summary>
    ''' Returns at most three characters after the last dot, so "lab.pkt" gives "pkt", "x.a" gives
    ''' "a", and a path with no dot gives "".
    ''' </summary>
    Private Function functoret_labpathext(ByVal lbpath As String) As String

        Dim lbpathext As String
        Dim intpos As Integer
        lbpathext = ""
        intpos = InStrRev(lbpath, ".")
        If intpos > 0 Then
            lbpathext = Mid(lbpath, intpos + 1, 3)
        End If

        Return lbpathext
    End Function
    ''' <summary>
    ''' Scans load_labs.txt in gstrpath for "key = value" lines and returns the value of the first
    ''' "labpath" line that appears at or after the "labname" line whose value equals lab_name. Any
    ''' labpath line before that match is ignored. The result is "" when the file is missing or no
    ''' match is found.
    ''' </summary>
    Private Function functoret_labpath() As String

        Dim line As String
        Dim strvalues() As String
        Dim labname As String
        labname = ""
        Dim blnlabnamefound As Boolean
        blnlabnamefound = False
        Dim labfilepath As String
        labfilepath = ""
        Dim labpath As String
        labpath = gstrpath & "\" & "load_labs.txt"
        Dim cnt As Integer
        cnt = 0
        Dim areaname As String
        areaname = ""
        Dim categoryname As String
        categoryname = ""
        If File.Exists(labpath) Then
            Dim fs As New FileStream(labpath, FileMode.Open, FileAccess.Read)
            Dim sr As New StreamReader(fs)
            While sr.Peek <> -1
                line = sr.ReadLine
                line = Trim(line)
                ' A blank line stops the scan at once with a message and returns the blank text,
                ' so lines after it are never read.
                If line = "" Then
                    MsgBox("This version doesn't support this lab", MsgBoxStyle.Information)
                    sr.Close()

                    Return line
                End If
                strvalues = Split(line, "=")
                strvalues(0) = Trim(strvalues(0))
                If strvalues(0) = "labname" Then
                    labname = Trim(strvalues(1))
                    If labname = lab_name Then
                        blnlabnamefound = True
                    End If

                ElseIf strvalues(0) = "labpath" Then
                    If blnlabnamefound Then
                        labfilepath = Trim(strvalues(1))
                        ' Leaves the loop so that the reader is closed once and the first matching
                        ' path is kept.
                        Exit While
                    End If


                End If
            End While
            sr.Close()
        End If

        Return labfilepath


    End Function
    ''' <summary>
    ''' Refreshes the device data and the combo box first, so that the lab checks that follow see
    ''' the current device list.
    ''' </summary>
    Private Sub frmciscoswsimgui_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        fetchdevice_detailsincommunity()
        filldevin_combobox()
        If Not blnisfrunning And Not gblnconsole Then
            butconfigure.Enabled = True
            trdevconf.Enabled = True
        End If

        proctocheckfor_labcompletion()

        cbocomumember.Focus()

    End Sub
    ''' <summary>
    ''' Decides how the progress row looks. With no lab selected, the row is collapsed. If the lab
    ''' is already finished, or is being resumed for the first time in this session,
    ''' check_labattempted_completed handles it and returns True. Otherwise the indicators are
    ''' updated from the current answers.
    ''' </summary>
    Private Sub proctocheckfor_labcompletion()

        enabledisablecontrols()
        If gintlabind <> 0 Then
            ' Rebuilds the indicators only while the lab has no successful answer row, so that
            ' progress already shown is not wiped.
            If Not checkfor_labsuccess() Then
                proctoset_defvalues_labprogresstext()
                TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Absolute
                TableLayoutPanel1.RowStyles(5).Height = 69
                lbllabsteps.Visible = True
            End If
        End If
        If Not check_labattempted_completed() Then

            ' Marks deviceused as fully done, then clears the flag so the same success is not
            ' applied twice.
            If gblnlabsuccess Then
                procto_increment_labprogresstext_forlabsuccess1()
                gblnlabsuccess = False
            End If
            If gintlabind <> 0 Then

                If checkfor_labcompletion() Then
                    ' gintlabcomplete is incremented on each completed check, so this branch runs
                    ' only on the first detection after the counter was last zero. Later
                    ' activations therefore do not repeat the save.
                    If gintlabcomplete = 1 Then
                        procto_increment_labprogresstext_forcompletion()
                        gblnlabsuccess = False
                        ' Clears lab_reset on this lab's row only.
                        Dim cmdobj1 As New OleDbCommand("update Lab_DemoGUIExercises set lab_reset=no where labind=?", con)
                        cmdobj1.Parameters.AddWithValue("@labind", gintlabind)
                        cmdobj1.ExecuteNonQuery()
                        save_labcompleted()

                    Else

                    End If
                Else


                End If


            End If


        Else


        End If
    End Sub

    ''' <summary>
    ''' Reads columns 4 and 5 of the lab row as attempted and completed. When no row exists, both
    ''' stay False and the function returns False.
    ''' </summary>
    Private Function check_labattempted_completed() As Boolean

        Dim cmdobj As New OleDbCommand("select * from Lab_DemoGUIExercises where labind=" & gintlabind, con)
        Dim dtrd As System.Data.OleDb.OleDbDataReader
        dtrd = cmdobj.ExecuteReader()
        Dim blncompleted, blnlabattempted As Boolean
        If dtrd.HasRows Then
            dtrd.Read()
            blnlabattempted = dtrd(4)
            blncompleted = dtrd(5)

        End If
        dtrd.Close()
        ' A lab that is already completed gets freshly built indicators, a full progress bar and
        ' "n/n" on every device. gintlabcomplete is reset to 0 and True is returned, so the caller
        ' skips its own checks.
        If blnlabattempted = True And blncompleted = True Then
            enablecontrolsforlabcompleted()
            ProgressBar1.Value = ProgressBar1.Maximum
            procto_increment_labprogresstext_forcompletion()
            gblnlabsuccess = False
            gintlabcomplete = 0

            check_labattempted_completed = True
        ElseIf blnlabattempted = True And blncompleted = False And intlabattemptedcnt = 0 Then
            enablecontrolsforlabcompleted()
            procto_increment_labprogresstext_forlabsuccess()
            gblnlabsuccess = False
            If checkfor_labcompletion() Then

                If gintlabcomplete = 1 Then
                    ProgressBar1.Value = ProgressBar1.Maximum
                    procto_increment_labprogresstext_forcompletion()
                    gblnlabsuccess = False
                    save_labcompleted()

                    ' True is returned only when the restored lab turns out to be complete on the
                    ' first count; in every other case the caller goes on with its normal checks.
                    check_labattempted_completed = True
                Else
                End If
            Else

            End If


        End If

    End Function
    ''' <summary>
    ''' For each device in the lab's answers, finds its bar through the "devname#index" Tag and
    ''' reads the step total from the count box Tag. It then adds one step per correct-answer row
    ''' whose column 4 is true. Example: with 2 of 5 steps correct, a bar starting at width 5 grows
    ''' to 11 and the box reads "2/5".
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forlabsuccess()
        Dim strvalues() As String
        Dim intdevind As Integer
        Dim corcnt As Integer
        corcnt = 0
        Dim devname As String
        Dim cmdobj As New OleDbCommand("select * from Lab_DemoGUIAnswers where labind=" & gintlabind, con)
        Dim dtrd As System.Data.OleDb.OleDbDataReader
        dtrd = cmdobj.ExecuteReader()

        Dim dtrd1 As System.Data.OleDb.OleDbDataReader
        While dtrd.Read
            Dim blnlabsuccess As Boolean
            Dim intlabsucesscount As Integer
            intlabsucesscount = 0
            devname = dtrd(1)
            Dim strlabsteps As Integer
            For intcnt = 0 To UBound(txtincsteps) - 1
                strvalues = Split(txtincsteps(intcnt).Tag, "#")
                If strvalues(0) = devname Then
                    intdevind = strvalues(1)
                    strlabsteps = txtlabsteps(intdevind).Tag
                    cmdobj = New OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
                    cmdobj.Parameters.AddWithValue("@devname", devname)
                    dtrd1 = cmdobj.ExecuteReader
                    While dtrd1.Read
                        blnlabsuccess = dtrd1(4)
                        If blnlabsuccess Then
                            intlabsucesscount = intlabsucesscount + 1
                            txtincsteps(intdevind).Height = 16
                            txtincsteps(intdevind).BackColor = Color.LightGreen
                            txtincsteps(intdevind).Width = txtincsteps(intdevind).Width + 3
                            txtlabsteps(intdevind).Text = intlabsucesscount & "/" & strlabsteps
                        End If


                    End While
                    dtrd1.Close()
                    ' Each device has only one bar, so the search stops once it is found.
                    Exit For
                End If


            Next

        End While
        dtrd.Close()
    End Sub

    ''' <summary>
    ''' Fills the bar and the count of every device in the lab. The width is reset to 5 plus 3 per
    ''' step, so a device with 4 steps gets width 17 and "4/4", matching the width that the per-step
    ''' increments would reach.
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forcompletion()

        Dim cmdobj As New OleDbCommand("select * from Lab_DemoGUIAnswers where labind=" & gintlabind, con)
        Dim dtrd As System.Data.OleDb.OleDbDataReader
        dtrd = cmdobj.ExecuteReader()
        Dim devname As String
        Dim strvalues() As String
        While dtrd.Read
            devname = dtrd(1)
            For intcnt = 0 To UBound(txtincsteps) - 1
                strvalues = Split(txtincsteps(intcnt).Tag, "#")
                If strvalues(0) = devname Then
                    Dim devind As Integer
                    devind = strvalues(1)
                    Dim strlabsteps As Integer
                    strlabsteps = txtlabsteps(devind).Tag
                    txtincsteps(devind).Width = 5
                    txtincsteps(devind).Width = txtincsteps(devind).Width + (strlabsteps * 3)
                    txtincsteps(devind).Height = 16
                    txtincsteps(devind).BackColor = Color.LightGreen
                    strlabsteps = txtlabsteps(devind).Tag
                    txtlabsteps(devind).Text = strlabsteps & "/" & strlabsteps

                End If


            Next
        End While
        dtrd.Close()

    End Sub
    ''' <summary>
    ''' Clears and hides every indicator, opens row 5 at 69 pixels, and then rebuilds the indicators
    ''' from the database through fetch_labsteps. The attempt counter is incremented here, which
    ''' limits the resume branch of check_labattempted_completed to one run.
    ''' </summary>
    Private Sub enablecontrolsforlabcompleted()

        For intcnt = 0 To UBound(txtincsteps) - 1
            txtincsteps(intcnt).BackColor = Color.White
            txtincsteps(intcnt).Width = 5
            txtincsteps(intcnt).Height = 16
        Next

        For intcnt = 0 To UBound(txtlabsteps) - 1
            txtlabsteps(intcnt).Size = New Size(10, 20)
            txtlabsteps(intcnt).Text = ""
            txtlabsteps(intcnt).Visible = False
            txtincsteps(intcnt).Visible = False
            lblincsteps(intcnt).Visible = False

        Next
        TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(5).Height = 69
        Panel4.BorderStyle = BorderStyle.FixedSingle
        lbllabsteps.Visible = True
        fetch_labsteps()
        intlabattemptedcnt = intlabattemptedcnt + 1
    End Sub
    ''' <summary>
    ''' Shows deviceused as fully done: its bar widens by one step and turns green, and its box
    ''' reads "total/total".
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forlabsuccess1()

        Dim strvalues() As String
        For intcnt = 0 To UBound(txtincsteps) - 1
            strvalues = Split(txtincsteps(intcnt).Tag, "#")
            If strvalues(0) = deviceused Then
                Dim devind As Integer
                devind = strvalues(1)
                txtincsteps(devind).Width = txtincsteps(devind).Width + 3
                txtincsteps(devind).Height = 16
                txtincsteps(devind).BackColor = Color.LightGreen
                Dim strlabsteps As Integer
                strlabsteps = txtlabsteps(devind).Tag

                txtlabsteps(devind).Text = strlabsteps & "/" & strlabsteps
                Exit For

            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies only when no lab is selected (gintlabind = 0). The progress row is collapsed to zero
    ''' height and any indicator controls already created are hidden.
    ''' </summary>
    Private Sub enabledisablecontrols()

        If gintlabind = 0 Then
            lbllabsteps.Visible = False
            TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles(5).Height = 0

            ' The indicator arrays may not be created yet; this check prevents indexing Nothing.
            If Not txtincsteps Is Nothing Then
                For intcnt = 0 To UBound(txtincsteps) - 1
                    txtincsteps(intcnt).Visible = False
                Next

                For intcnt = 0 To UBound(txtlabsteps) - 1
                    txtlabsteps(intcnt).Visible = False
                Next


                For intcnt = 0 To UBound(lblincsteps) - 1
                    lblincsteps(intcnt).Visible = False
                Next

            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns True when at least one answer row for the lab has labsuccess set. The query already
    ''' filters on that, so any row read counts.
    ''' </summary>
    Private Function checkfor_labsuccess() As Boolean
        Dim cmdobj As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim blnlabsuccess As Boolean

        Dim intcnt As Integer
        intcnt = 0
        cmdobj = New OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
        dtrd = cmdobj.ExecuteReader()
        While dtrd.Read()

            blnlabsuccess = dtrd(0)
            If blnlabsuccess Then
                intcnt = intcnt + 1
            End If

        End While

        dtrd.Close()
        If intcnt > 0 Then
            Return True

        Else
            Return False

        End If

    End Function
    ''' <summary>
    ''' Counts correct-answer rows for the lab whose column 4 is true. Only when that count is zero
    ''' are the indicators wiped and rebuilt, so they start at "0/total".
    ''' </summary>
    Private Sub proctoset_defvalues_labprogresstext()
        Dim cmdobj As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim blnlabsuc As Boolean

        Dim intcnt As Integer
        intcnt = 0
        cmdobj = New OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=" & gintlabind, con)
        dtrd = cmdobj.ExecuteReader()
        While dtrd.Read()

            blnlabsuc = dtrd(4)
            If blnlabsuc Then
                intcnt = intcnt + 1
            End If

        End While

        dtrd.Close()
        If intcnt = 0 Then
            For intcnt1 = 0 To UBound(txtincsteps) - 1
                txtincsteps(intcnt1).BackColor = Color.White
                txtincsteps(intcnt1).Width = 5
                txtincsteps(intcnt1).Height = 16
                txtlabsteps(intcnt1).Text = ""
                txtlabsteps(intcnt1).Size = New Size(10, 20)
                txtlabsteps(intcnt1).Visible = False
                txtincsteps(intcnt1).Visible = False
                lblincsteps(intcnt1).Visible = False
            Next
            fetch_labsteps()
        End If


    End Sub
    ''' <summary>
    ''' Builds one indicator group for each device listed in the lab's answers. The step total is
    ''' the number of correct-answer rows for that device. The box reads "0/total", the label reads
    ''' "devname:", and the Tags that later methods search by are set here.
    ''' </summary>
    Private Sub fetch_labsteps()
        Dim cmdobj As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim intsteps As Integer
        Dim devtype As String = ""
        Dim devname As String
        Dim dtrd1 As System.Data.OleDb.OleDbDataReader
        Dim incr As Integer = 0
        Dim intcnt As Integer = 0


        Dim intcntr As Integer = 0

        cmdobj = New OleDbCommand("select devname from Lab_DemoGUIAnswers where labind=" & gintlabind, con)
        dtrd = cmdobj.ExecuteReader()
        While dtrd.Read()
            intsteps = 0
            devtype = ""
            devname = dtrd(0)


            cmdobj = New OleDbCommand("select corans from LabDemoGUI_CorAnswers where devname=? and labind=" & gintlabind, con)
            cmdobj.Parameters.AddWithValue("@devname", devname)
            dtrd1 = cmdobj.ExecuteReader()
            While dtrd1.Read
                intsteps = intsteps + 1
            End While
            dtrd1.Close()
            txtlabsteps(intcntr).Text = "0/" & intsteps
            lblincsteps(intcntr).Visible = True
            lblincsteps(intcntr).Text = devname & ":"
            ' The index stored after "#" equals this group's position in the arrays, and the other
            ' methods rely on that to find the matching count box.
            txtincsteps(incr).Tag = devname & "#" & incr
            txtlabsteps(intcntr).Tag = intsteps
            ' The first group starts at Left 100 with label and box at Top 16 and the bar at Top
            ' 28 under its box. Each later label starts 10 pixels to the right of the previous
            ' box. For example, a label 40 wide puts the box at 142, and a 10-wide box puts the
            ' next label at 162.
            If incr = 0 Then
                lblincsteps(incr).Left = 100
                lblincsteps(incr).Top = 16
                txtlabsteps(incr).Top = 16
                txtlabsteps(incr).Left = lblincsteps(incr).Left + lblincsteps(incr).Width + 2
                txtincsteps(incr).Top = 28
                txtincsteps(incr).Left = txtlabsteps(incr).Left

            Else
                txtlabsteps(incr).Top = 16
                lblincsteps(incr).Top = 16
                lblincsteps(incr).Left = txtlabsteps(incr - 1).Left + txtlabsteps(incr - 1).Width + 10
                txtlabsteps(incr).Left = lblincsteps(incr).Left + lblincsteps(incr).Width + 2
                txtincsteps(incr).Top = 28
                txtincsteps(incr).Left = txtlabsteps(incr).Left

            End If
            txtlabsteps(intcntr).Visible = True
            txtincsteps(intcntr).Visible = True
            intcntr = intcntr + 1
            incr = incr + 1
            intcnt = intsteps


        End While
        dtrd.Close()
    End Sub
    ''' <summary>
    ''' Refreshes the bar of the current device, then compares the number of answer rows for the lab
    ''' with the number marked labsuccess. Example: 3 rows with 3 successes returns True and raises
    ''' gintlabcomplete by one; 3 rows with 2 successes returns False. When there are no successes,
    ''' the result is False even if the lab has no rows at all.
    ''' </summary>
    Private Function checkfor_labcompletion() As Boolean


        Dim totalcnt As Integer
        Dim blncompleted As Boolean = False

        Dim cmdobj As OleDbCommand
        Dim dtrd As OleDbDataReader

        ' Runs first so that deviceused's bar is redrawn even when the lab turns out to be
        ' incomplete.
        proctocheck_eachguicommands()

        cmdobj = New OleDbCommand("select count(*) from Lab_DemoGUIAnswers where labind=" & gintlabind, con)
        dtrd = cmdobj.ExecuteReader()
        If dtrd.HasRows Then
            dtrd.Read()
            totalcnt = dtrd(0)
        End If
        dtrd.Close()

        Dim intsuccesscnt As Integer

        cmdobj = New OleDbCommand("select count(*) from Lab_DemoGUIAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
        dtrd = cmdobj.ExecuteReader()
        If dtrd.HasRows Then
            dtrd.Read()
            intsuccesscnt = dtrd(0)


        End If
        dtrd.Close()

        If intsuccesscnt <> 0 Then
            If totalcnt = intsuccesscnt Then
                blncompleted = True
                gintlabcomplete = gintlabcomplete + 1

            Else
                blncompleted = False

            End If
        End If

        Return blncompleted

    End Function
    ''' <summary>
    ''' Redraws only deviceused's indicator. The bar is first reset to white and width 5, then
    ''' widened by 3 for each correct-answer row whose column 4 is true. The box is set to the count
    ''' of rows the user answered against the stored total. Example: 3 such rows and a total of 5
    ''' give width 14 and the text "3/5".
    ''' </summary>
    Private Sub proctocheck_eachguicommands()
        Dim cmdobj As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim blnsuccess As Boolean
        Dim devind, intindex, intlabnoofsteps As Integer

        Dim strvalues() As String

        For intcnt = 0 To UBound(txtincsteps) - 1
            strvalues = Split(txtincsteps(intcnt).Tag, "#")
            ' Skips bars whose Tag has no "#" part, such as bars not yet set up by fetch_labsteps.
            If UBound(strvalues) > 0 Then
                devind = strvalues(1)
                If strvalues(0) = deviceused Then

                    txtincsteps(intcnt).BackColor = Color.White
                    txtincsteps(intcnt).Width = 5
                    txtincsteps(intcnt).Height = 16
                    Exit For
                End If
            End If
        Next

        cmdobj = New OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdobj.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtrd = cmdobj.ExecuteReader()
        While dtrd.Read
            blnsuccess = dtrd(4)
            If blnsuccess Then
                For lblincnt = 0 To UBound(txtincsteps) - 1
                    strvalues = Split(txtincsteps(lblincnt).Tag, "#")
                    If strvalues(0) = deviceused Then

                        devind = strvalues(1)
                        ' The count box at the same position holds the device's step total in its
                        ' Tag.
                        intindex = txtlabsteps(lblincnt).Tag
                        Exit For

                    End If
                Next

                intlabnoofsteps = functoret_numberofsteps()


                txtlabsteps(devind).Text = intlabnoofsteps & "/" & intindex


                txtincsteps(devind).Width = txtincsteps(devind).Width + 3
                txtincsteps(devind).Height = 16
                txtincsteps(devind).BackColor = Color.LightGreen

            End If
        End While

        dtrd.Close()

    End Sub
    ''' <summary>
    ''' Counts the correct-answer rows for the lab and deviceused that have userans set. A Nothing
    ''' device is sent as an empty string.
    ''' </summary>
    Private Function functoret_numberofsteps() As Integer

        Dim cmdobj As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim intcnt As Integer

        cmdobj = New OleDbCommand("select * from LabDemoGUI_CorAnswers where userans=yes and labind=" & gintlabind & " and devname=?", con)
        cmdobj.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtrd = cmdobj.ExecuteReader()
        While dtrd.Read

            intcnt = intcnt + 1


        End While
        dtrd.Close()
        Return intcnt

    End Function
    ''' <summary>
    ''' Deletes cisco_switchsimgui.txt from the labs folder under gstrpath when it exists; nothing
    ''' else happens if it is missing.
    ''' </summary>
    Private Sub checkfor_ccpopened()

        Dim filepath1 As String

        filepath1 = gstrpath & "\labs\cisco_switchsimgui.txt"
        If File.Exists(filepath1) Then
            File.Delete(filepath1)
        End If


    End Sub
End Class
