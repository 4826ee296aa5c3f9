' Displays the device's configuration text when the form loads, and scores the lab when the user
' closes the form. On close, the command "show configuration" is matched against the correct
' answers stored for the current lab and device. A match is marked in LabDemoGUI_CorAnswers, and
' once every answer row for that device is marked, the lab is recorded as passed in
' Lab_DemoGUIAnswers. The three scoring routines run in that order from the close event. They
' share the open Connection and the globals gintlabind, system_device and gblnlabsuccess.
Imports System.Data.oledb
Public Class frmcliviewer
    Private Sub frmcliviewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim blncancel As Boolean = e.Cancel
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' Scoring runs before blnisfrunning is cleared, so closing the viewer is what
                ' counts as having issued the command.
                checkfor_useranswers()
                blnisfrunning = False
                blncancel = False
        End Select
    End Sub

    Private Sub frmcliviewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtcliviewer.Text = ""
        Dim strdump As String = ""
        ' dev_used_ind 1 selects the router dump and 2 the switch dump; any other value leaves the
        ' box empty.
        If dev_used_ind = 1 Then
            strdump = functoret_routershowconfdet()
        ElseIf dev_used_ind = 2 Then
            strdump = functoret_switchshowconfdet()
        End If
        txtcliviewer.Text = strdump
        txtcliviewer.SelectionStart = 0
    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub
    Private Sub checkfor_useranswers()
        Dim dbcmd As OleDbCommand
        Dim dbrdr As OleDbDataReader
        Dim dbcmd1 As OleDbCommand
        Dim strusercmd As String
        Dim strdevname As String
        Dim strcoranswer As String
        strusercmd = "show configuration"
        ' Reset on every close, so the flag is True afterwards only if this close completed the
        ' lab.
        gblnlabsuccess = False
        dbcmd = New OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        dbcmd.Parameters.AddWithValue("@labind", gintlabind)
        dbcmd.Parameters.AddWithValue("@devname", system_device)
        dbrdr = dbcmd.ExecuteReader
        Do While dbrdr.Read
            strdevname = dbrdr.Item(1)
            ' Read by position: column 1 holds the device name and column 3 the expected command
            ' text.
            strcoranswer = CStr(dbrdr.Item(3))
            If strdevname = system_device Then
                ' The comparison ignores case, so a stored answer of "SHOW CONFIGURATION" also
                ' matches.
                If UCase(strusercmd) = UCase(strcoranswer) Then
                    dbcmd1 = New OleDbCommand("update LabDemoGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", Connection)
                    dbcmd1.Parameters.AddWithValue("@labind", gintlabind)
                    dbcmd1.Parameters.AddWithValue("@devname", system_device)
                    dbcmd1.Parameters.AddWithValue("@corans", strcoranswer)
                    dbcmd1.ExecuteNonQuery()
                    ' The counts are taken after the mark is written, so the row just set is
                    ' included; for example, three answer rows with two already marked become 3 of
                    ' 3 and complete the lab.
                    If checkfor_corans() Then
                        update_labanswerstable()
                    End If

                End If

            End If
        Loop

        dbrdr.Close()
    End Sub
    Private Function checkfor_corans() As Boolean
        Dim dbcmd As OleDbCommand
        Dim dbrdr As OleDbDataReader
        Dim int_corans As Integer
        Dim int_userans As Integer


        ' Counts all answer rows for this lab and device, then the marked ones; the lab is
        ' complete when the two counts are equal.
        dbcmd = New OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        dbcmd.Parameters.AddWithValue("@labind", gintlabind)
        dbcmd.Parameters.AddWithValue("@devname", system_device)
        dbrdr = dbcmd.ExecuteReader
        dbrdr.Read()
        int_corans = dbrdr.Item(0)
        dbrdr.Close()
        '******
        dbcmd = New OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=? and userans = yes and devname=?", Connection)
        dbcmd.Parameters.AddWithValue("@labind", gintlabind)
        dbcmd.Parameters.AddWithValue("@devname", system_device)
        dbrdr = dbcmd.ExecuteReader
        dbrdr.Read()
        int_userans = dbrdr.Item(0)
        dbrdr.Close()
        If int_corans = int_userans Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    Private Sub update_labanswerstable()
        Dim dbcmd As OleDbCommand
        Dim dbrdr As OleDbDataReader
        Dim bitlabsuccess As Boolean

        dbcmd = New OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=? and devname=?", Connection)
        dbcmd.Parameters.AddWithValue("@labind", gintlabind)
        dbcmd.Parameters.AddWithValue("@devname", system_device)
        dbrdr = dbcmd.ExecuteReader
        ' If no row is found, bitlabsuccess keeps its default False, so the update below still
        ' runs, matching no row, and gblnlabsuccess is still set.
        If dbrdr.HasRows Then
            dbrdr.Read() '** there is only one record here
            bitlabsuccess = dbrdr.Item(0)

        End If
        dbrdr.Close()
        ' Only a first completion sets gblnlabsuccess; a lab already marked passed leaves it False
        ' from the reset in checkfor_useranswers.
        If bitlabsuccess = False Then
            gblnlabsuccess = True
            dbcmd = New OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=? and devname=?", Connection)
            dbcmd.Parameters.AddWithValue("@labind", gintlabind)
            dbcmd.Parameters.AddWithValue("@devname", system_device)
            dbcmd.ExecuteNonQuery()
        End If

    End Sub
End Class
