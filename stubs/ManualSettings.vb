' Stand-in for the external DllManualSettings library, whose code is not part of this program:
' the one class and member the main window calls at start. It changes nothing.
Namespace Global.DllManualSettings

    Public Class ClsSettings
        Public Sub ChangeSettings()
        End Sub
    End Class
End Namespace
