Imports System.IO
Imports System.Net

''' <summary>
''' Update download dialog: downloads url into the temp folder while showing its progress. When it
''' closes, DownloadedFileLink holds the downloaded file, or DwCancel is True if the user cancelled
''' or the download failed.
''' </summary>
Public Class frmdownload
    Public url As String
    Public DwCancel As Boolean
    Dim WithEvents wclient As WebClient

    Private Sub frmdownload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DwCancel = False
        DownloadedFileLink = Path.Combine(Path.GetTempPath(), Path.GetFileName(New Uri(url).LocalPath))
        lblurl.Text = url
        wclient = New WebClient
        wclient.DownloadFileAsync(New Uri(url), DownloadedFileLink)
    End Sub

    Private Sub wclient_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles wclient.DownloadProgressChanged
        pbdownload.Value = e.ProgressPercentage
    End Sub

    Private Sub wclient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles wclient.DownloadFileCompleted
        If e.Error IsNot Nothing And Not e.Cancelled Then MsgBox(e.Error.Message)
        DwCancel = e.Cancelled Or e.Error IsNot Nothing
        wclient.Dispose()
        Me.Close()
    End Sub

    Private Sub cmdcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcancel.Click
        wclient.CancelAsync()
    End Sub
End Class
