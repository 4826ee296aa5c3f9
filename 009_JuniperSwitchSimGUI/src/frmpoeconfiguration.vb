' Collects PoE settings for the current simulated device and turns each filled-in section into a
' configuration command or a direct table update, then scores the result against stored expected
' answers. On load, the three interface lists are filled from interface_details_temp, using the
' device number looked up from system_device. On OK, the guard band, management mode,
' enable/disable, maximum power and priority sections run in that order. Each section passes its
' command to condfor_commandtyped, calls procto_commit, and sends a "target#value" key to
' checkfor_useranswers. When every expected answer for the lab and device is matched,
' Lab_GUIAnswers is marked successful, with state shared through module-level values such as con,
' system_device, device_cat, gintlabind and gblnlabsuccess.
Imports System.Data.OleDb
Public Class frmpoeconfiguration

    ''' <summary>
    ''' Adds the first column of each matching row to all three interface lists, so they hold the
    ''' same items in the same order. It does not clear the lists itself, so calling it twice
    ''' without clearing would duplicate every entry.
    ''' </summary>
    Private Sub fetch_interfacedetails()
        Dim olecmd As OleDbCommand
        Dim oledr As OleDbDataReader
        Dim tmpdevnum As Integer
        ' An unknown device name yields 0 here, so only rows stored with dev_num 0 would be
        ' listed.
        tmpdevnum = function_toretdevicenumber(system_device)
        olecmd = New OleDbCommand("select * from interface_details_temp where dev_num=" & tmpdevnum, con)
        oledr = olecmd.ExecuteReader
        While oledr.Read
            cbopoeintdisable.Items.Add(oledr(0))
            cbopoemaxpower.Items.Add(oledr(0))
            cbopoeportpriority.Items.Add(oledr(0))
        End While
        oledr.Close()
    End Sub

    ''' <summary>
    ''' Reads only the first matching dev_names row. When no row matches, the function result is
    ''' never assigned and the Integer default 0 is returned.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim olecmd As OleDbCommand
        Dim oledr As OleDbDataReader
        olecmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name = ?", con)
        ' OleDb binds parameters by the order of the ? markers, so "@dev_name" serves only as a
        ' label.
        olecmd.Parameters.AddWithValue("@dev_name", strtmpdevname)
        oledr = olecmd.ExecuteReader
        If oledr.HasRows Then
            oledr.Read()
            function_toretdevicenumber = oledr(0)
        End If
        oledr.Close()
    End Function

    ''' <summary>
    ''' Marking every keystroke as handled blocks typing, so a value can only be picked from the
    ''' list. The other four KeyPress handlers below follow the same pattern.
    ''' </summary>
    Private Sub cbopoeintdisable_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbopoeintdisable.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbopowerpriority_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbopowerpriority.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbopoemaxpower_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbopoemaxpower.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbopoeportpriority_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbopoeportpriority.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbopowermanagemode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbopowermanagemode.KeyPress
        e.Handled = True
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a UserClosing close resets blnisfrunning. Closes for any other reason leave the flag as
    ''' it was.
    ''' </summary>
    Private Sub frmpoeconfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    ''' <summary>
    ''' Sections are processed one after another, and each is committed and scored as soon as it
    ''' runs. If a later section fails validation and exits, the form stays open, but the earlier
    ''' sections have already been applied and checked.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim cmd As String
        Dim olecmd As OleDbCommand
        Dim tmpdevnum As Integer
        Dim tmpuservalue As String
        tmpdevnum = function_toretdevicenumber(system_device)
        tmpuservalue = String.Empty
        ' Cleared once per submit, so a section that completes the lab keeps it raised for the rest.
        gblnlabsuccess = False
        ' Any value of dev_used_ind other than 2 means PoE is rejected outright and the form
        ' closes.
        If dev_used_ind = 2 Then
            ' Even when dev_used_ind is 2, the device categories listed here are turned away
            ' before any section runs.
            If device_cat = "EX2200-24T-4G" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
                MsgBox("POE command is not supported for this device")
                Me.Close()
                Exit Sub
            End If
            ' An empty guard band skips this section entirely. A non-empty but invalid one is
            ' cleared and stops the whole submit.
            If txtguardband.Text <> "" Then
                If guardband_check(txtguardband.Text) = False Then
                    MsgBox("Enter valid guard band (value must be between 0-19")
                    txtguardband.Text = ""
                    txtguardband.Focus()
                    Exit Sub
                End If
                prompt = "#"
                cmd_banner = "[edit poe]"
                cmd = "set guard-band " & txtguardband.Text
                condfor_commandtyped(cmd)
                procto_commit()
                ' The key must equal a corans value exactly. For example, a guard band of 5
                ' produces "poe#5".
                tmpuservalue = "poe#" & txtguardband.Text
                checkfor_useranswers(tmpuservalue)
            End If
            If Not cbopowermanagemode.Text = "" Then
                prompt = "#"
                cmd_banner = "[edit poe]"
                cmd = "set management " & cbopowermanagemode.Text
                condfor_commandtyped(cmd)
                procto_commit()
                tmpuservalue = "poe#" & cbopowermanagemode.Text
                checkfor_useranswers(tmpuservalue)
            End If
            ' Enabling is written straight into poe_intdetails_temp without a typed command, while
            ' disabling goes through condfor_commandtyped. Because the ElseIf below catches every
            ' unchecked state, this section runs on every submit; with the box unchecked and "all"
            ' selected (the load default), OK always sends the disable-all command.
            If chkenablepoeinterface.Checked = True Then
                If rdopoeintall.Checked = True Then
                    olecmd = New OleDbCommand("update poe_intdetails_temp set int_status=true where dev_num=" & tmpdevnum, con)
                    olecmd.ExecuteNonQuery()
                    procto_commit()
                    tmpuservalue = "all#" & "enable"
                    checkfor_useranswers(tmpuservalue)
                ElseIf rdoselpoeinterface.Checked = True Then
                    If cbopoeintdisable.Text = "" Then
                        MsgBox("Select the interface")
                        Exit Sub
                    End If
                    ' The device number is concatenated into the SQL, while the interface name is
                    ' bound to the single ? parameter.
                    olecmd = New OleDbCommand("update poe_intdetails_temp set int_status=true where dev_num=" & tmpdevnum & " and int_name=?", con)
                    olecmd.Parameters.AddWithValue("@int_name", cbopoeintdisable.Text)
                    olecmd.ExecuteNonQuery()
                    procto_commit()
                    tmpuservalue = cbopoeintdisable.Text & "#" & "enable"
                    checkfor_useranswers(tmpuservalue)
                End If
            ElseIf chkenablepoeinterface.Checked = False Then
                If rdopoeintall.Checked = True Then
                    prompt = "#"
                    cmd_banner = "[edit poe]"
                    cmd = "set interface all disable"
                    condfor_commandtyped(cmd)
                    procto_commit()
                    tmpuservalue = "all#" & "disable"
                    checkfor_useranswers(tmpuservalue)
                ElseIf rdoselpoeinterface.Checked = True Then
                    If cbopoeintdisable.Text = "" Then
                        MsgBox("Select the interface you want to disable")
                        Exit Sub
                    End If
                    prompt = "#"
                    cmd_banner = "[edit poe]"
                    cmd = "set interface " & cbopoeintdisable.Text & " disable"
                    condfor_commandtyped(cmd)
                    procto_commit()
                    tmpuservalue = cbopoeintdisable.Text & "#" & "disable"
                    checkfor_useranswers(tmpuservalue)
                End If
            End If

            ' The allowed range depends on device_cat. For example, 25 fails the 0.0–18.6 check
            ' but passes the 0.0–30.0 one.
            If txtmaxpower.Text <> "" Then
                If maxpowerwatt_checking(txtmaxpower.Text) = False Then
                    MsgBox("Invalid Maximum-Power(value must be 0.0-18.6 for EX3200-24T,EX3200-24P and" & vbCrLf & "0.0-30.0 for EX2200-24T-4G,EX2200-24P-4G")
                    txtmaxpower.Text = ""
                    txtmaxpower.Focus()
                    Exit Sub
                End If

                ' The "all" radio takes priority. The named interface in cbopoemaxpower is used
                ' only when the "selected" radio is checked.
                If rdopoemaxpowerall.Checked = True Then
                    prompt = "#"
                    cmd_banner = "[edit poe]"
                    cmd = "set interface all maximum-power " & txtmaxpower.Text
                    condfor_commandtyped(cmd)
                    procto_commit()
                    tmpuservalue = "all#" & txtmaxpower.Text
                    checkfor_useranswers(tmpuservalue)
                ElseIf rdoselpoemaxpower.Checked = True Then
                    prompt = "#"
                    If cbopoemaxpower.Text <> "" Then
                        cmd_banner = "[edit poe]"
                        cmd = "set interface " & cbopoemaxpower.Text & " maximum-power " & txtmaxpower.Text
                        condfor_commandtyped(cmd)
                        procto_commit()
                        tmpuservalue = cbopoemaxpower.Text & "#" & txtmaxpower.Text
                        checkfor_useranswers(tmpuservalue)
                    Else
                        MsgBox("Select the interface for which to configure Maximum-Power")
                        cbopoemaxpower.Focus()
                        Exit Sub
                    End If
                Else
                    MsgBox("Select the interface to which configure the maximum-power")
                    Exit Sub
                End If
            End If

            ' Priority follows the same all-or-selected pattern as maximum power, taking the
            ' interface name from cbopoeportpriority.
            If cbopowerpriority.Text <> "" Then
                If rdopoepriorityall.Checked = True Then
                    prompt = "#"
                    cmd_banner = "[edit poe]"
                    cmd = "set interface all priority " & cbopowerpriority.Text
                    condfor_commandtyped(cmd)
                    procto_commit()
                    tmpuservalue = "all#" & cbopowerpriority.Text
                    checkfor_useranswers(tmpuservalue)
                ElseIf rdoselpoepriority.Checked = True Then
                    If cbopoeportpriority.Text <> "" Then
                        prompt = "#"
                        cmd_banner = "[edit poe]"
                        cmd = "set interface " & cbopoeportpriority.Text & " priority " & cbopowerpriority.Text
                        condfor_commandtyped(cmd)
                        procto_commit()
                        tmpuservalue = cbopoeportpriority.Text & "#" & cbopowerpriority.Text
                        checkfor_useranswers(tmpuservalue)
                    Else
                        MsgBox("Select the interface for which to configure port priority")
                        cbopoeportpriority.Focus()
                        Exit Sub
                    End If
                Else
                    MsgBox("Select the interface to which configure the port priority")
                    Exit Sub
                End If
            End If
        Else
            MsgBox("POE command is not supported for this device")
            Me.Close()
            Exit Sub
        End If
        ' This point is reached only when no section exited early, so a fully successful submit
        ' closes the form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Marks every expected-answer row for this lab and device whose corans equals tmpuservalue.
    ''' After each match it checks whether the device is now complete, and raises gblnlabsuccess if
    ''' this call moved the lab to success.
    ''' </summary>
    Private Sub checkfor_useranswers(ByVal tmpuservalue As String)
        Dim olecmd As OleDbCommand
        Dim oledr As OleDbDataReader
        Dim tmpdevname As String
        Dim tmpdevident As String
        Dim tmpcorans As String
        Dim tmpuservalind As String
        ' Rows are read by position: column 1 is the device name, 3 is the expected answer, and 5
        ' is the user-value indicator.
        olecmd = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        olecmd.Parameters.AddWithValue("@devname", system_device)
        oledr = olecmd.ExecuteReader
        While oledr.Read
            tmpdevname = oledr(1)
            tmpdevident = oledr(2)
            tmpcorans = oledr(3)
            tmpuservalind = oledr(5)
            If tmpdevname = system_device Then
                If tmpuservalue = tmpcorans Then
                    Dim olecmd1 As OleDbCommand
                    ' The update targets every row for this lab and device with the same corans,
                    ' so duplicate expected answers are all marked by a single match.
                    olecmd1 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    olecmd1.Parameters.AddWithValue("@devname", system_device)
                    olecmd1.Parameters.AddWithValue("@corans", tmpcorans)
                    olecmd1.ExecuteNonQuery()
                    ' Completeness is rechecked after each individual match, so the lab can reach
                    ' success partway through this loop.
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        oledr.Close()
    End Sub

    ''' <summary>
    ''' Compares the total row count for this lab and device with the count already marked userans =
    ''' yes. For example, 4 rows with 3 marked returns False, and marking the fourth makes it True.
    ''' Zero rows would also compare equal, but the only caller runs it after marking a row.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim intcountcorans As Integer
        Dim intcountuseranswers As Integer
        Dim olecmd As OleDbCommand
        Dim oledr As OleDbDataReader
        olecmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        olecmd.Parameters.AddWithValue("@devname", system_device)
        oledr = olecmd.ExecuteReader
        oledr.Read()
        intcountcorans = oledr(0)
        oledr.Close()
        olecmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        olecmd.Parameters.AddWithValue("@devname", system_device)
        oledr = olecmd.ExecuteReader
        oledr.Read()
        intcountuseranswers = oledr(0)
        oledr.Close()
        If intcountcorans = intcountuseranswers Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function

    ''' <summary>
    ''' Sets labsuccess and raises gblnlabsuccess only on the first transition to success, so a
    ''' repeated completion does not raise it again.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim blnlabsuccessstatus As Boolean
        Dim olecmd As OleDbCommand
        Dim oledr As OleDbDataReader
        ' If no Lab_GUIAnswers row exists, the status stays False, so gblnlabsuccess is still
        ' raised even though the update below changes no rows.
        olecmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        olecmd.Parameters.AddWithValue("@devname", system_device)
        oledr = olecmd.ExecuteReader
        If oledr.HasRows = True Then
            oledr.Read()
            blnlabsuccessstatus = oledr(0)
        End If
        oledr.Close()
        If blnlabsuccessstatus = False Then
            gblnlabsuccess = True
            olecmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            olecmd.Parameters.AddWithValue("@devname", system_device)
            olecmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Returns False for non-numeric text and for any device category outside the two pairs
    ''' checked, so maximum power cannot be accepted for other devices.
    ''' </summary>
    Private Function maxpowerwatt_checking(ByVal strmaxpower As String) As Boolean
        maxpowerwatt_checking = False
        If Not IsNumeric(strmaxpower) Then
            Exit Function
        End If
        If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then
            ' The string is compared against Double values through implicit conversion. The
            ' earlier IsNumeric test keeps that conversion from throwing.
            If strmaxpower >= 0.0 And strmaxpower <= 18.6 Then
                maxpowerwatt_checking = True
            End If
        ElseIf device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
            If strmaxpower >= 0.0 And strmaxpower <= 30.0 Then
                maxpowerwatt_checking = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks txtguardband.Text directly rather than the parameter; the only caller passes that
    ''' same text. When number_check accepts it, the value must lie between 0 and 19 inclusive, so
    ''' 19 passes and 20 fails.
    ''' </summary>
    Private Function guardband_check(ByVal strguardband As String) As Boolean
        guardband_check = False
        If number_check(txtguardband.Text) = True Then
            If txtguardband.Text >= 0 And txtguardband.Text <= 19 Then
                guardband_check = True
            End If
        End If
    End Function

    ''' <summary>
    ''' The lists are cleared before refilling so that loading the form again does not duplicate
    ''' entries. The three "all" radios are then checked so each section defaults to every
    ''' interface.
    ''' </summary>
    Private Sub frmpoeconfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbopoeintdisable.Items.Clear()
        cbopoemaxpower.Items.Clear()
        cbopoeportpriority.Items.Clear()
        fetch_interfacedetails()
        rdopoeintall.Checked = True
        rdopoemaxpowerall.Checked = True
        rdopoepriorityall.Checked = True
    End Sub
End Class
