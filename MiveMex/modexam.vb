''' <summary>
''' Globals of the exam windows and their start. con is the shared connection to exam.mdb beside the
''' executable; gintqid is the question shown; gblnExamMode, gblnrevbutclk and gblnResOpen are the
''' exam, review and result modes; gstrfontcolor ("snow" or "black") and gintfontsize are the look.
''' </summary>
Module modexam
    Public con As OleDb.OleDbConnection
    Public gintqid As Integer
    Public gblnExamMode As Boolean
    Public gblnResOpen As Boolean
    Public gblnrevbutclk As Boolean
    Public gstrfontcolor As String = "snow"
    Public gintfontsize As Single = 9.75

    Public Function App_path()
        App_path = My.Application.Info.DirectoryPath
    End Function

    ''' <summary>
    ''' Opens the database and shows the launcher. The message loop runs without a main form, since
    ''' the windows dispose one another and the application ends through Application.Exit.
    ''' </summary>
    Public Sub Main()
        Application.EnableVisualStyles()
        con = New OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\exam.mdb")
        con.Open()
        Dim frmlaunch As New frmexnetsim
        frmlaunch.Show()
        Application.Run()
    End Sub
End Module
