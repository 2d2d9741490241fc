' Handles mouse work on the network diagram picture box: picking a device to drag or to open its
' menu, finishing a connection on a free interface, and moving a dropped device with its line ends
' and interface labels. Devices sit in slots of useddev, rows 0 to 4 holding x, y, model, host
' name and icon path; Line1 holds lines, the first ln in use, line number n being Line1(n - 1).
' MouseDown branches on conmove to conmove_isfalse or conmove_istrue, then condfor_clkin_true.
' drawlbl_move places each label, saves it to IP_Info and appends it to strint_text.
Imports System.Data.OleDb
Imports JuniperGNCDemo.JuniperSecurity.Core.Types.Logging
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.PowerPacks
Partial Public Class frmnetdes
    Inherits System.Windows.Forms.Form

    'it keeps track the devices drawn
    'record no in the device table
    'Record the connection details
    'When the device is selected
    'picture is being dragged or not
    Private Sub condfor_picdragtrue(ByVal rix As Integer, ByVal riy As Integer)
        ' Runs when a dragged device is released. Every line with an end inside the 50 by 50 box
        ' of slot rec has that end moved by the same offset to the mouse position, and both of its
        ' labels are redrawn. The slot and the hostnames table then take the new position. The rix
        ' and riy arguments are overwritten before use.
        Dim cmd_line As OleDbCommand
        Dim rd_line As OleDbDataReader
        Dim a As Integer
        Dim j As Integer
        Dim tmplinestrhostname As String = ""
        Dim tmpx1 As String = ""
        Dim tmpy1 As Integer
        Dim tmplineIntname As String = ""
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim strdevname As String

        Dim XX1 As Integer
        Dim YY1 As Integer
        Dim XX2 As Integer
        Dim YY2 As Integer
        Dim diffofx As Integer
        Dim diffofy As Integer
        For a = 0 To (ln - 1)
            ' Tests the line's start point against the device's old position, still held in
            ' useddev. With the device at (100,100) and the start at (130,120), the offsets are 30
            ' and 20, so with the mouse at (200,50) the start moves to (230,70).
            If (Line1(a).X1 >= useddev(0, rec) And Line1(a).X1 <= (useddev(0, rec) + 50) And Line1(a).Y1 >= useddev(1, rec) And Line1(a).Y1 <= (useddev(1, rec) + 50)) = True Then
                XX1 = Line1(a).X1
                YY1 = Line1(a).Y1
                diffofx = (Line1(a).X1 - useddev(0, rec))
                diffofy = (Line1(a).Y1 - useddev(1, rec))
                Line1(a).X1 = localmouseposition.X + diffofx
                Line1(a).Y1 = localmouseposition.Y + diffofy
                strdevname = useddev(3, rec)
                move_drawint(a + 1, strdevname)
                strdevname = useddev(3, rec)
                ' Reads the IP_Info row for this line and the moved device; columns 0, 5 and 6
                ' feed the label call. With no row, the three values keep what an earlier line
                ' left in them, or their empty start.
                cmd_line = New OleDbCommand("select * from IP_Info where lineno = " & a + 1 & " and hostname = ? ", con)
                cmd_line.Parameters.AddWithValue("@hostname", If(strdevname, ""))
                rd_line = cmd_line.ExecuteReader()
                frame_connection = False
                If rd_line.HasRows = True Then
                    rd_line.Read()
                    tmplinestrhostname = rd_line(0)
                    tmplineIntname = rd_line(5)
                    tmpx1 = rd_line(6)
                End If
                rd_line.Close()
                ' Finds the slot whose host name equals column 5 of that row, the device at the
                ' other end. If none matches, j is left at dv + 1 when the loop ends.
                For j = 0 To dv
                    If (useddev(3, j) <> "") Then
                        If (useddev(3, j) = tmplineIntname) Then
                            Exit For
                        End If
                    End If
                Next
                X1 = localmouseposition.X
                Y1 = localmouseposition.Y
                ' Places the moved device's label from the mouse position, pushed toward slot j.
                drawlbl_move(a + 1, rec, j, tmplinestrhostname, X1, Y1, tmplineIntname, tmpx1)

                ' Repeats the lookup for the far device, so that its label on the same line is
                ' recomputed from its own, unchanged, position.
                strdevname = useddev(3, j)
                cmd_line = New OleDbCommand("select * from IP_Info where lineno = " & a + 1 & " and hostname = ? ", con)
                cmd_line.Parameters.AddWithValue("@hostname", If(strdevname, ""))
                rd_line = cmd_line.ExecuteReader()
                frame_connection = False
                If rd_line.HasRows = True Then
                    rd_line.Read()
                    tmplinestrhostname = rd_line(0)
                    tmplineIntname = rd_line(5)
                    tmpx1 = rd_line(6)
                End If
                rd_line.Close()

                X1 = useddev(0, j)
                Y1 = useddev(1, j)
                drawlbl_move(a + 1, j, rec, tmplinestrhostname, X1, Y1, tmplineIntname, tmpx1)
            ElseIf (Line1(a).X2 >= useddev(0, rec) And Line1(a).X2 <= (useddev(0, rec) + 50) And Line1(a).Y2 >= useddev(1, rec) And Line1(a).Y2 <= (useddev(1, rec) + 50)) = True Then
                XX1 = Line1(a).X2
                YY1 = Line1(a).Y2
                XX2 = Line1(a).X2 - useddev(0, rec)
                YY2 = Line1(a).Y2 - useddev(1, rec)
                Line1(a).X2 = localmouseposition.X + XX2
                Line1(a).Y2 = localmouseposition.Y + YY2
                strdevname = useddev(3, rec)
                move_drawint(a + 1, strdevname)
                strdevname = useddev(3, rec)
                cmd_line = New OleDbCommand("select * from IP_Info where lineno = " & a + 1 & " and hostname = ? ", con)
                cmd_line.Parameters.AddWithValue("@hostname", If(strdevname, ""))
                rd_line = cmd_line.ExecuteReader()
                If rd_line.HasRows = True Then
                    rd_line.Read()
                    tmplinestrhostname = rd_line(0)
                    tmplineIntname = rd_line(5)
                    tmpx1 = rd_line(6)
                End If
                rd_line.Close()

                For j = 0 To dv
                    If (useddev(3, j) <> "") Then
                        If (useddev(3, j) = tmplineIntname) Then
                            Exit For
                        End If
                    End If
                Next
                X1 = localmouseposition.X
                Y1 = localmouseposition.Y
                drawlbl_move(a + 1, rec, j, tmplinestrhostname, X1, Y1, tmplineIntname, tmpx1)
                strdevname = useddev(3, j)
                cmd_line = New OleDbCommand("select * from IP_info where lineno = " & a + 1 & " and hostname = ? ", con)
                cmd_line.Parameters.AddWithValue("@hostname", If(strdevname, ""))
                rd_line = cmd_line.ExecuteReader()
                If rd_line.HasRows = True Then
                    rd_line.Read()
                    tmplinestrhostname = rd_line(0)
                    tmplineIntname = rd_line(5)
                    tmpx1 = rd_line(6)
                End If
                rd_line.Close()

                X1 = useddev(0, j)
                Y1 = useddev(1, j)
                drawlbl_move(a + 1, j, rec, tmplinestrhostname, X1, Y1, tmplineIntname, tmpx1)
            End If

        Next a
        rix = localmouseposition.X
        riy = localmouseposition.Y

        useddev(0, rec) = rix
        useddev(1, rec) = riy
        useddev(2, rec) = seldev
        useddev(3, rec) = devicenet
        ' Stores the new position in the moved device's hostnames row. The coordinates are written
        ' into the SQL text, and the host name is the single ? parameter.
        cmd_line = New OleDbCommand("UPDATE hostnames SET xpos = " & rix & ", ypos = " & riy & " WHERE hostname = ? ", con)
        cmd_line.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        cmd_line.ExecuteNonQuery()
        ' Ends the drag, then clears the picture and calls paintpic so the diagram is redrawn.
        picdrag = False

        useddev(0, rec) = ""
        useddev(1, rec) = ""
        picnetwork.Image = Nothing
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
        pic_refresh = True
        Call paintpic("")
    End Sub
    ''' <summary>
    ''' Places the interface label for the dev_num end of line line_num. It starts at (new_x, new_y)
    ''' and moves toward slot todev_num by half the line's width and height, limited so the label
    ''' stays near its device.
    ''' </summary>
    Sub drawlbl_move(ByVal line_num As Integer, ByVal dev_num As Integer, ByVal todev_num As Integer, ByVal int_name As String, ByVal new_x As Integer, ByVal new_y As Integer, ByVal todev As String, ByVal toint As String)
        Dim k As Integer
        Dim str_comp
        Dim strintposition() As String
        Dim strinterface As String
        Dim x1 As Integer
        Dim y1 As Integer
        Dim strdevname As String
        Dim X1_POS As Integer
        Dim Y1_POS As Integer
        Dim X2_POS As Integer
        Dim Y2_POS As Integer
        Dim k1 As Integer
        Dim k2 As Integer
        Dim tmpstr As String
        Dim tmpstr1 As String
        Dim cmdlbl As OleDbCommand
        strinterface = int_name
        ' Only the exact name Ethernet0 is shortened, to its first and last characters, giving E0.
        If strinterface = "Ethernet0" Then
            strinterface = Strings.Left(int_name, 1)
            tmpstr = Strings.Right(int_name, 1)
            strinterface = strinterface & tmpstr
        End If
        k = 0
        X1_POS = Line1(line_num - 1).X1
        X2_POS = Line1(line_num - 1).X2
        Y1_POS = Line1(line_num - 1).Y1
        Y2_POS = Line1(line_num - 1).Y2
        k1 = 0
        k2 = 0
        ' k1 and k2 become half the absolute horizontal and vertical spans. Assigning the / result
        ' to an Integer rounds half to even, so a span of 75 gives 38 and a span of 5 gives 2.
        If (X1_POS > X2_POS) Then
            k1 = X1_POS - X2_POS
        Else
            k1 = X2_POS - X1_POS
        End If
        If (Y1_POS > Y2_POS) Then
            k2 = Y1_POS - Y2_POS
        Else
            k2 = Y2_POS - Y1_POS
        End If
        k1 = k1 / 2
        k2 = k2 / 2
        ' Each loop lowers a half-span until it is below a cap chosen by direction: 35 when the
        ' label moves left, 45 when it moves right or up, and 60 when it moves down. The new_x
        ' terms cancel, so only k1 or k2 is compared. For example, k1 = 100 is cut to 44 when the
        ' far device lies to the right.
        If new_x > useddev(0, todev_num) Then
            Do
                If new_x - k1 > new_x - 35 Then
                    Exit Do
                End If
                k1 = k1 - 1
            Loop
        Else
            Do
                If new_x + k1 < new_x + 45 Then
                    Exit Do
                End If
                k1 = k1 - 1
            Loop
        End If
        If new_y > useddev(1, todev_num) Then
            Do
                If new_y - k2 > new_y - 45 Then
                    Exit Do
                End If
                k2 = k2 - 1

            Loop
        Else
            Do
                If new_x + k2 < new_x + 60 Then
                    Exit Do
                End If
                k2 = k2 - 1

            Loop
        End If

        ' Example: a line from (100,100) to (300,160), with this end at (100,100) and the far
        ' device at (300,160). Here k1 = 100 is cut to 44 and k2 = 30 stays, so the label goes to
        ' (144,130).
        If new_x > useddev(0, todev_num) Then
            x1 = new_x - k1
        Else
            x1 = new_x + k1
        End If
        If new_y > useddev(1, todev_num) Then
            y1 = new_y - k2
        Else
            y1 = new_y + k2
        End If
        strdevname = useddev(3, dev_num)

        strintposition = Split(x1, ",")
        If (UBound(strintposition) > 0) Then
            x1 = strintposition(0)
        End If
        strintposition = Split(y1, ",")
        If (UBound(strintposition) > 0) Then
            y1 = strintposition(0)
        End If
        ' The label position is written to IP_Info only while a device model is selected; the
        ' in-memory label is added either way.
        If (seldev Is Nothing) Then
        Else

            cmdlbl = New OleDbCommand("UPDATE IP_Info SET label_x = " & x1 & " ,label_y = " & y1 & " where hostname = ? and lineno = " & line_num, con)
            cmdlbl.Parameters.AddWithValue("@hostname", If(strdevname, ""))
            cmdlbl.ExecuteNonQuery()
        End If
        ' strint_text keeps one empty slot at its end. The entry, as interface#x#y, fills that
        ' slot, and the array then grows by one for the next call.
        strint_text(UBound(strint_text)) = strinterface & "#" & x1 & "#" & y1
        ReDim Preserve strint_text(UBound(strint_text) + 1)
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub
    Private Sub picnetwork_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picnetwork.DragEnter
        'Check whether user has dragged an image into picturebox - Only accept bitmap   
        Try
            ' Only bitmap data is accepted, as a copy; anything else shows the no-drop cursor.
            If e.Data.GetDataPresent(DataFormats.Bitmap) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            MessageBox.Show("Drag Enter error")
        End Try
    End Sub
    ''' <summary>
    ''' Left clicks either start a device drag or, while a connection is being drawn, try to finish
    ''' it. Right clicks open the device menu when no connection is in progress. The click is saved
    ''' both as the line start and as dbclickx/dbclicky for the menu hit test.
    ''' </summary>
    Private Sub picnetwork_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picnetwork.MouseDown
        Dim valid_int As Boolean
        Dim add_int As Integer = 0

        Dim strretrun As String = ""
        line_startx = e.X
        line_starty = e.Y
        picmove = False
        dbclickx = e.X
        dbclicky = e.Y
        If e.Button = Windows.Forms.MouseButtons.Left Then

            If (conmove = True) Then
                strretrun = conmove_istrue(line_startx, line_starty)

                Dim strsp() As String
                ' conmove_istrue always returns two #-separated parts, a Boolean text and a slot
                ' index, so strsp(1) exists. The text converts to Boolean on assignment.
                strsp = Split(strretrun, "#")
                valid_int = strsp(0)
                add_int = strsp(1)
                ' A raised concancel leaves connection mode on and is reset, so the next click
                ' tries again.
                If concancel = True Then
                    conmove = True
                    concancel = False
                Else
                    picnetwork.Cursor = Cursors.Default
                    ' The line being drawn is the last one in Line1, so its end point snaps to the
                    ' click.
                    If (new_connection = True) Then
                        Line1(ln - 1).X2 = e.X
                        Line1(ln - 1).Y2 = e.Y
                    End If
                    booldoinvoke = False
                    picnetwork.Invalidate()
                    If (valid_int = True) Then
                        condfor_clkin_true(line_startx, line_starty, add_int)
                        valid_int = False
                        int_cat = ""
                    Else
                        Dim msg As Integer
                        msg = MsgBox("Please select the appropriate place to make the Connection." & vbCrLf & _
                     "Click on Cancel to cancel this connection", vbOKCancel, "Improper Selection")
                        ' Cancel removes the unfinished line from the shape container and shrinks
                        ' Line1. After ReDim Preserve Line1(ln), the array keeps ln + 1 slots, the
                        ' last one set to Nothing.
                        If (msg = vbCancel) Then
                            conmove = False
                            ShapeCon.Shapes.Remove(Line1(ln - 1))
                            ln = ln - 1
                            ReDim Preserve Line1(ln)
                            Line1(ln) = Nothing
                        End If
                        booldoinvoke = False
                        picnetwork.Invalidate()
                        picnetwork.Refresh()
                    End If
                End If
            Else
                ' Outside connection mode, a left click only selects a device for dragging.
                conmove_isfalse(line_startx, line_starty)
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            If (conmove = True) Then
            Else

                conmove_isfalse_forrightbutton()

            End If

        End If

    End Sub
    ''' <summary>
    ''' Hit-tests the saved click against each placed device's 30 by 30 box. On a hit, it makes that
    ''' device current through rec, seldev, ipassign_dev and devicenet, then shows the popup menu at
    ''' the click. The loop has no Exit For, so where boxes overlap the menu is shown for each hit
    ''' and the last hit's values remain.
    ''' </summary>
    Private Sub conmove_isfalse_forrightbutton()
        Dim tmpi As Integer
        Dim tmpnt As New Integer
        Dim pic As Bitmap
        ' Local, so the form's localmouseposition used when a drag ends is not changed here.
        Dim localmouseposition As Point
        tmpi = 0
        Dim str As String
        For tmpi = 0 To dv
            ' Slots with an empty x or y are skipped as free.
            If ((useddev(0, tmpi) <> "") And (useddev(1, tmpi) <> "")) Then
                If ((dbclickx >= useddev(0, tmpi) And dbclickx <= (useddev(0, tmpi) + 30)) And (dbclicky >= useddev(1, tmpi) And dbclicky <= (useddev(1, tmpi) + 30))) Then
                    rec = tmpi
                    seldev = useddev(2, tmpi)
                    ipassign_dev = useddev(2, tmpi)
                    devicenet = useddev(3, tmpi)
                    localmouseposition = New Point(dbclickx, dbclicky)
                    popupmenu.Show(picnetwork, localmouseposition)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Selects the first device whose 50 by 50 box contains the click and sets its icon path from
    ''' the model. It also sets rec and picmove so that a later release moves it. The scan covers
    ''' slots 0 to dv - 1, one fewer than the other scans here.
    ''' </summary>
    Private Sub conmove_isfalse(ByVal xcord As Integer, ByVal ycord As Integer)
        Dim tmpi As Integer

        For tmpi = 0 To dv - 1
            If ((xcord >= useddev(0, tmpi) And xcord <= (useddev(0, tmpi) + 50)) And (ycord >= useddev(1, tmpi) And ycord <= (useddev(1, tmpi) + 50))) = True Then
                seldev = useddev(2, tmpi)
                devicenet = useddev(3, tmpi)
                ' Models outside the three lists leave strico with whatever path it held before,
                ' and that path is stored in row 4.
                If (seldev = "J2320" Or seldev = "J2350" Or seldev = "J4350" Or seldev = "J6350" Or seldev = "M7i" Or seldev = "M10i" Or seldev = "SRX100" Or seldev = "SRX110" Or seldev = "SRX210" Or seldev = "SRX220" Or seldev = "SRX240" Or seldev = "SRX550" Or seldev = "SRX650") Then
                    strico = App_path() & "\router.ico"
                ElseIf (seldev = "EX2200-24T-4G" Or seldev = "EX2200-24P-4G" Or seldev = "EX3200-24T" Or seldev = "EX3200-24P" Or seldev = "EX8200-48T" Or seldev = "EX8200-48T-ES" Or seldev = "EX8200-48F" Or seldev = "EX8200-48F-ES" Or seldev = "EX8200-48PL" Or seldev = "EX8200-48TL") Then
                    strico = App_path() & "\switch.ico"
                ElseIf (seldev = "PC") Then
                    strico = App_path() & "\Pc04.ico"
                End If
                useddev(2, tmpi) = seldev
                useddev(3, tmpi) = devicenet
                useddev(4, tmpi) = strico
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
                rec = tmpi
                picmove = True
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finishes a new connection, where lbl_dev is the clicked target slot and fromdevice names the
    ''' source. Each end gets its label placed toward the other end and a linestart_endx row: stx
    ''' True for the source end, endx True for the target end. Both rows use ln, the number of the
    ''' last line in Line1.
    ''' </summary>
    Private Sub condfor_clkin_true(ByVal xcord As Integer, ByVal ycord As Integer, ByVal lbl_dev As Integer)
        ''Line numbers or Line's are referred in terms of connection
        Dim tmpj As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim tmpi As Integer
        Dim strcon As String
        Dim strint As String
        Dim strfrom As String

        strcon = condev
        strint = selinterface
        strfrom = fromdevice
        ' Finds the source slot; with no match, tmpj ends at dv + 1.
        For tmpj = 0 To dv
            If (useddev(3, tmpj) <> "") Then
                If (useddev(3, tmpj) = strfrom) Then
                    Exit For
                End If
            End If
        Next
        X1 = xcord
        Y1 = ycord
        If (new_connection = True) Then
            drawlbl_move(ln, lbl_dev, tmpj, strint, X1, Y1, fromdevice, frominterface)
            Call update_linestart_endx(ln, strcon, False, True, selinterface)
        End If
        strcon = fromdevice
        strint = frominterface
        X1 = useddev(0, tmpj)
        Y1 = useddev(1, tmpj)
        If (new_connection = True) Then
            drawlbl_move(ln, tmpj, lbl_dev, strint, X1, Y1, condev, selinterface)
            Call update_linestart_endx(ln, strcon, True, False, frominterface)
        End If
    End Sub
    ''' <summary>
    ''' Adds one linestart_endx row. The Booleans and the line number are written as text into the
    ''' SQL. The two ? markers are filled by position, so the host name must be added before the
    ''' interface name.
    ''' </summary>
    Private Sub update_linestart_endx(ByVal line_no As Integer, ByVal strhost_name As String, ByVal blnstx As Boolean, ByVal blnendx As Boolean, ByVal strintname As String)
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("insert into linestart_endx (hostname,stx,endx,lineno,interface_name) values(?," & blnstx & "," & blnendx & "," & line_no & ",?)", con)
        cmd.Parameters.AddWithValue("@hostname", If(strhost_name, ""))
        cmd.Parameters.AddWithValue("@interface_name", If(strintname, ""))
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Finds the device whose 30 by 30 box holds the click. If it has free interfaces of media
    ''' category int_cat, it leaves connection mode and shows frminterfaces listing them. Returns
    ''' found#slot, where found is True only when the dialog was shown; the slot stays 0 if no
    ''' device was hit.
    ''' </summary>
    Private Function conmove_istrue(ByVal xcord As Integer, ByVal ycord As Integer) As String
        Dim tmpi As Integer
        Dim devidx As Integer
        Dim gotit As Boolean = False
        Dim tmpnx As Integer
        Dim tmpny As Integer

        Dim no_ints As Integer
        Dim gotinterface As Boolean
        gotinterface = False
        For devidx = 0 To dv
            If (useddev(0, devidx) <> "" And useddev(1, devidx) <> "") Then
                If ((xcord >= useddev(0, devidx) And xcord <= (useddev(0, devidx) + 30)) And (ycord >= useddev(1, devidx) And ycord <= (useddev(1, devidx)) + 30)) Then
                    tmpnx = useddev(0, devidx) + 30
                    tmpny = useddev(1, devidx) + 15
                    tmpi = devidx
                    no_ints = add_interfacesto_listbox(tmpi)
                    ' With no free interface the loop ends and found stays False, though the slot
                    ' index is still returned.
                    If (no_ints = 0) Then
                        MsgBox("There are no free interfaces for this device", MsgBoxStyle.Critical)
                        booldoinvoke = False
                        picnetwork.Invalidate()
                        picnetwork.Refresh()

                        Exit For
                    Else

                        endcon = True
                        conmove = False
                        gotinterface = True
                        Dim f As New frminterfaces
                        Dim datareader3 As OleDbDataReader
                        Dim cmd2 As OleDbCommand

                        Dim strint_names As String = ""

                        ' Same filter as add_interfacesto_listbox: unconnected interfaces of this
                        ' host in category int_cat whose todevice is not NA. Column 0 of each row
                        ' becomes a list entry.
                        cmd2 = New OleDbCommand("select * from IP_Info where hostname = ? and connected = false and media_cat = ? and todevice <> 'NA' ", con)
                        cmd2.Parameters.AddWithValue("@hostname", If(useddev(3, tmpi), ""))
                        cmd2.Parameters.AddWithValue("@media_cat", If(int_cat, ""))
                        datareader3 = cmd2.ExecuteReader()
                        condev = useddev(3, tmpi)
                        While datareader3.Read()
                            strint_names = datareader3(0)
                            f.lstFreeInterfaces.Items.Add(strint_names)
                        End While
                        datareader3.Close()
                        booldoinvoke = False
                        picnetwork.Invalidate()
                        picnetwork.Refresh()
                        ' The dialog is modal, so the function returns only after it closes.
                        f.ShowDialog()
                        f.Dispose()

                    End If
                    Exit For
                End If
            End If
            ' Reached only for devices that were not hit, so conmove is set back to True until a
            ' hit turns it off and exits the loop. With no hit, it ends True.
            conmove = True
        Next
        conmove_istrue = gotinterface & "#" & tmpi
    End Function
    ''' <summary>
    ''' Counts the rows the free-interface query returns for slot tmpi, without filling any list. As
    ''' a side effect, it sets condev to that slot's host name.
    ''' </summary>
    Private Function add_interfacesto_listbox(ByVal tmpi As Integer) As Integer
        Dim cmdlist1 As OleDbCommand
        Dim readerlist1 As OleDbDataReader
        Dim strint_names As String = ""
        Dim no_ints As Integer
        cmdlist1 = New OleDbCommand("select * from IP_Info where hostname = ? and connected = false and media_cat = ? and todevice <> 'NA' ", con)
        cmdlist1.Parameters.AddWithValue("@hostname", If(useddev(3, tmpi), ""))
        cmdlist1.Parameters.AddWithValue("@media_cat", If(int_cat, ""))
        readerlist1 = cmdlist1.ExecuteReader()
        condev = useddev(3, tmpi)
        no_ints = 0
        Do While readerlist1.Read()
            no_ints = no_ints + 1
        Loop
        readerlist1.Close()
        Return no_ints
    End Function
    ''' <summary>
    ''' Fills a new frminterfaces list with the interface type of each ip row of this host that has
    ''' entries in sub_int_det. Returns True if the join returned any row, otherwise False.
    ''' </summary>
    Private Function add_subinterfaceto_listbox(ByVal tmpi As Integer) As Boolean
        Dim cmdlistsub As OleDbCommand
        Dim readerlistsub As OleDbDataReader
        Dim f As New frminterfaces
        Dim datareader3 As OleDbDataReader
        Dim index As Integer
        index = 0
        Dim blnadded As Boolean
        cmdlistsub = New OleDbCommand("SELECT [sub_int_det].ref FROM  ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].[hostname] = ?  order by ref ", con)
        cmdlistsub.Parameters.AddWithValue("@hostname", If(useddev(3, tmpi), ""))
        readerlistsub = cmdlistsub.ExecuteReader()
        Dim refint As Integer
        While readerlistsub.Read()
            blnadded = True
            ' Rows come sorted by ref, so comparing with the previous ref adds each ref once.
            ' Because index starts at 0, a ref of 0 is never looked up.
            If (index <> readerlistsub(0)) Then
                refint = readerlistsub(0)
                cmdlistsub = New OleDbCommand("SELECT interfacetype FROM ip where ip_index = " & refint, con)
                datareader3 = cmdlistsub.ExecuteReader()
                If datareader3.Read() Then
                    f.lstFreeInterfaces.Items.Add(datareader3(0))
                End If
                datareader3.Close()
                index = refint
            End If
        End While
        readerlistsub.Close()
        Return blnadded
    End Function

End Class
