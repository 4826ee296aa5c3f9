' Builds a VSTP settings dialog for the device named by the shared system_device value. On load,
' that name is turned into a device number with an exact-match query on dev_names. The number then
' selects VLAN names from vlan_details_temp and interface names from interface_details_temp to
' fill the two combo boxes. OK runs the VLAN-scope check first, then range checks on each filled
' text field in a fixed order, stopping at the first failure. Every rule checker shares the
' pattern of a number_check gate followed by a Select Case range test.
Imports System.Data.OleDb

Public Class frmvstpconfiguration

    Private Sub butcancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butcancel.Click

        Me.Close()

    End Sub
    Private Sub frmvstpconfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        Dim cancel As Boolean = e.Cancel
        Dim reason As CloseReason = e.CloseReason

        ' Only a close started by the user clears the shared modsim.blnisfrunning flag; closes
        ' from code or from the system leave it as it is.
        If reason = CloseReason.UserClosing Then


            modsim.blnisfrunning = False
            cancel = False

        End If

    End Sub

    Private Sub frmvstpconfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the VLAN list is emptied before the two fetches add to the lists.
        cboselvlan.Items.Clear()
        fetch_vlandetails()
        fetch_interfacedetails()
    End Sub


    Private Sub fetch_interfacedetails()
        Dim i As Integer

        ' If the device name matches no dev_names row, the lookup returns 0, and the query below
        ' runs with dev_num=0.
        i = function_toretdevicenumber(system_device)
        Dim cmdinterfacename As New OleDbCommand("select * from interface_details_temp where dev_num=" & i, Connection)
        Dim dtrinterfacename As OleDbDataReader = cmdinterfacename.ExecuteReader


        Do While dtrinterfacename.Read
            ' Column 0 of each matching row is taken as the interface name.
            cboselinterface.Items.Add(dtrinterfacename(0))
        Loop
        dtrinterfacename.Close()
    End Sub

    Private Sub fetch_vlandetails()
        Dim netdevicenumber As Integer

        netdevicenumber = function_toretdevicenumber(system_device)
        Dim cmdvlanname As New OleDbCommand("select * from vlan_details_temp where dev_ref=" & netdevicenumber, Connection)
        Dim dtrvlanname As OleDbDataReader = cmdvlanname.ExecuteReader

        Do While dtrvlanname.Read
            ' Column 1 of each matching row is taken as the VLAN name shown in the combo box.
            cboselvlan.Items.Add(dtrvlanname(1))
        Loop
        dtrvlanname.Close()
    End Sub

    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer

        ' This is an exact match on the name, while checkforvlanentry matches the same name with
        ' LIKE.
        Dim cmdtmpdevicename As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name = ? ", Connection)
        ' A Nothing name is sent as an empty string, so the query still gets a parameter value.
        cmdtmpdevicename.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        Dim dtrtmpdevname As OleDbDataReader = cmdtmpdevicename.ExecuteReader
        Dim ret_devnum As Integer
        ' With no matching row, ret_devnum keeps the Integer default of 0, and callers get 0
        ' instead of an error.
        If dtrtmpdevname.HasRows Then
            dtrtmpdevname.Read()
            ret_devnum = dtrtmpdevname(0)
        End If
        dtrtmpdevname.Close()
        Return ret_devnum
    End Function
    Private Sub cboselvlan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboselvlan.KeyPress
        ' Marking every keystroke handled stops typing into the VLAN box, so its text can only
        ' come from the list.
        e.Handled = True
    End Sub

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        ' Nothing is saved. OK checks the VLAN choice and the filled fields, then shows the notice
        ' and closes the form.
        If check_vlan_selected() = False Then Exit Sub
        ' An empty field is skipped, not rejected; only text the user has entered is checked.
        If txtforwarddelay.Text <> "" AndAlso forwarddelay_checking(txtforwarddelay.Text) = False Then
            MsgBox("Invalid forward-delay (value must be between 4-30)")
            Exit Sub
        End If
        If txtbridgepriority.Text <> "" AndAlso bridgepriority_checking(txtbridgepriority.Text) = False Then
            MsgBox("Invalid Bridge priority (value must be between 0 to 61440 multiples of 4096 default is 32768)")
            Exit Sub
        End If
        If txthellotime.Text <> "" AndAlso hellotime_checking(txthellotime.Text) = False Then
            MsgBox("Invalid Hello-Time (value must be between 1-10)")
            Exit Sub
        End If
        If txtmaxage.Text <> "" AndAlso maxage_checking(txtmaxage.Text) = False Then
            MsgBox("Invalid Max-Age (value must be between 6 - 40)")
            Exit Sub
        End If
        If txtcost.Text <> "" AndAlso check_cost(txtcost.Text) = False Then
            MsgBox("Please check the cost value must be between 1-65535")
            Exit Sub
        End If
        If txtportpriority.Text <> "" AndAlso stpinterface_priority_checking(txtportpriority.Text) = False Then
            MsgBox("Invalid port priority")
            Exit Sub
        End If
        MsgBox("You must have full version to run this feature")
        Me.Close()
    End Sub
    Private Function check_cost(ByVal identifier_value As String) As Boolean
        Dim boolean_flag_stcost As Boolean
        boolean_flag_stcost = False
        If number_check(identifier_value) Then
            Select Case identifier_value
                ' The string is compared against numeric bounds, so the text is converted to a
                ' number for the test. For example, "70000" is outside 1 to 65535 and gives False.
                Case 1 To 65535
                    boolean_flag_stcost = True
            End Select
        End If
        Return boolean_flag_stcost
    End Function

    Private Function bridgepriority_checking(ByVal identifier_value As String) As Boolean
        Dim bridgepriority As Long
        Dim square As Long = 4096
        Dim boolean_flag_stpriority As Boolean
        boolean_flag_stpriority = False
        If number_check(identifier_value) Then
            Select Case identifier_value
                Case 0 To 61440
                    Select Case identifier_value
                        ' 0 and 4096 are accepted directly, and anything from 1 to 4095 matches
                        ' neither case and stays False.
                        Case 0, 4096
                            boolean_flag_stpriority = True
                        Case Is > 4096
                            ' This tries 4096 × j for j from 2 to 15, which is 8192 up to 61440.
                            ' For example, "12288" matches at j = 3 because 4096 × 3 = 12288,
                            ' while "5000" matches no multiple and returns False.
                            For j As Integer = 2 To 15
                                bridgepriority = 0
                                bridgepriority = square * j
                                bridgepriority = CStr(bridgepriority)
                                Select Case identifier_value
                                    Case bridgepriority
                                        boolean_flag_stpriority = True
                                        Exit For
                                End Select
                            Next
                    End Select
            End Select
        End If
        Return boolean_flag_stpriority
    End Function

    Private Function check_vlan_selected() As Boolean
        Dim select_vlan_var As Boolean
        select_vlan_var = True

        ' The All VLANs option passes only if the device has at least one VLAN row; otherwise a
        ' message is shown and the form closes before False is returned.
        If rdoallvlan.Checked = True Then
            If checkforvlanentry() = False Then
                MsgBox("There is no vlan entry in the VLAN database, configure the vlan first")
                select_vlan_var = False
                Me.Close()
            Else

            End If
        ElseIf rdoselvlan.Checked = True Then
            ' An empty list means the device has no VLANs, so the form closes. A filled list with
            ' nothing chosen only shows a prompt and leaves the form open.
            If cboselvlan.Items.Count > 0 Then
                If cboselvlan.Text = "" Then
                    MsgBox("Select vlan from the drop down box")
                    select_vlan_var = False
                Else

                End If
            Else
                MsgBox("There is no vlan entry in the VLAN database, configure the vlan first")
                select_vlan_var = False
                Me.Close()
            End If

        Else
            ' If neither radio button is checked, OK is blocked until a scope is chosen.
            MsgBox("Select either All Vlans or Select Vlan option to configure VSTP features")
            select_vlan_var = False
        End If

        Return select_vlan_var

    End Function


    Private Function checkforvlanentry() As Boolean

        'Temporary DB: vlan_details_temp
        Dim retboolean As Boolean
        Dim temp_devvl_name As Integer
        ' The device number is read from the first row returned by this LIKE match on the device
        ' name.
        Dim cmdtmpdevname1 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmdtmpdevname1.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dtrtmpdevname1 As OleDbDataReader = cmdtmpdevname1.ExecuteReader

        dtrtmpdevname1.Read()

        temp_devvl_name = dtrtmpdevname1("dev_num")
        dtrtmpdevname1.Close()

        Dim cmdvlanan As New OleDbCommand("select * from vlan_details_temp where dev_ref=" & temp_devvl_name, Connection)
        Dim dtrvlanan As OleDbDataReader = cmdvlanan.ExecuteReader
        ' Only whether any VLAN row exists for the device matters; the row contents are not read.
        If dtrvlanan.HasRows Then
            retboolean = True

        Else
            retboolean = False
        End If
        dtrvlanan.Close()
        Return retboolean
    End Function
    Private Function maxage_checking(ByVal identifier_value As String) As Boolean

        Dim boolean_flag_ftimeout As Boolean
        boolean_flag_ftimeout = False

        If number_check(identifier_value) Then
            Select Case identifier_value
                ' The bounds are inclusive, so "6" and "40" pass and "41" fails.
                Case 6 To 40
                    boolean_flag_ftimeout = True
            End Select
        End If
        Return boolean_flag_ftimeout
    End Function

    Private Function hellotime_checking(ByVal identifier_value As String) As Boolean

        Dim boolean_flag_fhellotime As Boolean
        boolean_flag_fhellotime = False

        If number_check(identifier_value) Then

            Select Case identifier_value

                ' The bounds are inclusive, so "1" through "10" pass and "0" fails.
                Case 1 To 10
                    boolean_flag_fhellotime = True


            End Select

        End If

        Return boolean_flag_fhellotime

    End Function

    Private Function forwarddelay_checking(ByVal identifier_value As String) As Boolean

        Dim boolean_flag_fforward_delay As Boolean
        boolean_flag_fforward_delay = False
        If number_check(identifier_value) Then

            Select Case identifier_value

                ' The bounds are inclusive, so "4" through "30" pass and "3" fails.
                Case 4 To 30
                    boolean_flag_fforward_delay = True


            End Select

        End If

        Return boolean_flag_fforward_delay

    End Function
    ''' <summary>
    ''' strconfigure is only used in the message text. The All Interfaces option always passes, and
    ''' the Select Interface option needs text in the interface box.
    ''' </summary>
    Private Function check_interface_selected(ByVal strconfigure As String) As Boolean
        Dim select_interface_var As Boolean
        select_interface_var = True

        If rdoallinterface.Checked = True Then
            select_interface_var = True
        ElseIf rdoselinterface.Checked = True Then
            If cboselinterface.Text = "" Then
                MsgBox("Select interface to configure the " & strconfigure)
                select_interface_var = False
            Else

            End If
        Else
            MsgBox("Select All or Select Interface option to configure " & strconfigure)
            select_interface_var = False
        End If

        Return select_interface_var
    End Function
    Private Function stpinterface_priority_checking(ByVal identifier_value As String) As Boolean
        Dim interfacepriority As Long
        Dim square As Long = 16
        ' The function name serves as the result, so text rejected by number_check returns the
        ' Boolean default of False.
        If number_check(identifier_value) Then

            Select Case identifier_value
                Case 0
                    stpinterface_priority_checking = True
                Case Is > 0
                    stpinterface_priority_checking = False

                    ' Values other than 0 must be 16 × k for k from 1 to 15, which is 16 up to
                    ' 240. For example, "32" matches at k = 2, while "250" matches no multiple and
                    ' stays False.
                    For k As Integer = 1 To 15
                        interfacepriority = 0
                        interfacepriority = square * k
                        interfacepriority = CStr(interfacepriority)
                        Select Case identifier_value
                            Case interfacepriority
                                stpinterface_priority_checking = True
                                Exit For
                        End Select
                    Next
            End Select
        End If
        Return stpinterface_priority_checking
    End Function
End Class
