''' <summary>
''' The flash card of question gintqid: its explanation (Questions.Expln), shown modally.
''' </summary>
Public Class frmhtmlflashcard

    Private Sub frmhtmlflashcard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cmdexpln As New OleDb.OleDbCommand("SELECT Expln FROM Questions where QId = ?", con)
        cmdexpln.Parameters.AddWithValue("?", gintqid)
        Dim drexpln As OleDb.OleDbDataReader = cmdexpln.ExecuteReader
        If drexpln.Read Then txtexpln.Text = drexpln("Expln")
        drexpln.Close()
        txtexpln.Font = New Font("Microsoft Sans Serif", gintfontsize, FontStyle.Regular)
    End Sub
End Class
