' Manages the VLAN list of the device named by system_device, with every query run on the shared
' Connection after function_toretdevicenumber turns that name into a device number. On load the
' grid is filled with id/name rows from vlan_details_pmt and the interface list from
' interface_details_temp. Each time the form is activated, the four VLAN member and unit lists are
' refilled from the same VLAN table. Adding checks the name and id and then changes only the grid,
' while deleting removes the selected row from the grid and from the temp tables before calling
' procto_commit. The four IP octet boxes accept only typed digits and pass focus along toward
' txtprefix once three in-range digits are entered.
Imports System.Data.OleDb
Public Class frmvlanconfiguration

    Private Sub txtipadd1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        ' Only digits and control keys such as Backspace get through; any other key is marked
        ' handled, so typed octet text stays numeric.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True 'keypress event will not work 
        Else

        End If
    End Sub


    Private Sub txtipadd1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        ' Checking waits for a third digit, so "19" stays put while "192" passes and moves on to
        ' the next octet box. Shorter values are never range-checked here.
        If Len(txtipadd1.Text) >= 3 Then
            ' Val reads the leading number of the text, so "256" fails the 0-255 test and "255"
            ' passes.
            If Val(txtipadd1.Text) >= 0 And Val(txtipadd1.Text) <= 255 Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                ' Clearing the box raises TextChanged again with empty text, which the length test
                ' ignores, so the message is not shown twice.
                txtipadd1.Text = ""
                txtipadd1.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only key filter as the first octet box.
    ''' </summary>
    Private Sub txtipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True 'keypress event will not work 
        Else
        End If
    End Sub

    Private Sub txtipadd2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
        ' Second octet: three in-range digits move focus to the third box, and a value such as 300
        ' is rejected and cleared.
        If Len(txtipadd2.Text) >= 3 Then
            If Val(txtipadd2.Text) >= 0 And Val(txtipadd2.Text) <= 255 Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtipadd2.Text = ""
                txtipadd2.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only key filter as the first octet box.
    ''' </summary>
    Private Sub txtipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True 'keypress event will not work 
        Else
        End If
    End Sub

    Private Sub txtipadd3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
        ' Third octet: three in-range digits move focus to the fourth box.
        If Len(txtipadd3.Text) >= 3 Then
            If Val(txtipadd3.Text) >= 0 And Val(txtipadd3.Text) <= 255 Then
                txtipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtipadd3.Text = ""
                txtipadd3.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only key filter as the first octet box.
    ''' </summary>
    Private Sub txtipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True 'keypress event will not work 
        Else
        End If
    End Sub

    Private Sub txtipadd4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        ' Last octet: a valid three-digit value hands focus to txtprefix instead of another octet
        ' box.
        If Len(txtipadd4.Text) >= 3 Then
            If Val(txtipadd4.Text) >= 0 And Val(txtipadd4.Text) <= 255 Then
                txtprefix.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtipadd4.Text = ""
                txtipadd4.Focus()
            End If
        Else
        End If
    End Sub


    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        'cancel the configuration
        Me.Close()

    End Sub

    ''' <summary>
    ''' Activated runs after Load and again whenever the form regains focus, so the lists are
    ''' cleared first to keep rows from being added twice.
    ''' </summary>
    Private Sub frmvlanconfiguration_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        cbovlanmember.Items.Clear()
        cbovlanunit.Items.Clear()
        cbovlanunit1.Items.Clear()
        cbovlanmember1.Items.Clear()
        fetch_vlanmemberdetails()

    End Sub

    Private Sub frmvlanconfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim cancelclose As Boolean = e.Cancel
        ' The running flag is reset only when the close reason is UserClosing.
        If e.CloseReason = CloseReason.UserClosing Then
            blnisfrunning = False 'Form is not running
            cancelclose = False

        End If
    End Sub

    ''' <summary>
    ''' The grid and the interface list are filled once here, while the member and unit lists are
    ''' refilled on every activation.
    ''' </summary>
    Private Sub frmvlanconfiguration_Load(sender As Object, e As EventArgs) Handles Me.Load
        fetchvlan_details()
        fetch_interfacedetails()
    End Sub

    Private Sub fetchvlan_details()
        dgvlandet.Rows.Clear() 'clear the grid
        Dim retrvlan_id As Integer, retrvlan_name As String
        Dim cmddet As OleDbCommand
        Dim det As OleDbDataReader
        'write query based on the device selected
        Dim i As Integer = function_toretdevicenumber(system_device)
        ' Column 0 of vlan_details_pmt is read as the VLAN id and column 1 as its name. The device
        ' number is placed straight into the SQL text.
        cmddet = New OleDbCommand("select * from vlan_details_pmt where dev_ref=" & i, Connection)
        det = cmddet.ExecuteReader
        ' Nothing converts to 0 for an Integer, so the counter starts at the first row and follows
        ' each row that Rows.Add appends.
        Dim IntVal As Integer = Nothing
        While det.Read
            dgvlandet.Rows.Add()           'adds a new row for the record
            retrvlan_id = det(0)
            retrvlan_name = det(1)
            ' Ids are stored as text, which matches add_vlandetailsto_grid, where the id is copied
            ' from the text box.
            dgvlandet.Rows(IntVal).Cells(0).Value = CStr(retrvlan_id)
            dgvlandet.Rows(IntVal).Cells(1).Value = retrvlan_name
            IntVal += 1
        End While
        det.Close()
    End Sub
    Private Sub fetch_interfacedetails()
        cbointerfaceport.Items.Clear()
        Dim i As Integer
        Dim cmd As OleDbCommand
        Dim det As OleDbDataReader
        i = function_toretdevicenumber(system_device)
        ' Only the first column of each interface_details_temp row is shown, as one entry per
        ' interface port.
        cmd = New OleDbCommand("select * from interface_details_temp where dev_num=" & i, Connection)
        det = cmd.ExecuteReader
        While det.Read
            cbointerfaceport.Items.Add(det(0))
        End While
        det.Close()

    End Sub
    Private Sub fetch_vlanmemberdetails()
        Dim i As Integer
        Dim cmd As OleDbCommand
        Dim det As OleDbDataReader
        i = function_toretdevicenumber(system_device)
        ' Reads the same table as fetchvlan_details, so the combo lists and the grid start from
        ' the same VLAN rows.
        cmd = New OleDbCommand("select * from vlan_details_pmt where dev_ref=" & i, Connection)
        det = cmd.ExecuteReader
        While det.Read
            ' The member lists hold names and the unit lists hold ids, added in the same order, so
            ' index n refers to the same VLAN in all four lists.
            cbovlanmember.Items.Add(det(1)) 'vlan name field
            cbovlanmember1.Items.Add(det(1)) 'vlan name field
            cbovlanunit.Items.Add(det(0))  'vlan id field
            cbovlanunit1.Items.Add(det(0)) 'vlan id field
        End While
        det.Close()
    End Sub

    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim strquerydevname As String
        Dim cmddevname As OleDbCommand
        Dim commandres As OleDbDataReader
        ' The ? placeholder is bound by position, so the name given to the parameter below has no
        ' effect on matching.
        strquerydevname = "select dev_names.dev_num from dev_names where dev_names.dev_name = ? "
        cmddevname = New OleDbCommand(strquerydevname, Connection)
        ' A Nothing device name is sent as an empty string.
        cmddevname.Parameters.AddWithValue("@devname", If(strtmpdevname, ""))
        commandres = cmddevname.ExecuteReader
        ' When no device matches, the function returns Integer's default of 0, and callers then
        ' query with dev_ref=0 or dev_num=0.
        If commandres.HasRows Then
            commandres.Read()
            function_toretdevicenumber = commandres.Item(0)
        End If
        commandres.Close()
    End Function
    Private Sub butadd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butadd.Click

        ' Checks run in a fixed order: device type, name present, name valid, id present, id
        ' valid, then id conflicts. The first failure shows its message and stops.
        If dev_used_ind = 2 Then
            If txtvlanname.Text <> "" Then
                If vlanname_checking(txtvlanname.Text) = False Then
                    MsgBox("Enter valid vlan name")
                    txtvlanname.Text = ""
                    txtvlanname.Focus()
                Else
                    If txtvlanid.Text = "" Then
                        MsgBox("Enter vlan id")
                        txtvlanid.Focus()
                    Else
                        If vlanid_checking(txtvlanid.Text) = False Then
                            MsgBox("Enter valid vlan-id")
                            txtvlanid.Text = ""
                            txtvlanid.Focus()
                        Else
                            ' The id text is converted to Integer here, after vlanid_checking has
                            ' accepted it.
                            Dim vlannumber As Integer = txtvlanid.Text
                            ' Id 1 is refused only when the grid does not already list it. If the
                            ' grid does list 1, the next branch reports it as a duplicate instead.
                            If checkvlanexists() = False And vlannumber = 1 Then
                                MsgBox("VLAN " & vlannumber & "is the default vlan give a different number")
                                txtvlanid.Text = ""
                                txtvlanid.Focus()
                            ElseIf checkvlanexists() = True Then
                                MsgBox("This Vlan number already exists,give a different number")
                                txtvlanid.Text = ""
                                txtvlanid.Focus()
                            Else
                                ' Reached only for an id not yet in the grid. A row with the same
                                ' name is still replaced in add_vlandetailsto_grid.
                                add_vlandetailsto_grid()

                            End If
                        End If
                    End If
                End If
            Else
                MsgBox("Enter the vlan name")
                txtvlanname.Focus()
            End If
        Else
            'vsrx,srx
            MsgBox("Select the proper device for vlan configuration")
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns True when any grid row's id equals the typed id, compared as whole numbers, so "010"
    ''' matches an existing 10.
    ''' </summary>
    Private Function checkvlanexists() As Boolean
        Dim i, tmpint As Integer
        Dim retvlanid As Integer
        tmpint = Val(txtvlanid.Text)

        checkvlanexists = False
        For i = 0 To dgvlandet.Rows.Count - 1
            retvlanid = dgvlandet.Rows(i).Cells(0).Value
            If retvlanid = tmpint Then
                checkvlanexists = True
                Exit For
            End If
        Next

    End Function

    Private Function vlanid_checking(ByVal identifier_value As String) As Boolean
        vlanid_checking = False
        ' The range tests below run only after number_check accepts the text.
        If number_check(identifier_value) Then
            ' Device models not listed here always fail. The text is compared as a number, so 1 to
            ' 1024 inclusive passes for these models.
            If device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
                If identifier_value >= 1 And identifier_value <= 1024 Then
                    vlanid_checking = True
                End If
            ElseIf device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
                ' 1 to 4094 inclusive for these models.
                If identifier_value >= 1 And identifier_value <= 4094 Then
                    vlanid_checking = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True for 1 to 255 characters made only of ASCII letters, digits, '-' and '.'. For
    ''' example "vlan-10" passes and "vlan_10" fails at the underscore.
    ''' </summary>
    Private Function vlanname_checking(ByVal identifier_value As String) As Boolean
        vlanname_checking = False
        Dim k As Integer, s As String, symbol As Boolean, checkstring As String
        checkstring = identifier_value
        ' Each pass tests the first character of checkstring and then drops it, so the loop walks
        ' the name from left to right.
        For k = 1 To Len(identifier_value)
            s = Strings.Left(checkstring, 1)
            If (Asc(s) >= 48 And Asc(s) <= 57) Or (Asc(s) >= 65 And Asc(s) <= 90) Or (Asc(s) >= 97 And Asc(s) <= 122) Then
                symbol = True
            ElseIf (Asc(s) = 45 Or Asc(s) = 46) Then 'check for - and . characters
                symbol = True
            Else
                symbol = False
                ' The first disallowed character ends the scan with symbol False, which makes the
                ' whole name fail.
                Exit For
            End If
            checkstring = Strings.Right(checkstring, Len(checkstring) - 1)
        Next k
        vlanname_checking = False
        ' For an empty name the loop never runs and symbol stays False, so the length test and the
        ' symbol test both reject it.
        If Len(identifier_value) > 0 And Len(identifier_value) <= 255 And symbol = True Then
            vlanname_checking = True
        End If
    End Function
    Private Sub add_vlandetailsto_grid()
        Dim vlanid, vlanname As String, IntegerValue As Integer
        vlanid = txtvlanid.Text
        vlanname = txtvlanname.Text
        ' Any row with the same name is removed first. For example, adding (20, "sales") while
        ' (10, "sales") exists leaves only (20, "sales").
        checkvlannameexists()
        ' The row count is taken after the removal, so this index is exactly the row that Rows.Add
        ' appends next.
        IntegerValue = dgvlandet.Rows.Count
        dgvlandet.Rows.Add()
        dgvlandet.Rows(IntegerValue).Cells(0).Value = vlanid
        dgvlandet.Rows(IntegerValue).Cells(1).Value = vlanname
        If dgvlandet.Rows.Count > 0 Then
            For IntegerValue = 0 To dgvlandet.Rows.Count - 1

                vlanid = dgvlandet.Rows(IntegerValue).Cells(0).Value
                vlanname = dgvlandet.Rows(IntegerValue).Cells(1).Value

            Next IntegerValue
        End If
    End Sub
    'checking whether the vlan with the same vlan name already exists and if it exists the overriding it with the previous one 
    Private Sub checkvlannameexists()
        ' Removes only the first row whose name equals the text box.
        Dim i As Integer, tmpvlanname As String, vlannamein_the_tmptxtbox As String
        tmpvlanname = txtvlanname.Text
        For i = 0 To dgvlandet.Rows.Count - 1
            vlannamein_the_tmptxtbox = dgvlandet.Rows(i).Cells(1).Value
            If vlannamein_the_tmptxtbox = tmpvlanname Then
                ' Exit For is needed because removing a row shifts later rows up while the loop
                ' bound stays fixed.
                dgvlandet.Rows.Remove(dgvlandet.Rows(i))
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Typed characters are discarded, so the port can only be chosen from the list.
    ''' </summary>
    Private Sub cbointerfaceport_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointerfaceport.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboportmode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboportmode.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' All four lists are reloaded from the database when this list gets focus and they are empty.
    ''' </summary>
    Private Sub cbovlanmember_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbovlanmember.GotFocus
        If cbovlanmember.Items.Count = 0 Then
            cbovlanmember.Items.Clear()
            cbovlanmember1.Items.Clear()
            cbovlanunit1.Items.Clear()
            cbovlanunit.Items.Clear()
            fetch_vlanmemberdetails()
        End If
    End Sub

    Private Sub cbovlanmember_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbovlanmember.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbovlanmember1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbovlanmember1.GotFocus
        ' Like the other list focus handlers, this tests the count of cbovlanmember, so all four
        ' lists reload together only when that list is empty.
        If cbovlanmember.Items.Count = 0 Then
            cbovlanmember.Items.Clear()
            cbovlanmember1.Items.Clear()
            cbovlanunit1.Items.Clear()
            cbovlanunit.Items.Clear()
            fetch_vlanmemberdetails()
        End If
    End Sub

    Private Sub cbovlanmember1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbovlanmember1.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbovlanunit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbovlanunit.GotFocus
        ' Reload test based on cbovlanmember, as in the other member and unit list handlers.
        If cbovlanmember.Items.Count = 0 Then
            cbovlanmember.Items.Clear()
            cbovlanmember1.Items.Clear()
            cbovlanunit1.Items.Clear()
            cbovlanunit.Items.Clear()
            fetch_vlanmemberdetails()
        End If
    End Sub

    Private Sub cbovlanunit_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbovlanunit.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbovlanunit1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbovlanunit1.GotFocus
        ' Reload test based on cbovlanmember, as in the other member and unit list handlers.
        If cbovlanmember.Items.Count = 0 Then
            cbovlanmember.Items.Clear()
            cbovlanmember1.Items.Clear()
            cbovlanunit1.Items.Clear()
            cbovlanunit.Items.Clear()
            fetch_vlanmemberdetails()
        End If
    End Sub

    Private Sub cbovlanunit1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbovlanunit1.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows a message and closes the form, and does not write the grid's rows anywhere.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butok.Click
        MsgBox("You must have full version to run this feature")
        Close()
    End Sub

    Private Function agingtime_check(ByVal identifier_value As String) As Boolean
        agingtime_check = False
        If number_check(identifier_value) Then
            ' Accepts 60 to 1000000 inclusive. The text is compared as a number after number_check
            ' accepts it.
            If (identifier_value >= 60 And identifier_value <= 1000000) Then
                agingtime_check = True
            End If
        End If
    End Function


    Private Sub butdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butdelete.Click
        Dim dev_num As Integer
        ' The device number is looked up before any row is examined, because every delete
        ' statement below filters on it.
        dev_num = function_toretdevicenumber(system_device)

        If dgvlandet.Rows.Count > 0 Then
            Dim inti, rowno, Intvar As Integer
            Dim tmpvlan_id As Integer, tmpvlan_name As String
            Dim cmd As OleDbCommand
            inti = -1
            If dgvlandet.Rows.Count = 0 Then
                MsgBox("No rows to delete")
            Else
                ' Scans for the first selected row. Only that one row is deleted on each click.
                For rowno = 0 To dgvlandet.Rows.Count - 1 Step 1
                    If dgvlandet.Rows(rowno).Selected = True Then
                        Intvar = dgvlandet.CurrentRow.Index
                        inti = rowno
                        tmpvlan_id = dgvlandet.Rows(rowno).Cells(0).Value
                        tmpvlan_name = dgvlandet.Rows(rowno).Cells(1).Value
                        ' Removes the matching VLAN row for this device, keyed by device, id and
                        ' name together. For example, a selected (20, "sales") on device 3 deletes
                        ' only that entry.
                        cmd = New OleDbCommand("delete * from vlan_details_temp where dev_ref=" & dev_num & " and vlan_id=" & tmpvlan_id & " and vlan_name=?", Connection)
                        cmd.Parameters.AddWithValue("@vlanname", If(tmpvlan_name, ""))
                        cmd.ExecuteNonQuery()
                        ' Removes the interface assignments recorded under this VLAN name for the
                        ' device.
                        cmd = New OleDbCommand("delete * from vlan_interfacedet_temp where dev_ref=" & dev_num & " and vlan_name=?", Connection)
                        cmd.Parameters.AddWithValue("@vlanname", If(tmpvlan_name, ""))
                        cmd.ExecuteNonQuery()
                        ' These two statements clear every vstp row for the device, whichever VLAN
                        ' was deleted.
                        cmd = New OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, Connection)
                        cmd.ExecuteNonQuery()
                        cmd = New OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, Connection)
                        cmd.ExecuteNonQuery()
                        ' The grid row is removed only after the table deletes have run.
                        dgvlandet.Rows.RemoveAt(rowno) 'this line will delete the row from datagrid

                        procto_commit()
                        prompt = ">"

                        ' Leaving the loop here avoids reading past the end of the grid, since
                        ' RemoveAt shortened it while the loop bound was fixed.
                        Exit For
                    End If
                Next rowno

                ' inti keeps -1 when no grid row was selected, so this message means nothing was
                ' deleted.
                If inti = -1 Then
                    MsgBox("Please select a row to delete")
                Else

                End If
            End If
        Else
            MsgBox("VLAN is not configured")
        End If
    End Sub

End Class
