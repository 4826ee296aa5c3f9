' A Windows Forms dialog that lets the user pick an IOS command for the current device, add a
' port, DLCI or VLAN argument when the command needs one, and see the resulting output. The
' command list depends on dev_used_ind: 1 gives a router-style list and 2 a switch-style list. On
' the button click, the full command string is built into query_rec and prompt is set to "#". Then
' multicmdlevelcheck2 runs, and checkfor_userans compares the string with the expected answers
' stored in the OleDb database on con. Once every expected answer for the lab and device is
' matched, the lab is marked successful and gblnlabsuccess is raised.
Imports System.Data.OleDb

Public Class frmiosshowcommands

    Private Sub frmiosshowcommands_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user-initiated close clears blnisfrunning. Closes for any other reason, such as
        ' application exit or system shutdown, leave it as it was.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' The argument controls start hidden and are shown only once a command that needs an argument
    ''' is selected. cbointport starts with the twelve port entries, but SelectedIndexChanged clears
    ''' it before refilling it.
    ''' </summary>
    Private Sub frmiosshowcommands_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fillshowcmdsin_combobox()
        addintports()
        lblportnum.Visible = False
        txtportnumber.Visible = False
        cbointport.Visible = False
    End Sub

    ''' <summary>
    ''' Any dev_used_ind other than 1 or 2 leaves the list empty. Since typing is blocked, the
    ''' button handler then always reports that nothing is selected.
    ''' </summary>
    Private Sub fillshowcmdsin_combobox()
        cboshowcmd.Items.Clear()

        If dev_used_ind = 1 Then

            cboshowcmd.Items.Add("show version")
            cboshowcmd.Items.Add("show running-config")
            cboshowcmd.Items.Add("show startup-config")
            cboshowcmd.Items.Add("show flash")

            cboshowcmd.Items.Add("show interfaces")
            cboshowcmd.Items.Add("show interfaces serial")
            cboshowcmd.Items.Add("show interfaces ethernet")

            cboshowcmd.Items.Add("show interfaces loopback")

            'routing'
            cboshowcmd.Items.Add("show protocols")
            cboshowcmd.Items.Add("show cdp interface")
            cboshowcmd.Items.Add("show cdp neighbors")
            cboshowcmd.Items.Add("show cdp traffic")
            cboshowcmd.Items.Add("show hosts")

            cboshowcmd.Items.Add("show access-list")
            cboshowcmd.Items.Add("show sessions")
            ' Entries such as "clear arp", "copy running-config startup-config" and "erase
            ' startup-config" are not show commands. They take the plain path in the button
            ' handler and are sent verbatim.
            cboshowcmd.Items.Add("clear arp")
            cboshowcmd.Items.Add("copy running-config startup-config")
            cboshowcmd.Items.Add("show clock")
            cboshowcmd.Items.Add("show banner")
            cboshowcmd.Items.Add("show compress")
            cboshowcmd.Items.Add("show arp")
            cboshowcmd.Items.Add("show users")

            cboshowcmd.Items.Add("show ip protocols")
            cboshowcmd.Items.Add("show ip route")
            cboshowcmd.Items.Add("show ip arp")
            cboshowcmd.Items.Add("show ip nat translations")
            cboshowcmd.Items.Add("show ip dhcp binding")
            cboshowcmd.Items.Add("show ip bgp")
            cboshowcmd.Items.Add("show ip bgp neighbors")
            cboshowcmd.Items.Add("show ip bgp summary")

            cboshowcmd.Items.Add("show ip interface brief")
            cboshowcmd.Items.Add("show ip interface")
            cboshowcmd.Items.Add("show mpls interfaces")
            cboshowcmd.Items.Add("show mpls ldp neighbor")
            cboshowcmd.Items.Add("show ip cef")
            cboshowcmd.Items.Add("show ip cef summary")
            cboshowcmd.Items.Add("show mpls forwarding-table")
            cboshowcmd.Items.Add("erase startup-config")

            cboshowcmd.Items.Add("show ip ospf")
            cboshowcmd.Items.Add("show ip ospf database")
            cboshowcmd.Items.Add("show ip ospf interface")
            cboshowcmd.Items.Add("show ip ospf neighbor")

            cboshowcmd.Items.Add("show ip eigrp neighbors")
            cboshowcmd.Items.Add("show ip eigrp topology")

            cboshowcmd.Items.Add("show frame-relay map")
            cboshowcmd.Items.Add("show frame-relay lmi")
            cboshowcmd.Items.Add("show frame-relay pvc")

            cboshowcmd.Items.Add("show ipv6 interface serial")
            cboshowcmd.Items.Add("show ipv6 interface ethernet")

            cboshowcmd.Items.Add("show ipv6 rip")
            cboshowcmd.Items.Add("show ipv6 protocols")
            cboshowcmd.Items.Add("show ipv6 route")
            cboshowcmd.Items.Add("show ipv6 ospf")
        ElseIf dev_used_ind = 2 Then

            cboshowcmd.Items.Add("show version")
            cboshowcmd.Items.Add("show interfaces")
            cboshowcmd.Items.Add("show flash")
            cboshowcmd.Items.Add("show running-config")
            cboshowcmd.Items.Add("show startup-config")

            cboshowcmd.Items.Add("show ip interface brief")
            cboshowcmd.Items.Add("show banner")

            cboshowcmd.Items.Add("show vlan")
            cboshowcmd.Items.Add("show vtp status")
            cboshowcmd.Items.Add("show vlan-membership")
            cboshowcmd.Items.Add("show mac-address-table")

            cboshowcmd.Items.Add("show interfaces trunk")
            cboshowcmd.Items.Add("show spanning-tree")
            cboshowcmd.Items.Add("show spanning-tree vlan")
            cboshowcmd.Items.Add("show spanning-tree summary")

            cboshowcmd.Items.Add("show interfaces fastethernet")
            cboshowcmd.Items.Add("show port-security")
            cboshowcmd.Items.Add("show port-security interface fastethernet")

        End If

    End Sub

    ''' <summary>
    ''' Builds the final command in query_rec from the selected command plus any argument, validates
    ''' that the argument was supplied, then runs the check chain and displays device, prompt and
    ''' buffer1. buffer1 is cleared first, so the text box shows only what the calls below leave in
    ''' it.
    ''' </summary>
    Private Sub butshowcmd_Click(sender As Object, e As EventArgs) Handles butshowcmd.Click
        Dim show_cmd As String = ""

        buffer1 = ""
        lblportnum.Visible = False
        txtportnumber.Visible = False
        cbointport.Visible = False
        txtshowcmd.Text = ""

        If cboshowcmd.Text = "" Then
            MsgBox("Please select the any 'show' command from the list", MsgBoxStyle.OkOnly, "CYDEVEX")
            cboshowcmd.Focus()
            Exit Sub
        End If
        show_cmd = cboshowcmd.Text

        ' The controls were hidden just above, so this block re-shows the ones the command needs.
        ' The validation block below relies on these Visible flags to decide whether an empty
        ' argument is an error.
        If (show_cmd = "show interfaces serial" Or show_cmd = "show interfaces ethernet" Or show_cmd = "show ipv6 interface serial" Or show_cmd = "show ipv6 interface ethernet" Or show_cmd = "show interfaces fastethernet" Or show_cmd = "show ipv6 interface fastethernet") And dev_used_ind = 1 Then
            lblportnum.Visible = True
            lblportnum.Text = "Port Number :"
            txtportnumber.Visible = True
            cbointport.Visible = False
        ElseIf show_cmd = "show frame-relay pvc" Then
            lblportnum.Visible = True
            txtportnumber.Visible = True
            cbointport.Visible = False
            lblportnum.Text = "DLCI Number:"
        ElseIf (show_cmd = "show interfaces fastethernet" Or show_cmd = "show port-security interface fastethernet") And dev_used_ind = 2 Then
            lblportnum.Visible = True
            txtportnumber.Visible = False
            cbointport.Visible = True
        ElseIf (show_cmd = "show spanning-tree vlan") And dev_used_ind = 2 Then
            lblportnum.Visible = True
            lblportnum.Text = "Vlan Number:"
            txtportnumber.Visible = False
            cbointport.Visible = True

        End If



        ' The argument's text is taken from the control, which is not cleared by this handler. For
        ' example, "show interfaces serial" with "0/0" typed gives query_rec = "show interfaces
        ' serial 0/0".
        If (show_cmd = "show interfaces serial" Or show_cmd = "show interfaces ethernet" Or show_cmd = "show ipv6 interface serial" Or show_cmd = "show ipv6 interface ethernet" Or show_cmd = "show interfaces fastethernet" Or show_cmd = "show ipv6 interface fastethernet") And dev_used_ind = 1 Then
            If txtportnumber.Visible = True Then
                If txtportnumber.Text = "" Then
                    MsgBox("Please enter the port number for the interface", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtportnumber.Focus()
                    Exit Sub
                Else
                    query_rec = cboshowcmd.Text + " " + txtportnumber.Text
                End If
            End If
        ElseIf show_cmd = "show frame-relay pvc" Then
            If txtportnumber.Visible = True Then
                If txtportnumber.Text = "" Then
                    MsgBox("Please enter the DLCI number", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtportnumber.Focus()
                    Exit Sub
                Else
                    query_rec = cboshowcmd.Text + " " + txtportnumber.Text
                End If
            End If
        ElseIf (show_cmd = "show interfaces fastethernet" Or show_cmd = "show port-security interface fastethernet") And dev_used_ind = 2 Then
            If cbointport.Visible = True Then
                If cbointport.Text = "" Then
                    MsgBox("select interface port", MsgBoxStyle.OkOnly, "CYDEVEX")
                    cbointport.Focus()
                    Exit Sub
                End If
            End If
            ' Only the interface form gets a trailing " switchport". For example, port "0/3" gives
            ' "show interfaces fastethernet 0/3 switchport", while port-security gives "show
            ' port-security interface fastethernet 0/3".
            If show_cmd = "show interfaces fastethernet" Then
                query_rec = cboshowcmd.Text + " " + cbointport.Text + " switchport"
            ElseIf show_cmd = "show port-security interface fastethernet" Then
                query_rec = cboshowcmd.Text + " " + cbointport.Text
            End If

        ElseIf (show_cmd = "show spanning-tree vlan") And dev_used_ind = 2 Then
            If cbointport.Visible = True Then
                If cbointport.Text = "" Then
                    MsgBox("select vlan number", MsgBoxStyle.OkOnly, "CYDEVEX")
                    cbointport.Focus()
                    Exit Sub
                End If
            End If
            ' With VLAN 1 picked, this gives "show spanning-tree vlan 1". The value comes from the
            ' list filled by fetch_vlandetails.
            query_rec = cboshowcmd.Text + " " + cbointport.Text


        Else
            ' Commands without an argument are sent exactly as listed.
            query_rec = cboshowcmd.Text
        End If

        prompt = "#"
        multicmdlevelcheck2()
        checkfor_userans(query_rec)
        txtshowcmd.Clear()
        ' The first output line is the device name followed by "#", and the command output follows
        ' on the next line.
        txtshowcmd.Text = device + prompt + vbNewLine + buffer1

    End Sub

    ''' <summary>
    ''' Resets gblnlabsuccess on every call, so it ends True only when this command completes a lab
    ''' that was not already marked successful. Each stored row whose column 3 text equals the typed
    ''' command is flagged as answered, and the completion check runs after each such flag.
    ''' </summary>
    Private Sub checkfor_userans(strcmdtyped As String)
        gblnlabsuccess = False
        Dim cmd As New OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        ' OleDb binds "?" placeholders by position, so parameters must be added in the order they
        ' appear in the SQL. A Nothing device name is sent as an empty string.
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        Dim reader As OleDbDataReader

        reader = cmd.ExecuteReader()

        While reader.Read()
            Dim dname As String = reader(1)

            Dim fchar As String = reader(3)

            If dname = deviceused Then
                If strcmdtyped = fchar Then
                    ' Every row for this lab and device with the same expected command is flagged,
                    ' so duplicate expected answers are all satisfied by one match.
                    Dim cmd1 As New OleDbCommand("update LabDemoGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("?", gintlabind)
                    cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
                    cmd1.Parameters.AddWithValue("?", fchar)
                    cmd1.ExecuteNonQuery()
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If

            End If

        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Returns True when the number of expected answers for this lab and device equals the number
    ''' flagged as answered. For example, 3 expected and 3 flagged gives True, while 3 and 2 gives
    ''' False. It is only called after a flag has been set, so at least one row exists.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As New OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))

        Dim reader As OleDbDataReader = cmd.ExecuteReader()
        reader.Read()
        Dim cor_answers_count As Integer = reader(0)
        reader.Close()
        cmd = New OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader()
        reader.Read()
        Dim yes_count As Integer = reader(0)
        reader.Close()

        If cor_answers_count = yes_count Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Marks the lab successful for this device only if it was not already. If no row exists,
    ''' blnlabsuccess keeps its default False, so gblnlabsuccess is still set True and the update
    ''' affects zero rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd As New OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim reader As OleDbDataReader = cmd.ExecuteReader()
        Dim blnlabsuccess As Boolean
        If reader.HasRows Then
            reader.Read()
            blnlabsuccess = reader(0)
        End If
        reader.Close()

        If blnlabsuccess = False Then
            gblnlabsuccess = True
            cmd = New OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            cmd.Parameters.AddWithValue("?", gintlabind)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Discarding every keystroke keeps the text limited to list entries, which the exact string
    ''' comparisons in the handlers depend on.
    ''' </summary>
    Private Sub cboshowcmd_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboshowcmd.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Refreshes the argument controls whenever a new command is selected. cbointport is always
    ''' cleared first, so ports and VLANs never accumulate across selections. Commands not matched
    ''' below leave the controls as they were until the next button click hides them.
    ''' </summary>
    Private Sub cboshowcmd_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboshowcmd.SelectedIndexChanged
        If cboshowcmd.SelectedIndex > -1 And cboshowcmd.SelectedItem <> String.Empty Then
            cbointport.Items.Clear()
            If cboshowcmd.SelectedItem = "show interfaces serial" Or cboshowcmd.SelectedItem = "show interfaces ethernet" Or cboshowcmd.SelectedItem = "show frame-relay pvc" Or cboshowcmd.SelectedItem = "show ipv6 interface serial" Or cboshowcmd.SelectedItem = "show ipv6 interface ethernet" Then
                ' For serial, ethernet and PVC commands, only device type 1 shows the free-text
                ' box. It is emptied so a stale port or DLCI is not reused.
                If dev_used_ind = 1 Then
                    lblportnum.Visible = True
                    txtportnumber.Visible = True
                    txtportnumber.Text = ""
                    If cboshowcmd.SelectedItem = "show frame-relay pvc" Then
                        lblportnum.Text = "DLCI Number:"
                    Else
                        lblportnum.Text = "Port Number:"
                    End If
                End If
            ElseIf (cboshowcmd.SelectedItem = "show interfaces fastethernet" Or cboshowcmd.SelectedItem = "show port-security interface fastethernet") And dev_used_ind = 2 Then
                addintports()
                lblportnum.Visible = True
                txtportnumber.Visible = False
                cbointport.Visible = True
                lblportnum.Text = "Port Number:"

            ElseIf (cboshowcmd.SelectedItem = "show spanning-tree vlan") And dev_used_ind = 2 Then
                fetch_vlandetails()
                lblportnum.Visible = True
                txtportnumber.Visible = False
                cbointport.Visible = True
                lblportnum.Text = "Vlan Number:"
            End If
        End If  '' end of valid index selected from combo box

    End Sub

    ''' <summary>
    ''' VLAN 1 is always offered first. Then column 0 of every vlan_info row belonging to this
    ''' device is added. If the device is not found, its index is 0, so only rows with ref_dev 0 are
    ''' added.
    ''' </summary>
    Private Sub fetch_vlandetails()
        Dim ref_dev As Integer = functoret_devindex()
        cbointport.Items.Add(1)
        ' ref_dev is an Integer, so concatenating it into the SQL yields only digits.
        Dim cmd As New OleDbCommand("select * from vlan_info where ref_dev=" + CStr(ref_dev), con)
        Dim reader As OleDbDataReader = cmd.ExecuteReader()
        Dim tmp As Integer
        While reader.Read()
            tmp = reader(0)
            cbointport.Items.Add(tmp)
        End While
        reader.Close()
    End Sub
    ''' <summary>
    ''' Looks up deviceused by dev_name in the table named by swdevtbl and returns column 0 of the
    ''' first matching row. If there is no match, it returns 0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim fecthed_dev_index As Integer
        Dim cmd As New OleDbCommand("SELECT * from " + swdevtbl + " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim reader As OleDbDataReader
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            fecthed_dev_index = reader(0)
        End If
        reader.Close()
        Return fecthed_dev_index
    End Function
    ''' <summary>
    ''' Adds the twelve fixed ports "0/1" to "0/12" as text, appended to whatever the list already
    ''' holds.
    ''' </summary>
    Private Sub addintports()
        cbointport.Items.Add("0/1")
        cbointport.Items.Add("0/2")
        cbointport.Items.Add("0/3")
        cbointport.Items.Add("0/4")
        cbointport.Items.Add("0/5")
        cbointport.Items.Add("0/6")
        cbointport.Items.Add("0/7")
        cbointport.Items.Add("0/8")
        cbointport.Items.Add("0/9")
        cbointport.Items.Add("0/10")
        cbointport.Items.Add("0/11")
        cbointport.Items.Add("0/12")
    End Sub

    ''' <summary>
    ''' Close raises FormClosing with CloseReason.UserClosing, so this path also clears
    ''' blnisfrunning.
    ''' </summary>
    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blocks typing so the port or VLAN can only come from the list entries.
    ''' </summary>
    Private Sub cbointport_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbointport.KeyPress
        e.Handled = True
    End Sub
End Class
