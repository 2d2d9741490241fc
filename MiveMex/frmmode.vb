''' <summary>
''' The exam mode chooser: practice, exam, review or (when the launcher shows it) the previous
''' report, and the question to open. Closing it ends the application, as closing the launcher does.
''' </summary>
Public Class frmmode

    Private Sub frmmode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cmdqid As New OleDb.OleDbCommand("select Qid from QuestIds order by Qid", con)
        Dim drqid As OleDb.OleDbDataReader = cmdqid.ExecuteReader
        While drqid.Read
            cboqid.Items.Add(drqid(0))
        End While
        drqid.Close()
        If cboqid.Items.Count > 0 Then cboqid.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Sets the mode flags and opens the question in the window of its kind: a simlet when Simlet_Mqus
    ''' holds the id, a router simulation when Simulator_Confpath does, else its exhibit.
    ''' </summary>
    Private Sub butopen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butopen.Click
        Dim frmques As Form
        gintqid = cboqid.Text
        gblnExamMode = rdoexam.Checked
        gblnrevbutclk = rdoreview.Checked
        gblnResOpen = rdoprevreport.Checked
        If functocheck_qidin("Simlet_Mqus") Then
            frmques = New frmsimlet
        ElseIf functocheck_qidin("Simulator_Confpath") Then
            frmques = New frmsimulator
        Else
            frmques = New frmexhibit
        End If
        frmques.ShowDialog()
        frmques.Dispose()
    End Sub

    Private Function functocheck_qidin(ByVal strtable As String) As Boolean
        Dim cmdqid As New OleDb.OleDbCommand("select Qid from " & strtable & " where Qid=?", con)
        cmdqid.Parameters.AddWithValue("?", gintqid)
        Dim drqid As OleDb.OleDbDataReader = cmdqid.ExecuteReader
        functocheck_qidin = drqid.HasRows
        drqid.Close()
    End Function

    Private Sub frmmode_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Application.Exit()
    End Sub
End Class
