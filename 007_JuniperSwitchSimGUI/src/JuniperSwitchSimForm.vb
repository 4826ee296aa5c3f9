Imports System.IO
Imports System.Data.OleDb

''' <summary>
''' Main window of the GUI simulator: a device chooser, one tree entry per task window and the lab
''' progress. Only one task window is open at a time (blnisfrunning); control comes back when it
''' closes.
''' </summary>
Public Class JuniperSwitchSimForm

    Private Sub JuniperSwitchSimForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        blnisfrunning = False
        blnbutendis = False
        procto_takecontrol()
    End Sub

    Private Sub JuniperSwitchSimForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        procto_takecontrol()
    End Sub

    ''' <summary>
    ''' With no task window open, the chooser and the tree are enabled again and the device list,
    ''' lab description and lab progress are refreshed (a lab may have been loaded meanwhile).
    ''' </summary>
    Friend Sub procto_takecontrol()
        If blnisfrunning Then
            Exit Sub
        End If
        trdevconf.Enabled = True
        cbocomumember.Enabled = True
        filldevin_combobox()
        lblnetdes.Text = net_des
        proctocheckfor_labcompletion()
    End Sub

    ''' <summary>
    ''' Lists the user names of the device map and selects the current device.
    ''' </summary>
    Private Sub filldevin_combobox()
        Dim i As Integer
        cbocomumember.Items.Clear()
        For i = 0 To UBound(user_System_devices_map)
            If user_System_devices_map(i, 1) <> "" Then
                cbocomumember.Items.Add(user_System_devices_map(i, 1))
            End If
        Next
        If cbocomumember.Items.Contains(user_device) Then
            cbocomumember.SelectedItem = user_device
        ElseIf cbocomumember.Items.Count > 0 Then
            cbocomumember.SelectedIndex = 0
        End If
    End Sub

    Private Sub cbocomumember_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbocomumember.SelectedIndexChanged
        procto_seldevice(cbocomumember.Text)
    End Sub

    ''' <summary>
    ''' Makes sel_dev (a user device name) the device every window shows and acts on, in
    ''' operational mode, as a click in the CLI Terminal's diagram does.
    ''' </summary>
    Friend Sub procto_seldevice(ByVal sel_dev As String)
        Dim i As Integer
        user_device = sel_dev
        For i = 0 To UBound(user_System_devices_map)
            If user_System_devices_map(i, 1) = user_device Then
                system_device = user_System_devices_map(i, 0)
                Exit For
            End If
        Next
        fetch_deviceused_index()
        user_host = "user@" & user_device
        prompt = ">"
        mode = "om"
        cmd_banner = ""
        telnet_session = False
        cli_prompt = user_host & prompt
    End Sub

    Private Sub trdevconf_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trdevconf.NodeMouseClick
        If e.Node.Parent Is Nothing Then
            procto_opentask(Trim(e.Node.Text), "")
        Else
            procto_opentask(Trim(e.Node.Parent.Text), e.Node.Name)
        End If
    End Sub

    ''' <summary>
    ''' Opens the task window named by the tree entry; strintinfo is the show-command code of an
    ''' Interface Information entry ("ib", "it", "ipv6n", "poe" or "vlan").
    ''' </summary>
    Friend Function procto_opentask(ByVal devicetasksnames As String, ByVal strintinfo As String) As Form
        Dim frmtask As Form = Nothing
        If blnisfrunning Then
            MsgBox("Please close the opened form", MsgBoxStyle.OkOnly)
            Return Nothing
        End If
        Select Case devicetasksnames
            Case "CLI Terminal"
                frmtask = New frmcliterminal
            Case "CLI Viewer"
                frmtask = New frmcliviewer
            Case "System Identity"
                frmtask = New frmsystemidentityinfo
            Case "Interface Configuration"
                frmtask = New frminterfaceconfiguration
            Case "Interface Information"
                If strintinfo <> "" Then
                    frmtask = New frminterfaceinformation(strintinfo)
                End If
            Case "PoE Configuration"
                frmtask = New frmpoeconfiguration
            Case "STP Configuration"
                frmtask = New StpConfigurationForm
            Case "STP Information"
                frmtask = New frmstpinformation
            Case "VLAN Configuration"
                frmtask = New frmvlanconfiguration
            Case "VSTP Configuration"
                frmtask = New frmvstpconfiguration
        End Select
        If frmtask Is Nothing Then
            Return Nothing
        End If
        ' The tree and the chooser stay disabled while the window is open.
        blnisfrunning = True
        trdevconf.Enabled = False
        cbocomumember.Enabled = False
        AddHandler frmtask.FormClosed, AddressOf frmtask_FormClosed
        frmtask.Show(Me)
        Return frmtask
    End Function

    Private Sub frmtask_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        procto_takecontrol()
    End Sub

    ''' <summary>
    ''' Shows, per device of the loaded lab, the answered steps out of the stored answers, and the
    ''' devices passed on the progress bar.
    ''' </summary>
    Private Sub proctocheckfor_labcompletion()
        Dim cmdobj As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim strprogress As String = ""
        Dim devname As String
        Dim intsteps, intanswered, inttotal, intsuccess As Integer

        lbllabsteps.Visible = (gintlabind <> 0)
        lbllabprogress.Visible = (gintlabind <> 0)
        ProgressBar1.Visible = (gintlabind <> 0)
        If gintlabind = 0 Then
            Exit Sub
        End If

        cmdobj = New OleDbCommand("select * from Lab_DemoGUIAnswers where labind=" & gintlabind, Connection)
        dtrd = cmdobj.ExecuteReader()
        While dtrd.Read
            devname = dtrd(1)
            inttotal = inttotal + 1
            If dtrd(2) = True Then
                intsuccess = intsuccess + 1
            End If
            intsteps = functoret_numberofsteps(devname, False)
            intanswered = functoret_numberofsteps(devname, True)
            strprogress = strprogress & devname & ": " & intanswered & "/" & intsteps & "   "
        End While
        dtrd.Close()

        ' gblnlabsuccess is raised by a grader when a device first passes; it has been shown now.
        gblnlabsuccess = False
        If inttotal <> 0 And intsuccess = inttotal Then
            strprogress = strprogress & vbCrLf & "Lab completed"
        End If
        lbllabprogress.Text = strprogress
        ProgressBar1.Maximum = IIf(inttotal = 0, 1, inttotal)
        ProgressBar1.Value = intsuccess
    End Sub

    ''' <summary>
    ''' Counts the lab's stored answers for devname; with blnanswered only those the user gave.
    ''' </summary>
    Private Function functoret_numberofsteps(ByVal devname As String, ByVal blnanswered As Boolean) As Integer
        Dim cmdobj As OleDbCommand
        Dim dtrd As OleDbDataReader
        Dim intcnt As Integer
        If blnanswered Then
            cmdobj = New OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where userans=yes and labind=" & gintlabind & " and devname=?", Connection)
        Else
            cmdobj = New OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=" & gintlabind & " and devname=?", Connection)
        End If
        cmdobj.Parameters.AddWithValue("@devname", If(devname, ""))
        dtrd = cmdobj.ExecuteReader()
        dtrd.Read()
        intcnt = dtrd(0)
        dtrd.Close()
        Return intcnt
    End Function

    Private Sub butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butexit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the open task window, saves the lab attempt, clears the lab state, removes the marker
    ''' that tells the main program this simulator is running, and closes the connection.
    ''' </summary>
    Private Sub JuniperSwitchSimForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim filepath1 As String

        ' The open task window closes first, while the connection is open; Mono leaves it open.
        For Each frmtask As Form In OwnedForms
            frmtask.Close()
        Next
        save_labcompleted()

        gintlabcomplete = 0
        gintlabind = 0
        gintprevlabind = 0
        intlabattemptedcnt = 0
        gblnlabsuccess = False
        strconsoleres1 = ""
        blnisfrunning = False

        filepath1 = gstrpath & "\labs\juniper_switchsimgui.txt"
        If File.Exists(filepath1) Then
            File.Delete(filepath1)
        End If

        Connection.Close()
    End Sub
End Class
