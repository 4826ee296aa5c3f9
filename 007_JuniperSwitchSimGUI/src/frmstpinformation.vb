' Shows spanning-tree output for the current device by running two simulated commands through the
' shared console routines and copying the console text into two text boxes. Each command is also
' checked against the stored correct answers for this lab and device. A match marks that answer as
' given, and once every answer for the device is marked, the lab result row is set to success. All
' database work uses the shared Connection, which must already be open.
Imports System.Data.OleDb
Public Class frmstpinformation

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    Private Sub frmstpinformation_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim e1 As Boolean = e.Cancel
        Dim enclosereason As CloseReason = e.CloseReason
        ' Only a close started by the user clears the shared running flag; other close reasons
        ' leave it as it was.
        If enclosereason = CloseReason.UserClosing Then
            blnisfrunning = False
            e1 = False
        End If
    End Sub

    Private Sub frmstpinformation_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call procto_commit()

        prompt = ">"
        Dim cmdtyped As String = "show spanning-tree interface"
        condfor_commandtyped(cmdtyped)
        Call checkfor_useranswers(cmdtyped)
        txtstpinfo.Text = consolertftext

        prompt = ">"
        ' Clearing the console text here keeps the first command's output out of the second box.
        consolertftext = ""
        cmdtyped = "show spanning-tree interface detail"
        condfor_commandtyped(cmdtyped)
        Call checkfor_useranswers(cmdtyped)
        txtstpinfo1.Text = consolertftext


        ' Putting the caret at 0 keeps both boxes showing the start of their output.
        txtstpinfo.SelectionStart = 0
        txtstpinfo1.SelectionStart = 0
    End Sub
    Private Sub checkfor_useranswers(ByVal cmdtyped As String)
        ' Reset on each call, so gblnlabsuccess ends True only when this call is the one that
        ' completes the lab.
        gblnlabsuccess = False
        Dim cmd As OleDbCommand = New OleDbCommand("select * from LabDemoGUI_CorAnswers" & _
                                                   " where labind=? and devname=?", Connection)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", system_device)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        While dr.Read
            ' Columns are read by position, with index 1 as the device name and index 3 as the
            ' correct command, so the table's column order must match.
            Dim devname As String = dr(1)
            Dim corans As String = dr(3)
            If devname = system_device Then
                ' The typed command must equal the stored answer exactly, including case and
                ' spacing.
                If cmdtyped = corans Then
                    Dim comm As OleDbCommand = New OleDbCommand("update LabDemoGUI_CorAnswers set userans= true" & _
                                                                " where labind=? and devname=? and corans=?", Connection)
                    comm.Parameters.AddWithValue("@labind", gintlabind)
                    comm.Parameters.AddWithValue("@devname", system_device)
                    comm.Parameters.AddWithValue("@corans", corans)
                    comm.ExecuteNonQuery()
                    If checkfor_corans() = True Then
                        Call update_labanswerstable()
                    End If
                End If
            End If
        End While
        dr.Close()
    End Sub
    Private Function checkfor_corans() As Boolean

        Dim cmd As OleDbCommand = New OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", system_device)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        dr.Read()
        Dim totalcorans As Integer = dr(0)
        dr.Close()
        cmd = New OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=? and userans = yes and devname=?", Connection)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", system_device)
        dr = cmd.ExecuteReader
        dr.Read()
        Dim totaluserans As Integer = dr(0)
        dr.Close()
        ' Example: 4 answer rows for the device with 4 marked gives True, and 4 with 3 marked
        ' gives False.
        If totalcorans = totaluserans Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub update_labanswerstable()

        Dim cmd As OleDbCommand = New OleDbCommand("select labsuccess from Lab_DemoGUIAnswers" & _
                                                   " where labind=? and devname=?", Connection)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        cmd.Parameters.AddWithValue("@devname", system_device)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        Dim Labsuccess As Boolean
        ' With no row, Labsuccess keeps its default False, so the update below still runs and
        ' gblnlabsuccess is still set.
        If dr.HasRows Then
            dr.Read()
            Labsuccess = dr.Item(0)
        End If
        dr.Close()
        ' Only the first completion sets the stored flag and raises gblnlabsuccess, because later
        ' completions find labsuccess already true.
        If Labsuccess = False Then
            gblnlabsuccess = True
            cmd = New OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=? and devname=?", Connection)
            cmd.Parameters.AddWithValue("@labind", gintlabind)
            cmd.Parameters.AddWithValue("@devname", system_device)
            cmd.ExecuteNonQuery()
        End If
    End Sub
End Class
