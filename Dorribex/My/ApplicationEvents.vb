Namespace My

    ' Startup: opens the shared database connection con before the main window uses it.
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            modsim.procto_accdatabase()
        End Sub
    End Class
End Namespace
