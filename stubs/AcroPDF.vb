' Stand-in for the Acrobat Reader ActiveX viewer (AxAcroPDFLib.AxAcroPDF), a PDF renderer that is
' not rebuilt here: a plain control with the members the program calls. It shows which file it was
' given and which named destination it was last sent to.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Global.AxAcroPDFLib

    Public Class AxAcroPDF
        Inherits Label

        Public ReadOnly Property FileName As String = ""
        Public ReadOnly Property NamedDest As String = ""

        Public Sub New()
            BackColor = Color.White
            TextAlign = ContentAlignment.MiddleCenter
        End Sub

        Public Function LoadFile(ByVal fileName As String) As Boolean
            _FileName = fileName
            _NamedDest = ""
            ShowState()
            Return IO.File.Exists(fileName)
        End Function

        Public Sub gotoFirstPage()
            _NamedDest = ""
            ShowState()
        End Sub

        Public Sub setNamedDest(ByVal nameddest As String)
            _NamedDest = nameddest
            ShowState()
        End Sub

        Private Sub ShowState()
            Text = "PDF viewer stand-in" & vbNewLine & IO.Path.GetFileName(FileName) & vbNewLine & If(NamedDest = "", "first page", "destination: " & NamedDest)
        End Sub
    End Class
End Namespace
