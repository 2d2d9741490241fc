''' <summary>
''' The screen before the launcher, which its Back returns to: Next goes on to the launcher, and
''' closing it ends the application.
''' </summary>
Public Class frmsingleuser

    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        Dim frmlaunch As New frmexnetsim
        frmlaunch.Show()
        Me.Dispose()
    End Sub

    Private Sub frmsingleuser_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Application.Exit()
    End Sub
End Class
