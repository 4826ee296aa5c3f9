''' <summary>
''' Shows the host name of the current device, read from a configuration file, and lets the user
''' open the edit form. The shared flag blnbutendis ties the two forms together. The Edit button
''' sets it, which keeps that button disabled on reactivation and cancels user-initiated closes.
''' While it is False, the form can close and clear the shared running flag. Details are reloaded on
''' every load and activation so that changes made elsewhere show up.
''' </summary>
Public Class frmsystemidentityinfo

    Private Sub butedit_Click(sender As Object, e As EventArgs) Handles butedit.Click
        blnbutendis = True
        butedit.Enabled = False
        Dim admin As New frmeditsystemidentity
        admin.Show()
        Me.Close()
    End Sub

    Private Sub frmsystemidentityinfo_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Call fetch_systemidentity_details()
        If blnbutendis = False Then
            butedit.Enabled = True
        End If
    End Sub

    Private Sub frmsystemidentityinfo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim e1 As Boolean = e.Cancel
        Dim enclosereason As CloseReason = e.CloseReason
        If enclosereason = CloseReason.UserClosing Then
            If blnbutendis = False Then
                blnisfrunning = False
                e1 = False
            Else
                e1 = True
                e.Cancel = e1
            End If
        End If
    End Sub

    Private Sub frmsystemidentityinfo_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call fetch_systemidentity_details()
    End Sub

    Private Sub fetch_systemidentity_details()
        Dim infile As Integer = FreeFile()
        Dim str3 As String
        Dim strfilename As String = App_path() & "\jconfig_pmt.jcf"
        FileOpen(infile, strfilename, OpenMode.Input)
        Do Until EOF(infile)
            str3 = LineInput(infile)
            ' The Begin line is compared untrimmed, while lines inside the block are trimmed
            ' before matching. The outer loop keeps reading after End, so a later block for the
            ' same device is read too, and its host name wins.
            If str3 = "Begin " & system_device Then
                Do Until EOF(infile)
                    str3 = LineInput(infile)
                    str3 = Trim(str3)
                    If str3 = "End" Then
                        Exit Do
                    End If
                    If InStr(str3, "backup-router") = 1 Then
                    ElseIf InStr(str3, "hostname ") = 1 Then
                        Call proctofetch_hostname(str3)
                    ElseIf InStr(str3, "domain-name") = 1 Then
                    ElseIf InStr(str3, "name-server") = 1 Then
                    ElseIf InStr(str3, "encrypted-password") = 1 Then
                    End If
                Loop
            End If
        Loop
        FileClose(infile)
    End Sub
    Private Sub proctofetch_hostname(ByVal strnewline As String)
        ' Takes the text after the first "=", so "hostname = sw1" gives "sw1". A hostname line
        ' without "=" has no second part, and indexing it fails.
        Dim strparts As String() = Split(strnewline, "=")
        Dim strhostname As String = Trim(strparts(1))
        lblhostname.Text = strhostname
    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub
End Class
