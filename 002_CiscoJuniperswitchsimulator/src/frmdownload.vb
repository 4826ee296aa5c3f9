Imports System.IO
Imports System.Net
''' <summary>
''' Downloads url into the program folder, used modally through its default instance by the
''' update check. On success DownloadedFileLink names the saved file; Cancel, closing the box or a
''' failed download sets DwCancel instead.
''' </summary>
Public Class frmdownload
    Public url As String
    Public DwCancel As Boolean
    Private WithEvents wclient As WebClient
    Private strsavedfile As String

    ''' <summary>
    ''' The default instance is only hidden when it closes, so each showing starts a new download.
    ''' </summary>
    Private Sub frmdownload_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            DwCancel = False
            ProgressBar1.Value = 0
            strsavedfile = App_path() & "\" & Path.GetFileName(New Uri(url).LocalPath)
            wclient = New WebClient
            wclient.DownloadFileAsync(New Uri(url), strsavedfile)
        End If
    End Sub

    Private Sub wclient_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles wclient.DownloadProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
    End Sub

    Private Sub wclient_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles wclient.DownloadFileCompleted
        If e.Cancelled Then
            DwCancel = True
        ElseIf e.Error IsNot Nothing Then
            MsgBox(e.Error.Message)
            DwCancel = True
        Else
            DownloadedFileLink = strsavedfile
        End If
        wclient.Dispose()
        If Me.Visible Then Me.Close()
    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmdownload_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If wclient.IsBusy Then
            DwCancel = True
            wclient.CancelAsync()
        End If
    End Sub
End Class
