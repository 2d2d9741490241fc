' Lets the user drag devices around the network canvas, redraws them, and removes connections or
' whole devices, saving each change to an OLE DB database through con. The shared table useddev
' holds one column per placed device: row 0 is X, row 1 is Y, row 2 is the model, row 3 is the
' hostname and row 4 is the icon file path. rec is the selected slot, devicenet is its hostname,
' and Line1 holds the connection lines, where line number n lives at Line1(n - 1). Each repaint
' sets booldoinvoke to False and then calls Invalidate and Refresh; the Paint handler sets
' booldoinvoke back to True.
Imports System.IO
Imports System.Net.Sockets
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.IO.File
Imports System.Security.Permissions
Imports System.Threading.Thread

Partial Public Class frmnetdes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Three exclusive modes, in priority order: a left-button drag with picmove moves the selected
    ''' device, a left-button drag with line_draw stretches the line being drawn, and conmove (any
    ''' button) tracks a connection in progress. line_startx and line_starty are set to the pointer
    ''' before the bounds check, so even rejected positions are recorded.
    ''' </summary>
    Private Sub picnetwork_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picnetwork.MouseMove
        Dim ins As OleDbCommand
        Dim apath As String = App_path()
        line_startx = e.X
        line_starty = e.Y
        picnetwork.Cursor = Cursors.Default
        ' Positions within 50 pixels of the right or bottom edge, or negative ones, are ignored so
        ' the 50-pixel device box stays on the canvas.
        If check_coordinates(e.X, e.Y) = False Then Return
        If e.Button = MouseButtons.Left And picmove = True Then
            ' The cursor icon is chosen from the model name; strico keeps the chosen path, and
            ' Paint draws device icons only once strico is non-empty. A model not listed keeps the
            ' default cursor and leaves strico unchanged.
            If seldev = "J2320" Or seldev = "J2350" Or seldev = "J4350" Or seldev = "J6350" _
                       Or seldev = "M7i" Or seldev = "M10i" Or seldev = "SRX100" _
                       Or seldev = "SRX110" Or seldev = "SRX210" _
                       Or seldev = "SRX220" Or seldev = "SRX240" Or seldev = "SRX550" Or seldev = "SRX650" Then
                strico = apath + "\router.ico"
                picnetwork.Cursor = New System.Windows.Forms.Cursor(apath + "\router.ico")

            ElseIf seldev = "EX2200-24T-4G" Or seldev = "EX2200-24P-4G" Or seldev = "EX3200-24T" Or _
               seldev = "EX3200-24P" Or seldev = "EX8200-48T" Or seldev = "EX8200-48T-ES" Or _
               seldev = "EX8200-48F" Or seldev = "EX8200-48F-ES" Or seldev = "EX8200-48PL" Or seldev = "EX8200-48TL" Then
                picnetwork.Cursor = New System.Windows.Forms.Cursor(apath + "\switch.ico")
                strico = apath + "\switch.ico"

            ElseIf seldev = "PC" Then
                strico = apath + "\Pc04.ico"
                picnetwork.Cursor = New System.Windows.Forms.Cursor(apath + "\Pc04.ico")
            End If

            ' The new position goes both into the in-memory slot rec and into the hostnames row
            ' for devicenet. The coordinates are concatenated into the SQL as integers, and the
            ' hostname is passed as a parameter.
            If seldev <> "" Then
                useddev(0, rec) = e.X
                useddev(1, rec) = e.Y
                useddev(2, rec) = seldev
                useddev(3, rec) = devicenet
                ins = New OleDbCommand("UPDATE hostnames SET xpos = " & e.X & ", ypos = " & e.Y & " WHERE hostname = ? ", con)
                ins.Parameters.AddWithValue("?", If(devicenet, ""))
                ins.ExecuteNonQuery()
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
                ' condto_movethe_line reads line_startx and line_starty, which equal e.X and e.Y
                ' here, so connected line ends follow the pointer.
                condto_movethe_line(e.X, e.Y)
                cond_toscrollbar()
            End If

        ElseIf e.Button = MouseButtons.Left And line_draw = True Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
            ' The end point gets both offsets applied twice: at e = (100, 50), line_startx is 90
            ' and line_starty is 60, so the end point becomes (80, 70).
            line_startx = e.X - 10
            line_starty = e.Y + 10
            Line1(UBound(Line1) - 1).X2 = line_startx - 10
            Line1(UBound(Line1) - 1).Y2 = line_starty + 10

        ElseIf conmove = True Then
            ' Each placed device is hit-tested against a 50 by 50 box from its top-left corner;
            ' inside it the cursor becomes the CROSS03 resource cursor.
            For i = 0 To dv
                If useddev(0, i) <> "" And useddev(1, i) <> "" Then
                    If e.X >= useddev(0, i) And e.X <= useddev(0, i) + 50 And e.Y >= useddev(1, i) And e.Y <= useddev(1, i) + 50 Then
                        Dim memstre As New MemoryStream(My.Resources.CROSS03)
                        picnetwork.Cursor = New Cursor(memstre)
                    Else
                        picnetwork.Cursor = Cursors.Default
                    End If
                End If
            Next
            ' line_startx still holds e.X from the top of the handler, so the pending line ends at
            ' (e.X - 10, e.Y + 10).
            Line1(ln - 1).X2 = line_startx - 10
            Line1(ln - 1).Y2 = line_starty + 10
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Returns False if the point falls outside 0..Width-50 horizontally or 0..Height-50
    ''' vertically; for a canvas 600 wide, x = 551 fails.
    ''' </summary>
    Private Function check_coordinates(ByVal xpos As Integer, ByVal ypos As Integer) As Boolean
        check_coordinates = True
        If xpos < 0 Then check_coordinates = False
        If ypos < 0 Then check_coordinates = False
        If xpos > picnetwork.Width - 50 Then check_coordinates = False
        If ypos > picnetwork.Height - 50 Then check_coordinates = False
    End Function

    ''' <summary>
    ''' First resets the panel's scroll area to none, then enlarges it to 1148 by 720 as soon as any
    ''' device lies beyond the 50-pixel margin, and finally repaints.
    ''' </summary>
    Private Sub cond_toscrollbar()
        Dim i As Integer
        Dim xpos As Integer, ypos As Integer
        Panel1.AutoScrollMinSize = New Size(0, 0)
        For i = 0 To dv
            If useddev(0, i) <> "" And useddev(1, i) <> "" Then
                xpos = useddev(0, i)
                ypos = useddev(1, i)
                If xpos > (picnetwork.Width - 50) Then
                    Panel1.AutoScrollMinSize = New Size(1148, 720)
                    Exit For
                End If

                If ypos > (picnetwork.Height - 50) Then
                    Panel1.AutoScrollMinSize = New Size(1148, 720)
                    Exit For
                End If
            End If
        Next

        'picnetwork refresh and paint
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub

    ''' <summary>
    ''' Moves the ends of every connected, numbered line of devicenet, taking the rows in line
    ''' order. Each row's end is anchored to the device or to the pointer according to
    ''' fetch_linestartx_endx, and the interface labels are moved for that line. The canvas image is
    ''' then cleared and rebuilt through paintpic.
    ''' </summary>
    Private Sub condto_movethe_line(ByVal rix As Integer, ByVal riy As Integer)
        Dim con_line_no As Integer
        Dim host_name As String = ""
        Dim mt_name As String = ""
        Dim to_device As String = ""
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim lbl_start As Integer, lbl_end As Integer

        cmd = New OleDbCommand("select * from IP_Info where hostname = ? and connected = true and lineno <> 0 order by lineno ", con)
        cmd.Parameters.AddWithValue("?", If(devicenet, ""))
        dr = cmd.ExecuteReader

        While dr.Read()
            ' Column 7 of IP_Info is the line number; columns 9 and 10 are read here but not used.
            con_line_no = dr(7)
            lbl_start = dr(9)
            lbl_end = dr(10)

            Dim retstartx_end As String = fetch_linestartx_endx(con_line_no)
            ' "s" anchors the start to the device at offset (30, 15), so a device at (200, 100)
            ' gives a start of (230, 115). "e" puts the end 5 pixels right of and below the
            ' pointer. Any other result leaves the line unchanged.
            If retstartx_end = "s" Then
                'LINE X1
                Line1(con_line_no - 1).X1 = CInt(useddev(0, rec) + 30)
                'LINE Y1
                Line1(con_line_no - 1).Y1 = CInt(useddev(1, rec) + 15)
                condto_movethelable(devicenet, con_line_no)

            ElseIf retstartx_end = "e" Then
                'LINE X2
                Line1(con_line_no - 1).X2 = line_startx + 5
                'LINE Y2
                Line1(con_line_no - 1).Y2 = line_starty + 5
                condto_movethelable(devicenet, con_line_no)
            End If
        End While
        dr.Close()
        picnetwork.Image = Nothing

        'picnetwork refresh and paint
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
        pic_refresh = True
        paintpic("")
    End Sub
    ''' <summary>
    ''' Moves the interface labels at both ends of line_no. It first draws the label beside the
    ''' moved device (slot rec), then the label beside the peer device (slot k). The host_name
    ''' argument is replaced by useddev(3, rec) before use.
    ''' </summary>
    Private Sub condto_movethelable(ByVal host_name As String, ByVal line_no As Integer)
        Dim host_name1 As String = ""
        Dim mt_name As String = ""
        Dim to_device As String = ""
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        host_name = useddev(3, rec)
        move_drawint(line_no, host_name)

        host_name = useddev(3, rec)
        cmd = New OleDbCommand("select * from IP_Info where lineno = " & line_no & " and hostname = ? ", con)
        cmd.Parameters.AddWithValue("?", If(host_name, ""))
        dr = cmd.ExecuteReader()
        frame_connection = False
        If dr.HasRows Then
            dr.Read()
            ' Columns 0, 5 and 6 give this end's hostname, the peer hostname and the peer
            ' interface, which are passed on to drawlbl_move.
            host_name1 = dr(0) 'FROM theHOST_NAME BUT CONDITION
            mt_name = dr(5) 'TO devicenet
            to_device = dr(6) 'TO Media_type
        End If
        dr.Close()

        Dim k As Integer
        Dim con_x As Integer
        Dim con_y As Integer

        If mt_name <> "" Then

            ' Finds the peer's slot by hostname; if no name matches, the For loop ends with k = dv
            ' + 1.
            For k = 0 To dv
                If useddev(3, k) <> "" Then
                    If useddev(3, k) = mt_name Then
                        Exit For
                    End If
                End If
            Next

            con_x = useddev(0, rec)
            con_y = useddev(1, rec)

            drawlbl_move(line_no, rec, k, host_name1, con_x, con_y, mt_name, to_device)
            host_name = useddev(3, k)
        End If
        'SECOND_LABEL MOVE
        cmd = New OleDbCommand("select * from IP_Info where lineno = " & line_no & " and hostname = ? ", con)
        cmd.Parameters.AddWithValue("?", If(host_name, ""))
        dr = cmd.ExecuteReader()
        frame_connection = False
        If dr.HasRows Then
            dr.Read()
            host_name1 = dr(0) 'FROM theHOST_NAME BUT CONDITION
            mt_name = dr(5) 'TO devicenet
            to_device = dr(6) 'TO Media_type
        End If
        dr.Close()

        'DRAWS THE LABEL ON ANOTHER CONNECTED DEVICE
        con_x = useddev(0, k)
        con_y = useddev(1, k)
        drawlbl_move(line_no, k, rec, host_name1, con_x, con_y, mt_name, to_device)
    End Sub
    ''' <summary>
    ''' Looks up the linestart_endx row for devicenet and line_no. It returns "s" when column 1 is
    ''' true, otherwise "e" when column 2 is true, so "s" wins if both are set. With no row, or with
    ''' both flags false, the String result is Nothing.
    ''' </summary>
    Private Function fetch_linestartx_endx(ByVal line_no As Integer) As String
        Dim bit1 As Boolean, bit2 As Boolean
        Dim cmd1 As OleDbCommand = New OleDbCommand("select *  from linestart_endx where hostname=? and lineno=" & line_no, con)
        cmd1.Parameters.AddWithValue("?", If(devicenet, ""))
        Dim dreader1 As OleDbDataReader = cmd1.ExecuteReader()

        ' if it doesn't have rows that means no data in the table 
        If dreader1.HasRows Then
            dreader1.Read()
            bit1 = dreader1(1)
            bit2 = dreader1(2)
        End If
        dreader1.Close()
        If bit1 = True Then 'the line starts from here
            fetch_linestartx_endx = "s"
        ElseIf bit2 = True Then 'the line ends here
            fetch_linestartx_endx = "e"
        End If
    End Function

    ''' <summary>
    ''' Ends any drag: the cursor is reset, the canvas repaints when devices exist, and line-drawing
    ''' mode is switched off.
    ''' </summary>
    Private Sub picnetwork_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picnetwork.MouseUp
        picnetwork.Cursor = Cursors.Default
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
        line_draw = False

    End Sub
    ''' <summary>
    ''' Draws each placed device's icon at its stored position, with its hostname 30 pixels below.
    ''' It then updates the scroll area and draws the free text strings. Any exception is shown in a
    ''' message box, and the font and brush are disposed in either case.
    ''' </summary>
    Private Sub picnetwork_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picnetwork.Paint

        Dim dv_x1 As Integer
        Dim dv_x2 As Integer
        Dim devtexttodraw As String()
        Dim fnt As New Font("Arial", 10, FontStyle.Regular)
        Dim b As New SolidBrush(Color.Black)
        Dim dv_tx As Integer, dv_ty As Integer
        ' Every paint draws: under Mono a dialog closing over the canvas repaints it after the
        ' caller's own Refresh, when booldoinvoke is True again, and that paint would erase it.
        Try
            If strico <> "" Then
                For i = 0 To dv
                    If useddev(0, i) <> "" And useddev(1, i) <> "" Then
                        ' The icon file is read into memory first, so the Bitmap reads the bytes
                        ' from a MemoryStream rather than from the icon file.
                        Dim img As New Bitmap(New MemoryStream(ReadAllBytes(useddev(4, i))))
                        dv_x1 = useddev(0, i)
                        dv_x2 = useddev(1, i)
                        e.Graphics.DrawImage(img, dv_x1, dv_x2)
                        e.Graphics.DrawString(useddev(3, i), fnt, b, dv_x1, dv_x2 + 30)
                        img.Dispose()
                    End If
                Next
            End If
            proctoenable_picboxscrollbar()

            ' draws the string that are on the picture box 
            If UBound(strint_text) > 0 Then
                For i = 0 To UBound(strint_text) - 1
                    devtexttodraw = Split(strint_text(i), "#")
                    dv_tx = CInt(devtexttodraw(1))
                    dv_ty = CInt(devtexttodraw(2))
                    e.Graphics.DrawString(devtexttodraw(0), fnt, b, dv_tx, dv_ty)
                Next
            End If
            booldoinvoke = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        fnt.Dispose()
        b.Dispose()
    End Sub
    ''' <summary>
    ''' Works like cond_toscrollbar but only enlarges the scroll area. It neither resets the area
    ''' nor repaints, because it runs inside the Paint handler.
    ''' </summary>
    Private Sub proctoenable_picboxscrollbar()
        Dim i As Integer
        Dim xpos As Integer, ypos As Integer
        For i = 0 To dv
            If useddev(0, i) <> "" And useddev(1, i) <> "" Then
                xpos = useddev(0, i)
                ypos = useddev(1, i)
                If xpos > (picnetwork.Width - 50) Then
                    Panel1.AutoScrollMinSize = New Size(1148, 720)
                    Exit For
                End If
                If ypos > (picnetwork.Height - 50) Then
                    Panel1.AutoScrollMinSize = New Size(1148, 720)
                    Exit For
                End If
            End If
        Next
    End Sub
    Private Sub mnuconfdev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuconfdev.Click
        Dim frmipa As New frmIPassign
        frmipa.ShowDialog()
        frmipa.Dispose()

    End Sub
    Private Sub mnudevprop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnudevprop.Click
        ' Hit-tests the last double-click point against a 30 by 30 box at each device. Every
        ' device that matches opens its own properties dialog, with ipassign_dev set to that
        ' device's model.
        For i = 0 To dv - 1
            If dbclickx >= useddev(0, i) And dbclickx <= (useddev(0, i) + 30) And dbclicky >= useddev(1, i) And dbclicky <= (useddev(1, i) + 30) Then
                ipassign_dev = useddev(2, i)
                showdevprop()
            End If
        Next
    End Sub
    Private Sub showdevprop()
        Dim fdevstats As New frmdevicestats
        fdevstats.ShowDialog()
        fdevstats.Dispose()
    End Sub

    Private Sub mnuremcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuremcon.Click
        Dim f As New frmremcon
        f.ShowDialog()
        f.Dispose()
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
        ' selinterface is checked after the dialog closes; only when it is non-empty is the
        ' connection removed and the canvas rebuilt.
        If selinterface <> "" Then
            remove_interfaceconnection()
            pic_refresh = True
            paintpic("")
        End If

    End Sub
    ''' <summary>
    ''' Disconnects the interface selectedinterface of devicenet and the interface it was linked to.
    ''' Both IP_Info rows are reset, their linestart_endx rows are deleted, and every higher line
    ''' number in the database and in Line1 shifts down by one, so numbering stays contiguous.
    ''' </summary>
    Private Sub remove_interfaceconnection()

        Dim cmd As OleDbCommand, dr As OleDbDataReader
        Dim to_host As String, to_mt As String
        Dim lineno As Integer
        Dim cmd1 As OleDbCommand

        If selinterface <> "" Then ' remove connection of that interface here
            cmd = New OleDbCommand("select * from IP_info where hostname = ? and mediatype = ?", con)
            cmd.Parameters.AddWithValue("?", If(devicenet, ""))
            cmd.Parameters.AddWithValue("?", If(selinterface, ""))
            dr = cmd.ExecuteReader()
            dr.Read()
            'store mediatype todevice,tointerface, lineno
            to_host = dr("todevice")
            to_mt = dr("tointerface")
            lineno = dr("lineno")
            'remove drawing interface
            move_drawint(lineno, devicenet)
            'remove from host and to devices the todevice, tointerface 
            cmd = New OleDbCommand("UPDATE IP_info SET  connected  = False, todevice = 'UA',tointerface = 'UA',lineno = 0, label_x= 0,label_y = 0 where hostname = ? and mediatype = ?", con)
            cmd.Parameters.AddWithValue("?", If(devicenet, ""))
            cmd.Parameters.AddWithValue("?", If(selinterface, ""))
            cmd.ExecuteNonQuery()
            dr.Close()

            'delete start and end points of line
            cmd = New OleDbCommand("delete * from linestart_endx where lineno=" & lineno & " and hostname=? and interface_name=?", con)
            cmd.Parameters.AddWithValue("?", If(devicenet, ""))
            cmd.Parameters.AddWithValue("?", If(selinterface, ""))
            cmd.ExecuteNonQuery()


            cmd = New OleDbCommand("UPDATE IP_Info SET  connected  = False, todevice = 'UA',tointerface = 'UA',lineno = 0, label_x= 0,label_y = 0 where hostname = ? and mediatype = ? ", con)
            cmd.Parameters.AddWithValue("?", If(to_host, ""))
            cmd.Parameters.AddWithValue("?", If(to_mt, ""))
            cmd.ExecuteNonQuery()

            'delete start and end points of line
            cmd = New OleDbCommand("delete * from linestart_endx where lineno=" & lineno & " and hostname=? and interface_name=?", con)
            cmd.Parameters.AddWithValue("?", If(to_host, ""))
            cmd.Parameters.AddWithValue("?", If(to_mt, ""))
            cmd.ExecuteNonQuery()

            ''update ref in ip_info
            Dim i As Integer, j As Integer, k As Integer, newln As Integer
            For k = lineno To ln - 1
                i = k - 1 'currentln 
                j = lineno + 1
                newln = lineno 'new lineno
                cmd = New OleDbCommand("UPDATE IP_Info SET lineno = " & newln & " where lineno = " & j, con)
                cmd.ExecuteNonQuery()
                If Not (Line1(i + 1) Is Nothing) Then
                    If Line1(i + 1).Name <> "" And Line1(i + 1).Visible = True Then
                        Line1(i).X1 = Line1(i + 1).X1
                        Line1(i).X2 = Line1(i + 1).X2
                        Line1(i).Y1 = Line1(i + 1).Y1
                        Line1(i).Y2 = Line1(i + 1).Y2
                        Line1(i).BorderColor = Line1(i + 1).BorderColor
                        Line1(i).BorderWidth = Line1(i + 1).BorderWidth
                    End If
                End If
            Next
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()

            ' remove line from array 
            ShapeCon.Shapes.Remove(Line1(ln - 1))
            Line1(ln - 1).Visible = False
            Line1(ln - 1).Name = ""
            ln = ln - 1
            ReDim Preserve Line1(0 To UBound(Line1) - 1)
            cmd1 = New OleDbCommand("UPDATE IP_Info SET lineno = lineno - 1 where lineno > 0 and lineno > " & lineno, con)
            cmd1.ExecuteNonQuery()
            cmd1 = New OleDbCommand("UPDATE linestart_endx SET lineno = lineno - 1 where lineno > 0 and lineno > " & lineno, con)
            cmd1.ExecuteNonQuery()
            MsgBox("The Connection has been removed successfully", vbOKOnly, "Connection Removal Success")
        End If
    End Sub
    ''' <summary>
    ''' Reads the IP_Info row of line_num for h_name and then the row of the same line for the peer
    ''' hostname from column 5, keeping the hostname, peer name and label columns in local
    ''' variables.
    ''' </summary>
    Public Sub move_drawint(ByVal line_num As Integer, ByVal h_name As String)
        Dim cmd2 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim lbl_start As Integer, lbl_end As Integer


        Dim clbl_name As String = ""
        Dim dv_name As String = ""

        Dim itname1 As String = ""
        Dim itname2 As String = ""

        Dim ltname1 As String = ""
        Dim ltname2 As String = ""

        Dim h_name1 As String = ""
        Dim h_name2 As String = ""


        cmd2 = New OleDbCommand("select * from IP_Info where lineno = " & line_num & " and hostname = ? ", con)
        cmd2.Parameters.AddWithValue("?", If(h_name, ""))
        dr = cmd2.ExecuteReader

        If dr.HasRows Then
            dr.Read()
            lbl_start = dr(9)
            lbl_end = dr(10)
            itname1 = dr(0)
            ltname1 = dr(5)
        End If
        dr.Close()

        'starting point of line
        h_name1 = itname1
        clbl_name = h_name1

        ' ending point of line
        cmd2 = New OleDbCommand("select * from IP_info where lineno = " & line_num & " and hostname = ? ", con)
        cmd2.Parameters.AddWithValue("?", If(ltname1, ""))
        dr = cmd2.ExecuteReader

        If dr.HasRows Then
            dr.Read()
            lbl_start = dr(9)
            lbl_end = dr(10)
            itname1 = dr(0)
        End If
        dr.Close()

        h_name1 = itname1
        clbl_name = h_name1

    End Sub
    ''' <summary>
    ''' Asks for confirmation, then removes the device's connections before its records.
    ''' procto_remove_allinterfaces deletes the IP_Info rows and shifts the useddev slot that
    ''' devicenet and rec refer to.
    ''' </summary>
    Private Sub mnuremdev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuremdev.Click
        If (dv > 0) Then
            Dim result As Integer = MsgBox("Are you sure you want to remove the device", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Confirm Remove Device")
            If result = vbYes Then
                ' remove all connections
                procto_remcon()
                'remove all interfaces
                procto_remove_allinterfaces()
            End If
            ' The canvas is rebuilt even when the user declines.
            picnetwork.Image = Nothing
            pic_refresh = True
            paintpic("")
            pic_refresh = True

        End If
    End Sub
    ''' <summary>
    ''' Deletes devicenet from IP_Info and hostnames, then closes the gap in useddev. Here dv counts
    ''' used slots, so the live slots are 0 to dv - 1.
    ''' </summary>
    Private Sub procto_remove_allinterfaces()
        ''REMOVE ALL DEVICE RECORD FROM ip_info and hostnames table
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("delete * from IP_Info where hostname = ?", con)
        cmd.Parameters.AddWithValue("?", If(devicenet, ""))
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from hostnames where hostname = ?", con)
        cmd.Parameters.AddWithValue("?", If(devicenet, ""))
        cmd.ExecuteNonQuery()

        ''LOGIC TO REMOVE DEVICE FROM THE USEDDEV()

        Dim dr As OleDbDataReader
        Dim xpos As Integer = useddev(0, rec)
        Dim ypos As Integer = useddev(1, rec)

        Dim ipx As Integer = useddev(0, rec) + 140
        Dim ipy As Integer = useddev(1, rec) + 140

        Dim i As Integer

        ' Shifts later slots down over rec. With dv = 3 and rec = 0, slot 0 takes slot 1 and slot
        ' 1 takes slot 2; slot 2 is then blanked and dv becomes 2.
        For i = rec To dv - 2
            useddev(0, i) = useddev(0, i + 1)
            useddev(1, i) = useddev(1, i + 1)
            useddev(2, i) = useddev(2, i + 1)
            useddev(3, i) = useddev(3, i + 1)
            useddev(4, i) = useddev(4, i + 1)
        Next

        useddev(0, dv - 1) = ""
        useddev(1, dv - 1) = ""
        useddev(2, dv - 1) = ""
        useddev(3, dv - 1) = ""
        useddev(4, dv - 1) = ""

        dv = dv - 1
        MsgBox("The device and all its connections have been removed successfully", vbOKOnly, "Device Removal Success")
        '''CODE TO ENABLE LEFT CLICK IN MENUITEMS
        cmd = New OleDbCommand("select hostname from hostnames", con)
        dr = cmd.ExecuteReader()
        i = 0
        While dr.Read()
            i = i + 1
            Exit While
        End While
        dr.Close()

        If i = 0 Then
            r = 0
            s = 0
            p = 0
            picedit = False
        End If
    End Sub
End Class
