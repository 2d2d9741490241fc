Imports System.Windows.Forms

Public Class frmabout

    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
       Me.Close()
    End Sub

    Private Sub frmabout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strcopyrt As String = Now.Year.ToString

        'WHEN ADDING NEW CODE WE NEED TO UPDATE THE INFO AND VERSION FIELDS BELOW

        Label3.Text = "Copyright " & ChrW(169) & " " & strcopyrt & " CalsaTo.com"
        lblversion.Text = "Version 4.7.0"
        lblexamname.Text = "Cert-Ex™ Juniper Simulator with designer for JNCIA"

        ' Places the caret at the start of the read-only text.
        TextBox1.SelectionStart = 0


    End Sub
End Class
