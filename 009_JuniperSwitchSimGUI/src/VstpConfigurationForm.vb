''' <summary>
''' Collects VSTP settings for the current device and turns each filled field into a "set vstp vlan
''' ..." command string, which is handed to condfor_commandtyped and procto_commit and then graded
''' against the lab's expected answers. On load, the VLAN and interface drop-downs are filled from
''' temporary tables filtered by the device number looked up from the name in system_device. The OK
''' handler works through the fields in a fixed order, and a failed check stops the whole submit, so
''' fields earlier in the order have already been sent and graded while later ones have not. Grading
''' marks matching rows in LabGUI_CorAnswers. Once every row for the lab and device is marked, it
''' sets labsuccess in Lab_GUIAnswers and raises gblnlabsuccess. All queries run on the shared
''' connection con.
''' </summary>
Public Class VstpConfigurationForm


    ''' <summary>
    ''' Closes the form without building any command.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a close reported as UserClosing clears blnisfrunning. Form.Close called from code also
    ''' reports UserClosing, so the Me.Close calls in this form clear it as well.
    ''' </summary>
    Private Sub VstpConfigurationForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim blncancel As Boolean = e.Cancel
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
                blncancel = False

        End Select
    End Sub

    ''' <summary>
    ''' Each of the two loaders resolves the device number on its own before it runs its query.
    ''' </summary>
    Private Sub VstpConfigurationForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cboselvlan.Items.Clear()
        fetch_vlandetails()
        fetch_interfacedetails()
    End Sub

    ''' <summary>
    ''' Adds the first column of every interface_details_temp row for this device to the interface
    ''' drop-down, in the order the reader returns them.
    ''' </summary>
    Private Sub fetch_interfacedetails()
        '' Retrieving interface details available in the device
        Dim dbcomm As OleDb.OleDbCommand
        Dim dbread As OleDb.OleDbDataReader
        Dim strtmpdevname As String

        Dim intdevnum As Integer
        strtmpdevname = system_device
        ' If no dev_names row matches, the lookup returns 0 and the query below filters on dev_num
        ' = 0.
        intdevnum = function_toretdevicenumber(strtmpdevname)

        ' OleDb binds "?" placeholders by position, so parameters must be added in placeholder
        ' order; the name "?" itself plays no part.
        dbcomm = New OleDb.OleDbCommand("select * from interface_details_temp where dev_num=?", con)
        dbcomm.Parameters.AddWithValue("?", intdevnum)
        dbread = dbcomm.ExecuteReader
        While dbread.Read = True
            cboselinterface.Items.Add(dbread(0))
        End While
        dbread.Close()
    End Sub

    Private Sub fetch_vlandetails()
        '' Retrieving Vlan details available in the device
        Dim dbcomm As OleDb.OleDbCommand
        Dim dbread As OleDb.OleDbDataReader
        Dim strtmpdevname As String

        Dim intdevnum As Integer
        strtmpdevname = system_device
        intdevnum = function_toretdevicenumber(strtmpdevname)

        ' The VLAN table is keyed by dev_ref rather than dev_num, but it takes the same device
        ' number.
        dbcomm = New OleDb.OleDbCommand("select * from vlan_details_temp where dev_ref=?", con)
        dbcomm.Parameters.AddWithValue("?", intdevnum)
        dbread = dbcomm.ExecuteReader
        While dbread.Read = True
            ' The second column (index 1) is the value listed, and it is what goes into the
            ' command when a single VLAN is chosen.
            cboselvlan.Items.Add(dbread(1))
        End While
        dbread.Close()

    End Sub

    ''' <summary>
    ''' Returns the dev_num of the first row whose dev_name equals the given name. With no row, the
    ''' function's implicit return value stays at the Integer default of 0.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim dbcomm As OleDb.OleDbCommand
        Dim dbread As OleDb.OleDbDataReader
        dbcomm = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", con)
        dbcomm.Parameters.AddWithValue("?", strtmpdevname)
        dbread = dbcomm.ExecuteReader()
        If dbread.HasRows = True Then
            dbread.Read()
            ' The reader value is converted implicitly from Object to Integer.
            function_toretdevicenumber = dbread(0)
        End If
        dbread.Close()
    End Function

    ''' <summary>
    ''' Swallows every keystroke, so a VLAN can only be picked from the list and never typed in.
    ''' </summary>
    Private Sub cboselvlan_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboselvlan.KeyPress
        e.Handled = True
    End Sub

    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        Dim strcmd As String = ""
        Dim strvlanval As String = ""
        Dim strintval As String = ""
        Dim strvstpuseransval As String = ""
        ' Cleared once per submit, so a field that completes the lab keeps it raised for the rest.
        gblnlabsuccess = False

        ' Commands are built only when dev_used_ind is 2; any other value shows a message and the
        ' form closes.
        If dev_used_ind = 2 Then

            'Check for the fields blank
            If checkfor_fieldblank() = False Then
                ' Checking for the vlan selected or not
                If check_vlan_selected() = False Then Exit Sub
            Else 'Text boxes are blank
                ' Me.Close does not leave this handler, so the field blocks below still run
                ' afterwards.
                Me.Close()
            End If

            ' On the non-blank path, check_vlan_selected has already required one of these two
            ' options. Otherwise strvlanval stays empty.
            If rdoallvlan.Checked = True Then
                strvlanval = "all"
            ElseIf rdoselvlan.Checked = True Then
                strvlanval = cboselvlan.Text
            End If

            'Forward-delay
            If txtforwarddelay.Text <> "" Then
                ' A failed check exits the whole handler and leaves the form open. For example,
                ' with forward-delay 15 and hello-time 20, forward-delay is already committed and
                ' graded when hello-time fails.
                If forwarddelay_checking(txtforwarddelay.Text) = False Then
                    MsgBox("Invalid forward-delay (value must be between 4-30)")
                    txtforwarddelay.Text = ""
                    txtforwarddelay.Focus()
                    Exit Sub
                End If

                ' prompt and cmd_banner are shared state and are set before each command is passed
                ' on.
                prompt = "#"
                cmd_banner = "[edit protocols]"
                ' With All VLANs and 15, this gives "set vstp vlan all forward-delay 15".
                strcmd = "set vstp vlan " & strvlanval & " forward-delay " & txtforwarddelay.Text
                condfor_commandtyped(strcmd)
                procto_commit()
                ' VLAN-level answers take the form vlan#tag#value, for example "all#fd#15".
                ' Grading compares this whole string with the stored correct answer.
                strvstpuseransval = strvlanval & "#" & "fd" & "#" & txtforwarddelay.Text
                checkfor_useranswers(strvstpuseransval)
            End If

            'Bridge-priority
            If txtbridgepriority.Text <> "" Then
                If bridgepriority_checking(txtbridgepriority.Text) = False Then
                    ' Only 0 and multiples of 4096 up to 61440 pass; bridgepriority_checking does
                    ' the work.
                    MsgBox("Invalid Bridge priority (value must be between 0 to 61440 multiples of 4096 default is 32768)")
                    txtbridgepriority.Text = ""
                    txtbridgepriority.Focus()
                    Exit Sub
                End If

                prompt = "#"
                cmd_banner = "[edit protocols]"
                strcmd = "set vstp vlan " & strvlanval & " bridge-priority " & txtbridgepriority.Text
                condfor_commandtyped(strcmd)
                procto_commit()
                ' The tag "bp" keeps bridge-priority answers distinct from the other VLAN-level
                ' settings.
                strvstpuseransval = strvlanval & "#" & "bp" & "#" & txtbridgepriority.Text
                checkfor_useranswers(strvstpuseransval)
            End If

            'Hello-time
            If txthellotime.Text <> "" Then
                If hellotime_checking(txthellotime.Text) = False Then
                    MsgBox("Invalid Hello-Time (value must be between 1-10)")
                    txthellotime.Text = ""
                    txthellotime.Focus()
                    Exit Sub
                End If

                prompt = "#"
                cmd_banner = "[edit protocols]"
                strcmd = "set vstp vlan " & strvlanval & " hello-time " & txthellotime.Text
                condfor_commandtyped(strcmd)
                procto_commit()
                ' The tag "ht" marks a hello-time answer, for example "10#ht#2".
                strvstpuseransval = strvlanval & "#" & "ht" & "#" & txthellotime.Text
                checkfor_useranswers(strvstpuseransval)
            End If

            'Max -age
            If txtmaxage.Text <> "" Then
                If maxage_checking(txtmaxage.Text) = False Then
                    MsgBox("Invalid Max-Age (value must be between 6 - 40)")
                    txtmaxage.Text = ""
                    txtmaxage.Focus()
                    Exit Sub
                End If

                prompt = "#"
                cmd_banner = "[edit protocols]"
                strcmd = "set vstp vlan " & strvlanval & " max-age " & txtmaxage.Text
                condfor_commandtyped(strcmd)
                procto_commit()
                ' The tag "ma" marks a max-age answer.
                strvstpuseransval = strvlanval & "#" & "ma" & "#" & txtmaxage.Text
                checkfor_useranswers(strvstpuseransval)
            End If

            'BPDU-Timeout-Action
            If cbobpduaction.Text <> "" Then
                ' Choosing interface 
                If check_interface_selected("BPDU-timeout-action") = False Then Exit Sub
                ' Interface-level settings need an interface choice on top of the VLAN choice;
                ' "all" stands in for every interface in both the command and the answer string.
                If rdoallinterface.Checked = True Then
                    strintval = "all"
                ElseIf rdoselinterface.Checked = True Then
                    strintval = cboselinterface.Text
                End If

                prompt = "#"
                cmd_banner = "[edit protocols]"
                ' For example, "set vstp vlan all interface all bpdu-timeout-action " followed by
                ' the chosen action.
                strcmd = "set vstp vlan " & strvlanval & " interface " & strintval & " bpdu-timeout-action " & cbobpduaction.Text
                condfor_commandtyped(strcmd)
                procto_commit()
                ' Interface-level answers have no tag: they are vlan#interface#value.
                strvstpuseransval = strvlanval & "#" & strintval & "#" & cbobpduaction.Text
                checkfor_useranswers(strvstpuseransval)
            End If

            'Cost
            If txtcost.Text <> "" Then
                'Check for the correct cost
                If check_cost(txtcost.Text) = False Then
                    ' The cost is range-checked before the interface choice, so a bad cost is
                    ' reported even when no interface is selected.
                    MsgBox("Please check the cost value must be between 1-65535")
                    txtcost.Text = ""
                    txtcost.Focus()
                    Exit Sub
                End If

                ' Choosing interface 
                If check_interface_selected("Cost") = False Then Exit Sub
                If rdoallinterface.Checked = True Then
                    strintval = "all"
                ElseIf rdoselinterface.Checked = True Then
                    strintval = cboselinterface.Text
                End If

                cmd_banner = "[edit protocols]"
                ' For example, VLAN 10, all interfaces and cost 100 give "set vstp vlan 10
                ' interface all cost 100".
                strcmd = "set vstp vlan " & strvlanval & " interface " & strintval & " cost " & txtcost.Text
                condfor_commandtyped(strcmd)
                procto_commit()
                ' With the values above, the answer string is "10#all#100".
                strvstpuseransval = strvlanval & "#" & strintval & "#" & txtcost.Text
                checkfor_useranswers(strvstpuseransval)
            End If

            'VSTP mode
            If cbostpmode.Text <> "" Then
                ' Choosing interface 
                If check_interface_selected("STP mode") = False Then Exit Sub
                If rdoallinterface.Checked = True Then
                    strintval = "all"
                ElseIf rdoselinterface.Checked = True Then
                    strintval = cboselinterface.Text
                End If

                cmd_banner = "[edit protocols]"
                ' The text of the mode drop-down goes into the command after "mode".
                strcmd = "set vstp vlan " & strvlanval & " interface " & strintval & " mode " & cbostpmode.Text
                condfor_commandtyped(strcmd)
                procto_commit()
                strvstpuseransval = strvlanval & "#" & strintval & "#" & cbostpmode.Text
                checkfor_useranswers(strvstpuseransval)
            End If

            'Port-Priority
            If txtportpriority.Text <> "" Then
                'Check for the correct port
                If stpinterface_priority_checking(txtportpriority.Text) = False Then
                    ' stpinterface_priority_checking accepts only 0 or multiples of 16 up to 240.
                    MsgBox("Invalid port priority")
                    txtportpriority.Text = ""
                    txtportpriority.Focus()
                    Exit Sub
                End If

                ' Choosing interface 
                If check_interface_selected("Port Priority") = False Then Exit Sub
                If rdoallinterface.Checked = True Then
                    strintval = "all"
                ElseIf rdoselinterface.Checked = True Then
                    strintval = cboselinterface.Text
                End If

                cmd_banner = "[edit protocols]"
                ' For example, priority 128 on all interfaces of VLAN 10 gives "set vstp vlan 10
                ' interface all priority 128".
                strcmd = "set vstp vlan " & strvlanval & " interface " & strintval & " priority " & txtportpriority.Text
                condfor_commandtyped(strcmd)
                procto_commit()
                strvstpuseransval = strvlanval & "#" & strintval & "#" & txtportpriority.Text
                checkfor_useranswers(strvstpuseransval)
            End If

            'Disable interface
            If chkdisinterface.Checked = True Then
                ' Choosing interface 
                If check_interface_selected("Disable interface") = False Then Exit Sub
                If rdoallinterface.Checked = True Then
                    strintval = "all"
                ElseIf rdoselinterface.Checked = True Then
                    strintval = cboselinterface.Text
                End If

                cmd_banner = "[edit protocols]"
                ' The disable and no-root-port options carry no value; the keyword alone ends the
                ' command.
                strcmd = "set vstp vlan " & strvlanval & " interface " & strintval & " disable"
                condfor_commandtyped(strcmd)
                procto_commit()
                ' The literal "disable" takes the place of a value in the answer string.
                strvstpuseransval = strvlanval & "#" & strintval & "#" & "disable"
                checkfor_useranswers(strvstpuseransval)
            End If

            ' No - root port
            If chknorootport.Checked = True Then
                ' Choosing interface 
                If check_interface_selected("No rootport") = False Then Exit Sub
                If rdoallinterface.Checked = True Then
                    strintval = "all"
                ElseIf rdoselinterface.Checked = True Then
                    strintval = cboselinterface.Text
                End If

                cmd_banner = "[edit protocols]"
                strcmd = "set vstp vlan " & strvlanval & " interface " & strintval & " no-root-port"
                condfor_commandtyped(strcmd)
                procto_commit()
                ' The literal "no-root-port" takes the place of a value in the answer string.
                strvstpuseransval = strvlanval & "#" & strintval & "#" & "no-root-port"
                checkfor_useranswers(strvstpuseransval)
            End If
        Else
            ' This message appears when dev_used_ind is not 2; the form then closes below.
            MsgBox("Select the proper device")
        End If

        ' Reached only when no check stopped the submit earlier.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads every correct-answer row for the current lab and device. Column 1 is the device name
    ''' and column 3 the expected answer. When the expected answer matches the user's string, every
    ''' row with that answer is marked userans = true, and the completion check runs.
    ''' </summary>
    Private Sub checkfor_useranswers(ByVal tmpuservalue As String)
        Dim dbcomm As OleDb.OleDbCommand
        Dim dbread As OleDb.OleDbDataReader

        dbcomm = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        dbcomm.Parameters.AddWithValue("?", gintlabind)
        dbcomm.Parameters.AddWithValue("?", system_device)
        dbread = dbcomm.ExecuteReader()
        While dbread.Read
            Dim strtmpdevname As String = dbread(1)
            Dim strvalidationname As String = dbread(2)
            Dim strcorvalue As String = dbread(3)
            Dim strcmdsyntax As String = dbread(5)
            Dim dbcomm1 As OleDb.OleDbCommand
            If strtmpdevname = system_device Then
                ' Both sides are upper-cased, so "ALL#FD#15" matches a stored "all#fd#15".
                If UCase(tmpuservalue) = UCase(strcorvalue) Then
                    ' The update runs while the outer reader is still open on the same connection.
                    dbcomm1 = New OleDb.OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    dbcomm1.Parameters.AddWithValue("?", gintlabind)
                    dbcomm1.Parameters.AddWithValue("?", system_device)
                    dbcomm1.Parameters.AddWithValue("?", strcorvalue)
                    dbcomm1.ExecuteNonQuery()

                    'Check for cor ans
                    If checkfor_corans() = True Then update_labanswerstable()
                End If
            End If
        End While
        dbread.Close()
    End Sub

    ''' <summary>
    ''' Counts all answer rows for the lab and device, then the rows marked as answered, and returns
    ''' True when the two counts are equal. For example, 3 and 3 gives True, while 3 and 2 gives
    ''' False.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim intnoofcorans As Integer
        Dim intnoofuserans As Integer
        Dim dbcomm As OleDb.OleDbCommand
        Dim dbread As OleDb.OleDbDataReader
        dbcomm = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        dbcomm.Parameters.AddWithValue("?", gintlabind)
        dbcomm.Parameters.AddWithValue("?", system_device)
        dbread = dbcomm.ExecuteReader()

        dbread.Read()
        intnoofcorans = dbread(0)
        dbread.Close()


        ' yes is the Access SQL literal for a true Boolean, matching the true written by the
        ' update in checkfor_useranswers.
        dbcomm = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        dbcomm.Parameters.AddWithValue("?", gintlabind)
        dbcomm.Parameters.AddWithValue("?", system_device)
        dbread = dbcomm.ExecuteReader()
        dbread.Read()
        intnoofuserans = dbread(0)
        dbread.Close()

        If intnoofcorans = intnoofuserans Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets gblnlabsuccess only the first time the lab succeeds. If labsuccess is already yes, the
    ''' global keeps the False set at the start of butok_Click. With no Lab_GUIAnswers row,
    ''' blnlabsuccess stays False, the global is raised, and the update matches no row.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim dbcomm As OleDb.OleDbCommand
        Dim dbread As OleDb.OleDbDataReader
        Dim blnlabsuccess As Boolean
        dbcomm = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        dbcomm.Parameters.AddWithValue("?", gintlabind)
        dbcomm.Parameters.AddWithValue("?", system_device)
        dbread = dbcomm.ExecuteReader
        If dbread.HasRows = True Then
            dbread.Read()
            blnlabsuccess = dbread(0)
        End If
        dbread.Close()
        If blnlabsuccess = False Then
            gblnlabsuccess = True
            dbcomm = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            dbcomm.Parameters.AddWithValue("?", gintlabind)
            dbcomm.Parameters.AddWithValue("?", system_device)
            dbcomm.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' number_check must pass before the string is compared with numbers through implicit
    ''' conversion. Both ends are inclusive: 1 and 65535 pass, while 0 and 65536 fail.
    ''' </summary>
    Private Function check_cost(ByVal identifier_value As String) As Boolean
        check_cost = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 65535 Then
                check_cost = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Accepts 0 and multiples of 4096 from 4096 to 61440 (4096 × 15). The loop over i = 2 to 15
    ''' covers 8192 to 61440. For example, 32768 matches at i = 8, while 5000 is in range but
    ''' matches no multiple and returns False.
    ''' </summary>
    Private Function bridgepriority_checking(ByVal identifier_value As String) As Boolean
        bridgepriority_checking = False
        Dim tmpprompt As Long
        Dim strstpprt As Long = 4096

        If number_check(identifier_value) = True Then
            If identifier_value >= 0 And identifier_value <= 61440 Then
                If identifier_value = 0 Or identifier_value = 4096 Then
                    bridgepriority_checking = True
                ElseIf identifier_value > 4096 Then
                    For i As Integer = 2 To 15
                        tmpprompt = 0
                        tmpprompt = strstpprt * i

                        tmpprompt = CStr(tmpprompt)
                        If identifier_value = tmpprompt Then
                            bridgepriority_checking = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns False and shows a message when neither VLAN option is chosen, or when Select VLAN is
    ''' chosen with an empty selection. When no VLAN exists, the form is also closed, but the False
    ''' result still makes the caller exit.
    ''' </summary>
    Private Function check_vlan_selected() As Boolean
        check_vlan_selected = True
        If rdoallvlan.Checked = True Then
            ' All VLANs is checked against the database, while Select VLAN uses the drop-down
            ' filled at load time.
            If checkforvlanentry() = False Then
                MsgBox("There is no vlan entry in the VLAN database, configure the vlan first")
                check_vlan_selected = False
                Me.Close()
            End If
        ElseIf rdoselvlan.Checked = True Then
            If cboselvlan.Items.Count > 0 Then
                If cboselvlan.Text = "" Then
                    MsgBox("Select vlan from the drop down box")
                    check_vlan_selected = False
                End If
            Else
                MsgBox("There is no vlan entry in the VLAN database, configure the vlan first")
                check_vlan_selected = False
                Me.Close()
            End If
        Else
            MsgBox("Select either All Vlans or Select Vlan option to configure VSTP features")
            check_vlan_selected = False
        End If
    End Function

    ''' <summary>
    ''' Looks up the device number itself, this time with LIKE, then reports whether
    ''' vlan_details_temp holds any row for it.
    ''' </summary>
    Private Function checkforvlanentry() As Boolean
        checkforvlanentry = False
        Dim dbcomm As OleDb.OleDbCommand
        Dim dbread As OleDb.OleDbDataReader
        dbcomm = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dbcomm.Parameters.AddWithValue("?", system_device)
        dbread = dbcomm.ExecuteReader()
        dbread.Read()
        ' The dev_num column is read by name from the first row returned, and stored in an Integer
        ' despite the variable's name.
        Dim strdevnum As Integer = dbread("dev_num")
        dbread.Close()

        dbcomm = New OleDb.OleDbCommand("select * from vlan_details_temp where dev_ref=?", con)
        dbcomm.Parameters.AddWithValue("?", strdevnum)
        dbread = dbcomm.ExecuteReader()
        If dbread.HasRows = True Then
            checkforvlanentry = True
        Else
            checkforvlanentry = False
        End If
        dbread.Close()
    End Function

    ''' <summary>
    ''' Max-age must be a number from 6 to 40, both ends inclusive.
    ''' </summary>
    Private Function maxage_checking(ByVal identifier_value As String) As Boolean
        maxage_checking = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 6 And identifier_value <= 40 Then
                maxage_checking = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Hello-time must be a number from 1 to 10, both ends inclusive.
    ''' </summary>
    Private Function hellotime_checking(ByVal identifier_value As String) As Boolean
        hellotime_checking = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 10 Then
                hellotime_checking = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Forward-delay must be a number from 4 to 30, both ends inclusive.
    ''' </summary>
    Private Function forwarddelay_checking(ByVal identifier_value As String) As Boolean
        forwarddelay_checking = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 4 And identifier_value <= 30 Then
                forwarddelay_checking = True
            End If
        End If
    End Function

    ''' <summary>
    ''' The argument appears only in the messages. The result depends only on the two interface
    ''' options and the drop-down text.
    ''' </summary>
    Private Function check_interface_selected(ByVal strconfigure As String) As Boolean
        check_interface_selected = True
        If rdoallinterface.Checked = True Then
            check_interface_selected = True
        ElseIf rdoselinterface.Checked = True Then
            If cboselinterface.Text = "" Then
                MsgBox("Select interface to configure the " & strconfigure)
                check_interface_selected = False
            End If
        Else
            MsgBox("Select All or Select Interface option to configure " & strconfigure)
            check_interface_selected = False
        End If
    End Function

    ''' <summary>
    ''' Accepts 0 or 16 × j for j from 1 to 15, that is, 16 to 240. For example, 128 = 16 × 8
    ''' passes, while 100 and 256 fail. A number below 0 takes neither branch and returns False.
    ''' </summary>
    Private Function stpinterface_priority_checking(ByVal identifier_value As String) As Boolean
        stpinterface_priority_checking = False
        If number_check(identifier_value) = True Then
            If identifier_value = 0 Then
                stpinterface_priority_checking = True
            ElseIf identifier_value > 0 Then
                Dim tmpprompt As Long
                Dim strstpprt As Long = 16
                For j As Integer = 1 To 15
                    tmpprompt = strstpprt * j

                    tmpprompt = CStr(tmpprompt)

                    If identifier_value = tmpprompt Then
                        stpinterface_priority_checking = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function
End Class
