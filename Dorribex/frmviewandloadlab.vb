''' <summary>
''' Opened modally by a left click on a lab in frmlabs, which jumps the manual to the lab once this
''' closes. "View Lab" only closes; "Load Lab" first loads the lab as the popup's "Load Lab" does.
''' </summary>
Public Class frmviewandloadlab

    Private Sub frmviewandloadlab_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        lbllabname.Text = lab_name

    End Sub

    Private Sub butviewlab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butviewlab.Click

        Me.Close()

    End Sub

    Private Sub butloadlab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butloadlab.Click

        Dim objlabs As frmlabs = Application.OpenForms.OfType(Of frmlabs)().First()

        objlabs.mnuloadlab.Enabled = True
        objlabs.mnuloadlab.PerformClick()
        Me.Close()

    End Sub

End Class
