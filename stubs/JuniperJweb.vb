' Stand-in for the GUI network simulator (JuniperGNCDemo.JuniperJweb), a separate program that is
' not rebuilt here: it takes the two database folders the main window hands it and shows them in
' a plain window in place of that program. The main window's marker labs\junipernetsimgui.txt
' (under the folder it was handed) says that program runs, so the window removes it when it closes.
Imports System.Windows.Forms

Namespace Global.JuniperGNCDemo.JuniperJweb

    Public Class clsjuniperjweb
        Public Property getdatabase_path As String
        Public Property getdatabase_path1 As String

        Public Sub callingmainform()
            Dim frm As New Form With {.Text = "GUI network simulator stand-in", .Width = 480, .Height = 160}
            frm.Controls.Add(New Label With {.Dock = DockStyle.Fill, .Text = "Database folder: " & getdatabase_path & vbNewLine & "Data folder: " & getdatabase_path1})
            AddHandler frm.FormClosed, Sub() IO.File.Delete(IO.Path.Combine(getdatabase_path, "labs", "junipernetsimgui.txt"))
            frm.Show()
        End Sub
    End Class
End Namespace
