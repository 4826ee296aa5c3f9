' The GUI simulator's own piece of frmconsole: the network diagram and the end of the session.
Partial Public Class frmconsole

    Private Sub cmdnetwdgm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnetwdgm.Click
        Dim frmdgm As New frmnetworkdgm
        frmdgm.ShowDialog()
        gblnnetdgmclose = False
        txtconsole.Focus()
    End Sub

    ''' <summary>
    ''' Closing the console gives the main window's task tree and configure button back.
    ''' </summary>
    Private Sub frmconsole_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        gblnconsole = False
        For Each frm As Form In Application.OpenForms
            If TypeOf frm Is CiscoSwitchSimForm Then
                CType(frm, CiscoSwitchSimForm).butconfigure.Enabled = True
                CType(frm, CiscoSwitchSimForm).trdevconf.Enabled = True
            End If
        Next
    End Sub
End Class
