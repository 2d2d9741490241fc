Imports Dorribex

Public Class MainWindowTests

    <Fact>
    Public Sub ProgramStartOpensDatabaseAndMainWindow()
        File.Copy(Path.Combine(AppDir, "junos_cmds.pristine"), Path.Combine(AppDir, "junos_cmds.mdb"), True)
        Dim app As New Dorribex.My.MyApplication
        Dim shown As Boolean = False
        Dim conopen As Boolean = False
        Dim main As Form = Nothing
        Dim idle As EventHandler = Sub(s, e)
                                       main = Application.OpenForms.OfType(Of frmnetsimmain)().FirstOrDefault()
                                       If main IsNot Nothing AndAlso main.Visible AndAlso Not shown Then
                                           shown = True
                                           conopen = modsim.con.State = Data.ConnectionState.Open
                                           main.Close()
                                       End If
                                   End Sub
        AddHandler Application.Idle, idle
        Try
            app.Run(New String() {})
        Finally
            RemoveHandler Application.Idle, idle
        End Try
        Assert.True(shown)
        Assert.True(conopen)
    End Sub
End Class
