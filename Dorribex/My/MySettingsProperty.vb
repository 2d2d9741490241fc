Namespace My
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeyword("My.Settings")> _
        Friend ReadOnly Property Settings() As MySettings
            Get
                ' Returns the shared default settings instance rather than a new settings object.
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
