''' <summary>
''' Checks STP timer and priority values typed into the form and lists the current device's
''' interfaces, read from the database. On load, function_toretdevicenumber looks up the number for
''' system_device, and fetch_interfacedetails uses it to fill the interface combo box. The OK
''' handler runs each non-empty field through its own range checker, and stops at the first one that
''' fails. Each checker returns False unless number_check accepts the text, and only then converts
''' it with CDbl. Both queries read through the shared Connection, which must already be open when
''' the form loads.
''' </summary>
Public Class StpConfigurationForm
    ''' <summary>
    ''' In this edition OK applies nothing; it checks the filled fields, then shows the notice and
    ''' closes the form.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        ' AndAlso skips the checker for an empty field. Only the first invalid field is reported,
        ' because each failure exits before the later fields are checked.
        If txtforwarddelay.Text <> "" AndAlso forwarddelay_checking(txtforwarddelay.Text) = False Then
            MsgBox("Invalid forward-delay (value must be between 4-30)")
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
        If txtbridgepriority.Text <> "" AndAlso bridgepriority_checking(txtbridgepriority.Text) = False Then
            MsgBox("Invalid Bridge priority (value must be between 0 to 61440 multiples of 4096 default is 32768)")
            Exit Sub
        End If
        If txtportpriority.Text <> "" AndAlso stpinterface_priority_checking(txtportpriority.Text) = False Then
            MsgBox("Invalid Port Priority (value must be between 0-240 increments of 16 default is 128)")
            Exit Sub
        End If

        MsgBox("You must have full version to run this feature")
        Me.Close()

    End Sub
    ''' <summary>
    ''' Accepts 0 or a multiple of 16 from 16 to 240. For example, "128" matches when intcounter is
    ''' 8, while "100" matches no step and returns False.
    ''' </summary>
    Private Function stpinterface_priority_checking(identifier_value As String) As Boolean
        stpinterface_priority_checking = False
        Dim intintvalue As Long
        If number_check(identifier_value) = True Then
            If CDbl(identifier_value) = 0 Then
                stpinterface_priority_checking = True
            ElseIf CDbl(identifier_value) > 0 Then
                For intcounter = 1 To 15

                    intintvalue = 16 * intcounter
                    intintvalue = CStr(intintvalue)

                    If CDbl(identifier_value) = intintvalue Then
                        stpinterface_priority_checking = True
                        Exit For
                    End If
                Next
            End If
        End If

    End Function
    ''' <summary>
    ''' Accepts 0 or a multiple of 4096 up to 61440, which is 15 × 4096. The values 0 and 4096 match
    ''' directly and larger ones are found by the loop starting at 2. For example, "32768" matches
    ''' when intcounter is 8, while "5000" passes the range test but matches no multiple.
    ''' </summary>
    Private Function bridgepriority_checking(identifier_value As String) As Boolean
        bridgepriority_checking = False

        Dim intintvalue As Long
        Dim int_tmp As Long
        int_tmp = 4096
        If number_check(identifier_value) = True Then
            If CDbl(identifier_value) >= 0 And CDbl(identifier_value) <= 61440 Then
                If CDbl(identifier_value) = 0 Or CDbl(identifier_value) = 4096 Then
                    bridgepriority_checking = True
                ElseIf CDbl(identifier_value) > (4096) Then
                    For intcounter = 2 To 15

                        intintvalue = 0
                        intintvalue = (int_tmp) * intcounter
                        intintvalue = CStr(intintvalue)

                        If CDbl(identifier_value) = intintvalue Then
                            bridgepriority_checking = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function
    Private Function maxage_checking(identifier_value As String) As Boolean
        maxage_checking = False

        If number_check(identifier_value) = True Then
            ' Both bounds are inclusive. Only the range is tested, so a fractional value such as
            ' 6.5 also passes.
            If CDbl(identifier_value) >= 6 And CDbl(identifier_value) <= 40 Then
                maxage_checking = True
            End If
        End If

    End Function
    Private Function hellotime_checking(identifier_value As String) As Boolean
        hellotime_checking = False

        If number_check(identifier_value) = True Then
            ' The range 1 to 10 is inclusive, and fractional values inside it pass.
            If CDbl(identifier_value) >= 1 And CDbl(identifier_value) <= 10 Then
                hellotime_checking = True
            End If
        End If

    End Function
    Private Function forwarddelay_checking(identifier_value As String) As Boolean
        forwarddelay_checking = False

        If number_check(identifier_value) = True Then
            ' The range 4 to 30 is inclusive, and fractional values inside it pass.
            If CDbl(identifier_value) >= 4 And CDbl(identifier_value) <= 30 Then
                forwarddelay_checking = True
            End If
        End If

    End Function

    Private Sub cboselinterface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboselinterface.KeyPress
        ' Every typed key is dropped, so the interface can only be chosen from the list.
        e.Handled = True
    End Sub

    Private Sub frmstpconfiguration_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim blncancel As Boolean
        blncancel = e.Cancel
        Dim CloseReason As CloseReason = e.CloseReason
        ' Only a close started by the user clears the shared flag blnisfrunning. In WinForms, a
        ' call to Me.Close also counts as a user close.
        If CloseReason = CloseReason.UserClosing Then
            blnisfrunning = False
            blncancel = False
        End If
    End Sub

    Private Sub frmstpconfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fetch_interfacedetails()
    End Sub
    Private Sub fetch_interfacedetails()
        Dim cmd As OleDb.OleDbCommand
        Dim odr As OleDb.OleDbDataReader
        Dim devnum As Integer
        ' If system_device has no row in dev_names, the lookup returns 0, the Integer default, and
        ' the query below then filters on dev_num=0.
        devnum = function_toretdevicenumber(system_device)
        cmd = New OleDb.OleDbCommand("select * from interface_details_temp where dev_num=" & CStr(devnum), Connection)
        odr = cmd.ExecuteReader
        While odr.Read
            ' Only the first column of each matching row is added to the list.
            cboselinterface.Items.Add(odr.Item(0))
        End While
        odr.Close()

    End Sub
    Private Function function_toretdevicenumber(strtmpdevname As String) As Integer
        Dim dbcmd As OleDb.OleDbCommand
        Dim dbdr As OleDb.OleDbDataReader
        dbcmd = New OleDb.OleDbCommand("select " & "dev_names." & "dev_num" & " from " & "dev_names" & " where " & "dev_names." & "dev_name" & " = ? ", Connection)
        ' A name of Nothing is sent as an empty string.
        dbcmd.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        dbdr = dbcmd.ExecuteReader
        ' Only the first matching row is read. Any further rows with the same name are ignored.
        If dbdr.HasRows = True Then
            dbdr.Read()
            function_toretdevicenumber = CInt(dbdr.Item(0))
        End If
        dbdr.Close()

    End Function

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click

        ' Closes without validating, and FormClosing still runs.
        Me.Close()

    End Sub

End Class
