Imports System.Data.OleDb

' The console simulator's own piece of frmconsole: the network diagram, the lab check and the
' end of the session (the GUI simulator builds frmconsole with a piece of its own instead).
Partial Public Class frmconsole

    Private Sub cmdnetwdgm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnetwdgm.Click
        Dim frmdgm As New NetworkDiagramForm
        frmdgm.ShowDialog()
        ' False: a device was chosen, and the console starts again on it.
        If gblnnetdgmclose = False Then
            proctostart_console()
        Else
            gblnnetdgmclose = False
            txtconsole.Focus()
        End If
    End Sub

    ' Marks the lab's console answers found in the typed configuration (strconsoleres1 lines are
    ' deviceused & prompt & ifacetype & "#" & command; a row holds devname, prompt and command),
    ' and a device's answer once all its commands are typed.
    Private Sub proctocheck_consolelab()
        Dim rsans As OleDbDataReader
        Dim strlines() As String
        Dim strans As String
        Dim i As Integer
        Dim intsteps, inttotal As Integer
        lbllabsteps.Text = ""
        If gintlabind = 0 Then Exit Sub
        strlines = Split(strconsoleres1, vbCrLf)
        Dim cmdans As New OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind & " and userans=no", Connection)
        rsans = cmdans.ExecuteReader()
        While rsans.Read()
            strans = rsans(2) & rsans(3) & rsans(1)
            For i = 0 To UBound(strlines)
                If StrComp(Trim(strlines(i)), strans, CompareMethod.Text) = 0 Then
                    Dim cmdupd As New OleDbCommand("update LabDemoConsole_Answers set userans=yes where labind=" & gintlabind & " and devname=? and command=? and prompt=?", Connection)
                    cmdupd.Parameters.AddWithValue("@devname", rsans(2))
                    cmdupd.Parameters.AddWithValue("@command", rsans(1))
                    cmdupd.Parameters.AddWithValue("@prompt", rsans(3))
                    cmdupd.ExecuteNonQuery()
                    Exit For
                End If
            Next
        End While
        rsans.Close()
        Dim cmdsuc As New OleDbCommand("update Lab_DemoAnswers set labsuccess=yes where labind=" & gintlabind & " and devname not in(select devname from LabDemoConsole_Answers where labind=" & gintlabind & " and userans=no)", Connection)
        cmdsuc.ExecuteNonQuery()
        Dim cmdcnt As New OleDbCommand("select count(*) from LabDemoConsole_Answers where labind=" & gintlabind & " and userans=yes", Connection)
        rsans = cmdcnt.ExecuteReader()
        rsans.Read()
        intsteps = rsans(0)
        rsans.Close()
        cmdcnt = New OleDbCommand("select count(*) from LabDemoConsole_Answers where labind=" & gintlabind, Connection)
        rsans = cmdcnt.ExecuteReader()
        rsans.Read()
        inttotal = rsans(0)
        rsans.Close()
        lbllabsteps.Text = lab_name & ": " & intsteps & "/" & inttotal & " steps"
        If intsteps = inttotal And inttotal > 0 Then lbllabsteps.Text = lab_name & ": lab completed"
    End Sub

    Private Sub frmconsole_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The marker tells the main window that this simulator is open.
        If IO.File.Exists(gstrpath & "\labs\cisco_switchsim.txt") Then
            IO.File.Delete(gstrpath & "\labs\cisco_switchsim.txt")
        End If
        save_labcompleted()
        gintlabind = 0
        gintprevlabind = 0
        gintlabcomplete = 0
        intlabattemptedcnt = 0
        gblnlabsuccess = False
        frm_load_labs = False
        strconsoleres1 = ""
        Connection.Close()
    End Sub

End Class
