''' <summary>
''' Loads and shows the exhibit image for the current question. On load, fetch_image reads the row
''' for gintqid through the shared connection con and sets TempImage1 to the image file's full path.
''' The image is then read into picexhibit, and CenterPicture places the box inside Panel1 using the
''' box's resulting size. The time label is hidden when either global flag is set.
''' </summary>
Public Class frmexhibit
    Dim TempImage As Image
    Dim TempImage1 As String = ""
    Dim picWidth As Integer = 0
    Dim picHeight As Integer = 0

    Public Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click
        Me.Close()
        Me.Dispose(False)
    End Sub
    Private Sub getconn()
    End Sub
    Private Sub frmexhibit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        getconn()
        fetch_image()
        ' With SizeMode AutoSize the picture box takes the loaded image's size, so the width and
        ' height read next are the image's own.
        ' Read through a stream: Mono's image loader does not take the "\" in the path.
        picexhibit.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(TempImage1)))
        picWidth = picexhibit.Width
        picHeight = picexhibit.Height
        CenterPicture(Panel1, picexhibit, picWidth, picHeight)
        If gblnrevbutclk = True Or gblnResOpen = True Then
            lbltime.Visible = False
        End If
    End Sub
    Private Sub CenterPicture(ByVal ctrl1 As Control, ByVal ctrl2 As Control, _
     ByVal wt As Integer, ByVal ht As Integer)
        ' Move a top so it's vertically centered.
        ctrl2.Width = wt
        ctrl2.Height = ht
        If ctrl2.Height > ctrl1.Height Then
            ' Integer division is not used here, so the Double result is rounded on assignment: a
            ' 500-wide panel and a 301-wide picture give 99.5, which becomes 100.
            ctrl2.Left = (ctrl1.Width - ctrl2.Width) / 2
            ' A picture taller than the panel is shifted down 100: a panel height of 400 and a
            ' picture height of 600 give -100 + 100, so the top is 0.
            ctrl2.Top = (ctrl1.Height - ctrl2.Height) / 2 + 100
        Else
            ctrl2.Left = (ctrl1.Width - ctrl2.Width) / 2
            ctrl2.Top = (ctrl1.Height - ctrl2.Height) / 2
        End If
    End Sub

    Private Sub fetch_image()
        lblqid.Text = gintqid
        ' OleDb matches "?" placeholders by order, not by name, and ExecuteReader needs con
        ' already open.
        Dim cmd As New OleDb.OleDbCommand("SELECT ExhibitPath FROM Questions where QId  = ?", con)
        cmd.Parameters.AddWithValue("?", gintqid)
        Dim dr As OleDb.OleDbDataReader
        dr = cmd.ExecuteReader
        ' Only the first matching row is read; with no row, TempImage1 keeps its previous value.
        If dr.HasRows Then
            dr.Read()
            TempImage1 = My.Application.Info.DirectoryPath & "\" & dr.Item("ExhibitPath")
        End If
        dr.Close()
    End Sub

    Private Sub resize_pic()
        Dim w1 As Integer, g1 As Single
        Dim h1 As Integer
        Dim img1 As Integer
        Dim img2 As Integer
        picexhibit.SizeMode = PictureBoxSizeMode.Normal
        h1 = picexhibit.Height
        w1 = picexhibit.Width
        fetch_image()
        img1 = TempImage.Height
        img2 = TempImage.Width
        g1 = 1
        g1 = 1
        If img1 > h1 Then
            g1 = (h1 / img1) 'get ratio
        End If
        If img2 * g1 > w1 Then
            g1 = (w1 / img2) 'get ratio
        End If

        picexhibit.Image = TempImage
    End Sub

End Class
