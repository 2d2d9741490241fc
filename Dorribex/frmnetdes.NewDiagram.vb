' Handlers for a network-design form: starting a new diagram, saving the drawing as an image,
' prompting for a missing lab title or description, clearing placeholder text, and scrolling,
' resizing or collapsing the layout. Most view changes set booldoinvoke to False and then
' invalidate and refresh picnetwork, so that flag is always set before each repaint these handlers
' trigger. mnunew_Click resets the shared counters (dv, ln, s, p, r, rec), arrays and flags, and
' restores the placeholder texts that the other handlers compare against.
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class frmnetdes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Derives the image path by replacing only the last extension with "jpg", e.g.
    ''' "C:\labs\net.v1.xml" gives path "C:\labs\", parts {"net","v1","xml"}, name "net.v1." and
    ''' "C:\labs\net.v1.jpg"; a name with no dot, such as "net", gives "net.jpg", because the loop
    ''' from 1 to -1 does not run.
    ''' </summary>
    Private Sub savethenetdgm(ByVal flname As String)
        Dim intt, intpos As Integer
        Dim strpath, strpathname, strname, strext As String
        Dim strnames() As String
        intpos = InStrRev(flname, "\")
        strpath = Strings.Left(flname, intpos)
        strpathname = Strings.Right(flname, Len(flname) - intpos)
        strnames = Split(strpathname, ".")
        strname = strnames(0)
        For intt = 1 To UBound(strnames) - 1
            strname = strname & "." & strnames(intt)
        Next intt
        strname = strname & "."
        strext = "jpg"
        flname = strpath & strname & strext
        booldoinvoke = False
        picnetwork.Invalidate()
        ' The border is turned off before the capture and is not restored here.
        picnetwork.BorderStyle = BorderStyle.None
        Dim b As New Bitmap(picnetwork.Width, picnetwork.Height)
        ' The control is captured into a bitmap of the same size and becomes its Image, so the
        ' drawing can be written out as a file.
        picnetwork.DrawToBitmap(b, picnetwork.ClientRectangle)
        picnetwork.Image = b
        ' Written through a stream (under Mono the file name given to GDI+ keeps its backslashes),
        ' as PNG data, which is what Save(name) writes for a bitmap drawn in memory.
        Using fsjpg As New IO.FileStream(flname, IO.FileMode.Create)
            picnetwork.Image.Save(fsjpg, Imaging.ImageFormat.Png)
        End Using
        picnetwork.Refresh()
    End Sub
    ''' <summary>
    ''' Returns True unless the user answers Yes to entering either text; a blank field or one still
    ''' holding its placeholder counts as missing.
    ''' </summary>
    Private Function procto_savelabtitandlabdes() As Boolean
        procto_savelabtitandlabdes = True
        Dim intres As Integer
        If txtnetlabel.Text = "Enter the Lab Title here" Or txtnetlabel.Text = "" Then
            intres = MessageBox.Show("Do you want to enter the lab title?", "Lab Title", MessageBoxButtons.YesNo)
            If intres = vbYes Then
                txtnetlabel.Text = ""
                txtnetlabel.Focus()
                procto_savelabtitandlabdes = False
                ' Answering Yes for the title skips the description check, so only one field gets
                ' focus per call.
                GoTo a
            End If
        End If
        If txtnetdes.Text = "Please enter the description of the lab here" Or txtnetdes.Text = "" Then
            intres = MessageBox.Show("Do you want to enter the lab description?", "Lab Description", MessageBoxButtons.YesNo)

            If intres = vbYes Then
                txtnetdes.Text = ""
                txtnetdes.Focus()
                procto_savelabtitandlabdes = False
            Else

            End If
        Else

        End If
a:
    End Function
    Private Sub mnunew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnunew.Click
        Dim intanswer As Integer
        ' The prompt appears only for an edited diagram that has not been saved yet; No clears it
        ' without saving.
        If picedit = True And mnusave_file = False Then
            intanswer = MsgBox("Do you want to save the network", vbYesNoCancel + vbQuestion, "Save the Network?")
            ' 6 is vbYes; only Yes saves before the diagram is cleared, and Cancel keeps it.
            If intanswer = 6 Then
                procto_quitwithsaving()
            ElseIf intanswer = vbCancel Then
                Exit Sub
            End If
        End If
        picnetwork.Image = Nothing
        picnetwork.Refresh()
        Dim intt As Integer
        ' This runs before ln is reset below, so each of the ln line shapes still gets removed
        ' from ShapeCon and hidden.
        For intt = 0 To ln - 1
            ShapeCon.Shapes.Remove(Line1(intt))
            Line1(intt).Visible = False
            Line1(intt).Name = ""
        Next intt
        booldoinvoke = True
        blncancelclk = False
        endcon = False
        picedit = False
        init_txtclk = False
        init_txtclk1 = False
        r = 0
        delete_tableentries()
        dv = 0
        s = 0
        p = 0
        ln = 0
        rec = 0
        ' With dv now 0 this reallocates useddev as a 5-by-1 array, discarding all earlier device
        ' entries.
        ReDim useddev(4, dv)
        nodeclick = False
        mnusave_file = False
        ReDim Line1(0)
        ReDim strint_text(0)
        seldevcat = ""
        txtnetlabel.Text = ""
        ' Restores the exact placeholders that procto_savelabtitandlabdes compares against;
        ' together with init_txtclk and init_txtclk1 being reset above, the next click on each box
        ' clears it again.
        txtnetlabel.Text = "Enter the Lab Title here"
        txtnetdes.Text = ""
        txtnetdes.Text = "Please enter the description of the lab here"
    End Sub
    ''' <summary>
    ''' Saves the design as Save does, before it is cleared.
    ''' </summary>
    Private Sub procto_quitwithsaving()
        procto_saveconftofile()
    End Sub
    Private Sub txtnetdes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtnetdes.Click
        ' Only the first click after a reset empties the box, so text the user has typed is not
        ' erased by later clicks.
        If init_txtclk = False Then
            init_txtclk = True
            txtnetdes.Text = ""
        End If

    End Sub
    Private Sub txtnetlabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtnetlabel.Click
        If init_txtclk1 = False Then
            init_txtclk1 = True
            txtnetlabel.Text = ""
        End If
    End Sub

    Private Sub cmdcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcancel.Click
        ' Records that the form was closed through Cancel; mnunew_Click clears this flag again.
        blncancelclk = True
        Me.Close()
    End Sub

    Private Sub Panel1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.MouseEnter
        ' Focus is taken on mouse entry so the panel receives MouseWheel events.
        Panel1.Focus()
    End Sub
    Private Sub Panel1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseWheel
        ' Each wheel event moves the scroll bar by 2 in either direction, whatever the size of
        ' Delta, clamped to Minimum or Maximum so the assigned value stays in range.
        If e.Delta > 0 Then
            If Panel1.VerticalScroll.Value - 2 >= Panel1.VerticalScroll.Minimum Then
                Panel1.VerticalScroll.Value -= 2
            Else
                Panel1.VerticalScroll.Value = Panel1.VerticalScroll.Minimum
            End If
        Else
            If Panel1.VerticalScroll.Value + 2 <= Panel1.VerticalScroll.Maximum Then
                Panel1.VerticalScroll.Value += 2
            Else
                Panel1.VerticalScroll.Value = Panel1.VerticalScroll.Maximum
            End If
        End If
        ' Repaints only once a device exists, since dv is 0 on an empty diagram.
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
    End Sub

    Private Sub Panel1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Panel1.Scroll
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
    End Sub

    Private Sub frmnetdes_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()

            picnetwork.Refresh()
        End If
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()

            picnetwork.Refresh()
        End If
    End Sub

    Private Sub picdevmodel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picdevmodel.DoubleClick
        Dim frmresize As New frmimageresize(strdevmodelimgpath, strdevmodeldescription)
        ' The dialog is modal, so Dispose runs only after the user closes it.
        frmresize.ShowDialog()
        frmresize.Dispose()
    End Sub

    Private Sub buthide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buthide.Click
        lblnetworkdes.Visible = False
        picdevmodel.Visible = False
        ' Row 2 becomes fixed-size with height 0, which collapses it once its label and picture
        ' are hidden.
        TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(2).Height = 0
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub

End Class
