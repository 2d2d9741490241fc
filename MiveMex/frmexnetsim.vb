Public Class frmexnetsim

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        Dim frmsingle As New frmsingleuser
        frmsingle.Show()
        Me.Dispose()
    End Sub

    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click

        If rdonetsim.Checked = True Then

            Dim task As New Process
            ' The simulator is looked up in the application's own folder and gets one fixed
            ' argument. (Path.Combine: under Mono the program's .config is not found by a "\" path.)
            Dim process1 As New ProcessStartInfo(IO.Path.Combine(My.Application.Info.DirectoryPath, "Juniper-Demo.exe"), "jncia")
            Me.Hide()
            ' Mono takes the window off the screen only from the message loop, which the wait
            ' below holds up.
            Application.DoEvents()
            task.StartInfo = process1
            task.Start()
            ' This blocks the UI thread until the simulator exits, and this form stays hidden
            ' meanwhile.
            task.WaitForExit()
            Me.Show()
        ElseIf rdoexsim.Checked = True Then
            Dim fmod As New frmmode
            fmod.rdoprevreport.Visible = True
            fmod.Show()
            Me.Dispose()
        End If
    End Sub

    Private Sub butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butexit.Click
        Me.Close()
    End Sub

    Private Sub frmexnetsim_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormClosed
        ' Closing this screen, including through Exit, ends the whole application. (On FormClosed:
        ' Mono's Application.Exit raises FormClosing again, without end.)
        Application.Exit()
    End Sub
End Class
