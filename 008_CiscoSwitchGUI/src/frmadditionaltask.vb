'Purpose             :   Router/Switch Options: opens the device properties (hostname and banner).

Public Class frmadditionaltask

    Private Sub butdevproperties_Click(sender As Object, e As EventArgs) Handles butdevproperties.Click
        ' While blnbutendis is True this form stays open and its buttons stay disabled.
        blnbutendis = True
        butdevproperties.Enabled = False
        butclose.Enabled = False
        Dim frmdev As New frmdevproperties
        frmdev.Show()
    End Sub

    Private Sub frmadditionaltask_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If blnbutendis = False Then
            butdevproperties.Enabled = True
            butclose.Enabled = True
        End If
    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    Private Sub frmadditionaltask_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                If blnbutendis = False Then
                    blnisfrunning = False
                Else
                    e.Cancel = True
                End If
        End Select
    End Sub
End Class
