Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ' Set by a key handler that has dealt with the typed character, so the box does not put it in.
    Private drop_keychar As Boolean

    ''' <summary>
    ''' The console text laid out as the key handlers read txtconsole.Rtf: each line closed by
    ''' \par, then the closing brace. Mono's RichTextBox leaves the last \par out of its Rtf once
    ''' a selection has been replaced.
    ''' </summary>
    Private Function console_rtf() As String
        Return Replace(txtconsole.Text, vbLf, "\par") & "\par}"
    End Function
End Class
