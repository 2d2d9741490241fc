' Shows a picture loaded from a file under the application directory together with its notes, and
' the form closes on a double-click. While the pointer is over the picture or its panel, Ctrl with
' keypad plus or minus replaces the displayed image with a 2x or 1x rescaled copy of the original.
' The hover flag set by the mouse handlers gates these zoom keys. The original and the current
' zoomed copy are kept in fields so each can be disposed when it is replaced or when the form goes
' away.
Imports System.IO.File
Imports System.IO.Stream
Imports System.IO.FileStream
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows
Public Class frmimageresize
    Private strtemptext As String
    Private strtemptext1 As String
    Private imgOriginal As Image
    Private imgZoomed As Image
    Private mousePB As Boolean
    Public Sub New(ByVal strtmptext As String, ByVal strtmptext1 As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


        strtemptext = strtmptext
        strtemptext1 = strtmptext1
    End Sub

    ''' <summary>
    ''' Each dimension is multiplied by the factor in size, so a 300x200 image with Size(2, 2)
    ''' yields a new 600x400 bitmap; the caller owns the result.
    ''' </summary>
    Private Function PictureBoxZoom(ByVal img As Image, ByVal size As Size) As Image
        Dim bm As New Bitmap(Convert.ToInt32(img.Width * size.Width), Convert.ToInt32(img.Height * size.Height))
        Using gr As Graphics = Graphics.FromImage(bm)
            gr.InterpolationMode = InterpolationMode.HighQualityBicubic
            gr.DrawImage(img, 0, 0, bm.Width, bm.Height)
        End Using
        Return bm
    End Function
    ''' <summary>
    ''' The new image is assigned before the old zoomed copy is disposed, so the picture box never
    ''' holds a disposed image; imgOriginal is never stored in imgZoomed, so it survives.
    ''' </summary>
    Private Sub ShowZoomed(ByVal zoomed As Image)
        picBox.Image = zoomed
        If imgZoomed IsNot Nothing Then imgZoomed.Dispose()
        imgZoomed = zoomed
    End Sub
    Private Sub frmimageresize_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Scaling always starts from imgOriginal, so pressing Ctrl+plus twice stays at 2x rather
        ' than reaching 4x.
        If mousePB = True And e.KeyCode = Keys.Add And e.Modifiers = Keys.Control Then
            picBox.BackgroundImageLayout = ImageLayout.Stretch
            ShowZoomed(PictureBoxZoom(imgOriginal, New Size(2, 2)))
        ElseIf mousePB = True And e.KeyCode = Keys.Subtract And e.Modifiers = Keys.Control Then
            picBox.SizeMode = PictureBoxSizeMode.AutoSize
            picBox.BackgroundImageLayout = ImageLayout.None
            ShowZoomed(PictureBoxZoom(imgOriginal, New Size(1, 1)))
        End If
    End Sub

    Private Sub frmimageresize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The file's bytes are read in full first, so the image decodes from memory and the file
        ' itself is not held open while the image lives.
        imgOriginal = Image.FromStream(New IO.MemoryStream(ReadAllBytes(My.Application.Info.DirectoryPath + "\" + strtemptext)))
        picBox.Image = imgOriginal
        mousePB = False
        ' KeyPreview lets the form's KeyDown handler see keys even when a child control has focus.
        KeyPreview = True
        txtdescription.Text = "Notes : " + strtemptext1


    End Sub

    Private Sub picBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBox.DoubleClick
        Close()
    End Sub

    Private Sub picBox_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBox.MouseEnter
        mousePB = True
    End Sub

    Private Sub picBox_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBox.MouseLeave
        mousePB = False
    End Sub

    Private Sub Panel1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.MouseEnter
        mousePB = True
    End Sub

    Private Sub Panel1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.MouseLeave
        ' Moving onto the label, the picture or a scroll bar inside the panel also leaves it.
        If Not Panel1.Parent.RectangleToScreen(Panel1.Bounds).Contains(MousePosition) Then mousePB = False
    End Sub

    Private Sub frmimageresize_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The picture box has let go of its image by now, so the zoomed copy is kept in a field.
        If imgZoomed IsNot Nothing Then imgZoomed.Dispose()
        If imgOriginal IsNot Nothing Then imgOriginal.Dispose()
    End Sub
End Class
