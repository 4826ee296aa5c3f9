' Builds a Power over Ethernet settings dialog for the current device. Loading clears three
' interface lists and fills them from the interface rows stored for that device, then selects the
' three "all" radio buttons. The OK button checks any filled guard-band and maximum-power fields,
' using device_cat to pick the power limit, and then shows the notice and closes. It relies on the
' shared Connection, system_device, device_cat and blnisfrunning values.
Imports System.Data.OleDb
Public Class frmpoeconfiguration
    Private Sub fetch_interfacedetails()
        Dim cmd As OleDbCommand
        Dim i As Integer
        Dim rdr As OleDbDataReader
        ' A device name with no match returns 0, so the query below then selects rows where
        ' dev_num is 0.
        i = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from interface_details_temp where dev_num=" & i, Connection)
        rdr = cmd.ExecuteReader
        While rdr.Read = True
            ' The first column of each row goes into all three lists, so every setting offers the
            ' same interfaces.
            cbopoeintdisable.Items.Add(rdr(0))
            cbopoemaxpower.Items.Add(rdr(0))
            cbopoeportpriority.Items.Add(rdr(0))
        End While
        rdr.Close()
    End Sub
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim command1 As OleDbCommand
        Dim devresultset As OleDbDataReader
        Dim retval As Integer
        command1 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name = ? ", Connection)
        command1.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        devresultset = command1.ExecuteReader
        With devresultset
            ' Only the first matching row is read; with no rows, retval keeps its default of 0.
            If .HasRows = True Then
                devresultset.Read()
                retval = devresultset(0)
            End If
        End With
        devresultset.Close()
        Return retval
    End Function

    ''' <summary>
    ''' Marking each keypress handled drops typed text, so these combo boxes can only be set by
    ''' picking a list item.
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

    Private Sub frmpoeconfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = e.Cancel
        Dim CloseReason As System.Windows.Forms.CloseReason
        CloseReason = e.CloseReason
        Select Case CloseReason
            Case System.Windows.Forms.CloseReason.UserClosing
                ' Only a user-initiated close clears blnisfrunning; other close reasons leave it
                ' unchanged.
                blnisfrunning = False
                Cancel = False
        End Select
    End Sub
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        ' OK applies no settings; it checks the filled fields, then shows the notice.
        If txtguardband.Text <> "" AndAlso guardband_check(txtguardband.Text) = False Then
            MsgBox("Enter valid guard band (value must be between 0-19")
            Exit Sub
        End If
        ' An empty field skips its check, so OK with both fields blank goes straight to the
        ' notice.
        If txtmaxpower.Text <> "" AndAlso maxpowerwatt_checking(txtmaxpower.Text) = False Then
            MsgBox("Invalid Maximum-Power(value must be 0.0-18.6 for EX3200-24T,EX3200-24P and" & vbCrLf & "0.0-30.0 for EX2200-24T-4G,EX2200-24P-4G")
            Exit Sub
        End If
        MsgBox("You must have full version to run this feature")
        Me.Close()
    End Sub

    Private Function maxpowerwatt_checking(ByVal strmaxpower As String) As Boolean

        Dim retval As Boolean = False


        ' The model decides the limit. For example, "20" passes on an EX2200 model but fails on an
        ' EX3200 model. Any other device_cat leaves retval False, so every non-empty value is
        ' rejected.
        If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then

            If strmaxpower >= 0 And strmaxpower <= 18.6 Then retval = True
        ElseIf device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then

            If strmaxpower >= 0 And strmaxpower <= 30.0 Then retval = True

        End If

        Return retval

    End Function

    Private Function guardband_check(ByVal strguardband As String) As Boolean
        Dim retval As Boolean = False

        ' Reads the text box rather than the argument; from butok_Click both hold the same text.
        ' "12" passes the range test, while "20" fails it.
        If number_check(txtguardband.Text) = True Then

            If txtguardband.Text >= 0 And txtguardband.Text <= 19 Then retval = True

        End If

        Return retval

    End Function


    Private Sub frmpoeconfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbopoeintdisable.Items.Clear()
        cbopoemaxpower.Items.Clear()
        cbopoeportpriority.Items.Clear()
        ' The lists are cleared first, so reloading the form does not duplicate the interface
        ' entries.
        fetch_interfacedetails()
        ' Each setting starts out applying to all interfaces.
        rdopoeintall.Checked = True
        rdopoemaxpowerall.Checked = True
        rdopoepriorityall.Checked = True
    End Sub
End Class
