''' <summary>
''' Asked by frmlabs on a left click on a lab, with lab_name set: View Lab only closes it (frmlabs
''' then moves the manual to the lab); Load Lab first loads the lab into its simulator through
''' frmlabs' own Load Lab.
''' </summary>
Public Class frmviewandloadlab
    Private Sub frmviewandloadlab_Load(sender As Object, e As EventArgs) Handles Me.Load
        lbllabname.Text = lab_name
    End Sub

    Private Sub butloadlab_Click(sender As Object, e As EventArgs) Handles butloadlab.Click
        Me.DialogResult = DialogResult.OK
        For Each objf As Form In Application.OpenForms
            If TypeOf objf Is frmlabs Then
                CType(objf, frmlabs).mnuloadlab_Click(sender, e)
                Exit For
            End If
        Next
    End Sub
End Class
