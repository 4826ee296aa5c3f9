'Purpose             :   Shows the basic facts of the selected switch as "show version" gives them.

Public Class frmswitchfundamentals

    Private Sub frmswitchfundamentals_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        prompt = "#"
        query_rec = "show version"
        multicmdlevelcheck2()
        txtfundamentals.Text = buffer1
    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    Private Sub frmswitchfundamentals_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub
End Class
