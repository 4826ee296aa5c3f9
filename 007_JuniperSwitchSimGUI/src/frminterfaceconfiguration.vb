' Shows the interfaces of the device named by system_device in a grid, built from
' interface_details_temp rows read over the shared Connection, plus speed and management address
' values read from the jconfig_pmt.jcf file. Load and every Activated event rebuild the grid
' through display_interfacedetails, so changes made in the IP edit form appear when this form
' regains focus. Add opens frminterfaceipconfiguration for the selected row and sets the shared
' flag blnbutendis. While that flag is True, Add and Delete stay disabled and a user close is
' refused. Delete sets the interface's addresses to 'UA' on both ends of the link, removes it from
' the configuration through delete_config, commits and redraws.
Imports System.Data.OleDb
Public Class frminterfaceconfiguration

    ''' <summary>
    ''' Disabling both buttons and setting the flag stops a second edit or a delete from starting
    ''' while the edit form is open. Activated re-enables them only after blnbutendis is False
    ''' again.
    ''' </summary>
    Private Sub butadd_Click(sender As Object, e As EventArgs) Handles butadd.Click
        Dim int_row, int_sel As Integer
        Dim str_selected_int As String

        'Checking for the interface row is selected or not
        If dginterface.Rows.Count = 0 Then
            'Interface not found
            MsgBox("Interface list not found")
            Exit Sub
        End If


        ' -1 means "no selection", because valid row indexes start at 0.
        int_sel = -1

        'Checking the each row
        For int_row = 0 To dginterface.Rows.Count - 1
            'Check the row is selected or not
            If (dginterface.Rows(int_row).Selected = True) Then
                ' Row is selected
                int_sel = int_row
                ' Only the lowest-indexed selected row is used, even when several rows are
                ' selected.
                Exit For
            End If
        Next

        'Checking the selected interface or not
        If int_sel = -1 Then
            'Interface is not selected
            MsgBox("Please select a row for edit an interface")
            Exit Sub
        End If

        'Disable the add button
        butadd.Enabled = False

        'Disable delete button
        butdelete.Enabled = False

        ' Sets a value that the button from interface config is clicked
        ' This value is use to enable and disable the buttons focued on interface configuration form 
        blnbutendis = True

        ' Column 0 holds the interface name, which is passed to the edit form's constructor.
        str_selected_int = dginterface.Rows(int_sel).Cells(0).Value

        ' Show the selected interface for edit
        Dim ip_frm As frminterfaceipconfiguration = New frminterfaceipconfiguration(str_selected_int)

        ' Show is modeless, so this handler returns at once. The grid is refreshed by Activated
        ' when this form gets focus back.
        ip_frm.Show()
    End Sub

    ''' <summary>
    ''' When blnbutendis is True the buttons are left as they were, which keeps them disabled after
    ''' an Add.
    ''' </summary>
    Private Sub frminterfaceconfiguration_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        'Display the interface details

        display_interfacedetails()

        'If butendis value is false then it enables the edit and delete buttons
        If blnbutendis = False Then
            butadd.Enabled = True
            butdelete.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' A close is vetoed only when the user starts it while blnbutendis is True. Other close
    ''' reasons pass through unchanged, and an allowed user close clears blnisfrunning.
    ''' </summary>
    Private Sub frminterfaceconfiguration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' blncancel is a local Boolean, so only the assignment to e.Cancel affects whether the
        ' form closes.
        Dim blncancel As Boolean = e.Cancel
        Dim eax As CloseReason = e.CloseReason
        If (eax = CloseReason.UserClosing) Then
            If Not blnbutendis Then
                blnisfrunning = False
                blncancel = False
            Else
                blncancel = True
                e.Cancel = blncancel
                Exit Sub
            End If
        Else
            Exit Sub
        End If
    End Sub

    Private Sub frminterfaceconfiguration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Display the Interface Details
        display_interfacedetails()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: one row per interface_details_temp record of the device,
    ''' then fixed management rows chosen by dev_used_ind. Column 0 holds the name, columns 1 and 2
    ''' the status, column 3 ip/mask and column 6 the speed.
    ''' </summary>
    Private Sub display_interfacedetails()
        Dim int_dev_num As Integer

        ' Clearing first keeps repeated Activated calls from stacking duplicate rows.
        dginterface.Rows.Clear()

        'Getting the Device Number from the the device name selected on main form
        int_dev_num = function_toretdevicenumber(system_device)

        ' fetch interface details for the selected device
        Dim cmdinterface As OleDbCommand = New OleDbCommand("select * from interface_details_temp where dev_num=" & int_dev_num, Connection)
        ' Reader columns are read by position: 0 name, 1 ip, 2 admin status as Boolean, 3 mask.
        Dim drinterface As OleDbDataReader = cmdinterface.ExecuteReader

        ' rowcount starts at 0 and is the index of the row just added by Rows.Add.
        Dim rowcount As Integer

        Dim int_ip As String
        Dim int_mask As String
        Dim str_int_name As String

        'Get the interfaces of the device
        While (drinterface.Read())
            dginterface.Rows.Add()
            str_int_name = drinterface(0)
            int_mask = drinterface(3)
            dginterface.Rows(rowcount).Cells(0).Value = str_int_name


            ' Checking the interface is admin up or not
            ' admin status to be displayed
            Dim bln_adm_status As Boolean = drinterface(2)
            If (bln_adm_status = True) Then
                dginterface.Rows(rowcount).Cells(1).Value = "up"
                dginterface.Rows(rowcount).Cells(2).Value = "up"

            ElseIf bln_adm_status = False Then
                dginterface.Rows(rowcount).Cells(1).Value = "down"
                dginterface.Rows(rowcount).Cells(2).Value = "down"
            End If

            int_ip = drinterface(1)
            dginterface.Rows(rowcount).Cells(3).Value = int_ip & "/" & int_mask
            ' Each row leads to a full re-read of the configuration file.
            dginterface.Rows(rowcount).Cells(6).Value = fetch_interfacespeed(str_int_name)
            rowcount = rowcount + 1
        End While

        drinterface.Close()

        Dim strlo0 As String = "lo0"

        ' Value 1 adds lo0 and then fxp0. Value 2 adds me0 with its address from the configuration
        ' file. Any other value adds nothing.
        If (dev_used_ind = 1) Then
            cmdinterface = New OleDbCommand("select * from interface_details_temp where interface_name='" & strlo0 & "' and dev_num=" & int_dev_num, Connection)
            drinterface = cmdinterface.ExecuteReader
            ' fetch interface details for the selected device

            If drinterface.HasRows = False Then
                dginterface.Rows.Add()
                dginterface.Rows(rowcount).Cells(0).Value = "lo0"
                dginterface.Rows(rowcount).Cells(1).Value = "up"
                dginterface.Rows(rowcount).Cells(2).Value = "up"
                rowcount = rowcount + 1
            End If

            drinterface.Close()

            dginterface.Rows.Add()
            dginterface.Rows(rowcount).Cells(0).Value = "fxp0"
            dginterface.Rows(rowcount).Cells(1).Value = "up"
            dginterface.Rows(rowcount).Cells(2).Value = "up"
            dginterface.Rows(rowcount).Cells(6).Value = fetch_interfacespeed("fxp0")

        ElseIf dev_used_ind = 2 Then
            dginterface.Rows.Add()
            dginterface.Rows(rowcount).Cells(0).Value = "me0"
            dginterface.Rows(rowcount).Cells(1).Value = "up"
            dginterface.Rows(rowcount).Cells(2).Value = "up"
            ' Cell 3 gets the bare address text from the file, not the ip/mask form used for table
            ' rows.
            dginterface.Rows(rowcount).Cells(3).Value = fetch_me0address("me0")
        End If
    End Sub
    ''' <summary>
    ''' Scans every "Begin &lt;system_device&gt;" ... "End" block of the file and tracks which
    ''' nested Begin block is current. It returns the text after '=' on the last "address" line
    ''' inside the requested interface's block that is not "unassigned", or "" if there is none.
    ''' Only fxp0 and me0 can match.
    ''' </summary>
    Private Function fetch_me0address(strinterfacetype As String) As String
        Dim y As Integer
        Dim data1 As String
        Dim tmpstr_int_type As String = ""
        Dim str_finalintname As String
        Dim strarrword() As String
        Dim strarrword1() As String
        Dim tmpstr_address As String
        Dim strinterfaceip As String = ""

        y = FreeFile()
        FileOpen(y, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)
        Do While Not EOF(y)
            data1 = LineInput(y)
            ' This loop is used to get interface name
            If (data1 = "Begin " & system_device) Then
                Do While True
                    If (EOF(y)) Then
                        Exit Do
                    End If
                    data1 = LineInput(y)
                    If (data1 = "End") Then
                        Exit Do
                    End If
                    data1 = Trim(data1)
                    strarrword = Split(data1, " ")

                    ' UBound above 0 means the line has at least two words, so strarrword(1)
                    ' exists.
                    If UBound(strarrword) > 0 Then
                        If (strarrword(0) = "Begin") Then
                            ' Entering the requested interface starts a match. The listed
                            ' sub-blocks keep the match, so address lines nested under unit or
                            ' family still count. Any other Begin block ends the match.
                            If Trim(strarrword(1)) = strinterfacetype Then
                                tmpstr_int_type = strinterfacetype
                            ElseIf Trim(strarrword(1)) <> "interface-options" And Trim(strarrword(1)) <> "unit" And Trim(strarrword(1)) <> "family" And Trim(strarrword(1)) <> "serial-options" And Trim(strarrword(1)) <> "ether-options" Then
                                tmpstr_int_type = ""
                            End If
                        End If
                    End If

                    ' Saves the interface name
                    If (tmpstr_int_type <> "" And tmpstr_int_type = strinterfacetype) Then
                        str_finalintname = tmpstr_int_type
                    Else
                        str_finalintname = ""
                    End If

                    ' InStr returning 1 means the trimmed line starts with "address".
                    If (InStr(data1, "address") = 1) Then

                        If (strinterfacetype = "fxp0" Or strinterfacetype = "me0") And str_finalintname = strinterfacetype Then
                            strarrword1 = Split(data1, "=")
                            tmpstr_address = strarrword1(1)
                            tmpstr_address = Trim(tmpstr_address)
                            If (tmpstr_address <> "unassigned") Then
                                strinterfaceip = tmpstr_address
                            End If
                        End If

                    End If
                Loop
            End If
        Loop
        ' The whole file is read, so when a device header appears more than once, a later block
        ' can overwrite an earlier result.
        FileClose(y)

        Return strinterfaceip
    End Function
    ''' <summary>
    ''' Uses the same block scan as fetch_me0address, but matches lines starting with "speed" and
    ''' has no fxp0/me0 restriction. It returns "" when the interface or its speed line is not
    ''' found.
    ''' </summary>
    Private Function fetch_interfacespeed(strinterfacetype As String) As String
        Dim y As Integer
        Dim data1 As String
        Dim tmpstr_int_type As String = ""
        Dim str_finalintname As String
        Dim strarrword() As String
        Dim strarrword1() As String
        Dim tmpstr_address As String
        Dim strinterfaceip As String = ""

        y = FreeFile()
        FileOpen(y, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)
        Do While Not EOF(y)
            data1 = LineInput(y)
            ' This loop is used to get interface name
            If (data1 = "Begin " & system_device) Then
                Do While True
                    If (EOF(y)) Then
                        Exit Do
                    End If
                    data1 = LineInput(y)
                    If (data1 = "End") Then
                        Exit Do
                    End If
                    data1 = Trim(data1)
                    strarrword = Split(data1, " ")

                    If UBound(strarrword) > 0 Then
                        If (strarrword(0) = "Begin") Then
                            If Trim(strarrword(1)) = strinterfacetype Then
                                tmpstr_int_type = strinterfacetype
                            ElseIf Trim(strarrword(1)) <> "interface-options" And Trim(strarrword(1)) <> "unit" And Trim(strarrword(1)) <> "family" And Trim(strarrword(1)) <> "serial-options" And Trim(strarrword(1)) <> "ether-options" Then
                                tmpstr_int_type = ""
                            End If
                        End If
                    End If

                    ' Saves the interface name
                    If (tmpstr_int_type <> "" And tmpstr_int_type = strinterfacetype) Then
                        str_finalintname = tmpstr_int_type
                    Else
                        str_finalintname = ""
                    End If

                    If (InStr(data1, "speed") = 1) Then

                        If str_finalintname <> "" And str_finalintname = strinterfacetype Then
                            strarrword1 = Split(data1, "=")
                            tmpstr_address = strarrword1(1)
                            tmpstr_address = Trim(tmpstr_address)
                            If (tmpstr_address <> "unassigned") Then
                                strinterfaceip = tmpstr_address
                            End If
                        End If
                    End If
                Loop
            End If
        Loop
        FileClose(y)

        Return strinterfaceip
    End Function
    ''' <summary>
    ''' Looks up dev_num by device name with a bound parameter, and a Nothing name is sent as "".
    ''' The result is 0 when no row matches, because intint keeps its Integer default. Only the
    ''' first matching row is read.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim cmdint As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name = ? ", Connection)
        cmdint.Parameters.AddWithValue("@dev_name", If(strtmpdevname, ""))
        Dim drint As OleDbDataReader = cmdint.ExecuteReader
        Dim intint As Integer

        If drint.HasRows Then
            drint.Read()
            intint = drint(0)
        End If
        drint.Close()

        Return intint
    End Function

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    Private Sub butdelete_Click(sender As Object, e As EventArgs) Handles butdelete.Click
        Dim str_deleted_interface As String
        Dim strcommand As String
        Dim stredit As String
        Dim int_row, int_sel As Integer
        Dim int_device_num As Integer

        'Getting the Device Number from the the device name selected on main form
        int_device_num = function_toretdevicenumber(system_device)

        'Checking for the interface row is selected or not
        If dginterface.Rows.Count = 0 Then
            'Interface not found
            MsgBox("Interface list not found")
            Exit Sub
        End If

        int_sel = -1


        'Checking the each row
        For int_row = 0 To dginterface.Rows.Count - 1
            'Check the row is selected or not
            If (dginterface.Rows(int_row).Selected = True) Then
                ' Row is selected
                int_sel = int_row
                Exit For
            End If
        Next

        'Checking the selected interface or not
        If int_sel = -1 Then
            'Interface is not selected
            MsgBox("Please select a row for delete interface ip address")
            Exit Sub
        End If

        ' This column-0 name is the key for all three updates and for the configuration delete.
        str_deleted_interface = dginterface.Rows(int_sel).Cells(0).Value

        ' Both the own address and mask become 'UA', which display_interfacedetails later shows as
        ' "UA/UA". The name is a parameter, while the device number is concatenated as an integer.
        Dim cmd As OleDbCommand = New OleDbCommand("update interface_details_temp set interface_ip='UA' , interface_mask='UA' where interface_name=? and dev_num=" & int_device_num, Connection)
        cmd.Parameters.AddWithValue("@interface_name", If(str_deleted_interface, ""))
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("update interface_details_temp set interface_ip='UA', interface_mask='UA' where interface_name=? and dev_num=" & int_device_num, Connection)
        cmd.Parameters.AddWithValue("@interface_name", If(str_deleted_interface, ""))
        cmd.ExecuteNonQuery()

        ' Clears the far-end copy: any row whose neighbour is this device and interface gets its
        ' next_* fields set to 'UA', across all devices.
        cmd = New OleDbCommand("update interface_details_temp set next_interface_ip='UA' , next_interface_mask='UA' where next_dev=? and next_interface_name=?", Connection)
        cmd.Parameters.AddWithValue("@next_dev", If(system_device, ""))
        cmd.Parameters.AddWithValue("@next_interface_name", If(str_deleted_interface, ""))
        cmd.ExecuteNonQuery()

        ' For interface ge-0/0/0 this gives "interfaces ge-0/0/0" and "[edit interfaces
        ' ge-0/0/0]".
        strcommand = "interfaces " & str_deleted_interface
        stredit = "[edit interfaces " & str_deleted_interface & "]"

        delete_config(strcommand, stredit)

        ' The deletion is committed and the shared prompt string is reset to ">".
        procto_commit()
        prompt = ">"

        ' Redraw, so the cleared address appears at once.
        display_interfacedetails()
    End Sub
End Class
