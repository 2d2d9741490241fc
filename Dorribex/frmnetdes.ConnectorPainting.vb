' Loads a saved network diagram file into the form and the database, then redraws its connector
' lines, device list, interface labels and description on picnetwork; it also removes a device's
' connections. procto_openconf clears state with pgmexit, rebuilds linestart_endx from the file,
' then calls paintpic. When pic_refresh is False, paintpic empties Line1 before
' procto_paintconnectors and procto_loadinterfaces run. Line1 holds the LineShape connectors and
' ln counts the filled slots; create_linecontrol fills Line1(ln) and grows the array by one. Line
' numbers stored in IP_Info and linestart_endx are 1-based, so line n is Line1(n - 1), and each
' repaint sets booldoinvoke to False before Invalidate and Refresh.
Imports System.Data.OleDb
Imports System.IO
Imports System.Collections.Generic
Imports Microsoft.VisualBasic.PowerPacks
Partial Public Class frmnetdes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the connected lines of the device in devicenet, one per row of the outer reader. For
    ''' each line the shape is dropped from Line1, the far end's IP_Info row is reset to
    ''' unconnected, and this end's row and the line's linestart_endx rows are deleted. Higher line
    ''' numbers then move down by one in both tables so they keep matching Line1 indexes.
    ''' </summary>
    Private Sub procto_remcon()
        Dim cmd As New OleDbCommand("select * from IP_info where hostname = ? and connected = true and lineno <> 0 order by lineno ", con)
        cmd.Parameters.AddWithValue("@hostname", devicenet)
        Dim dtr As OleDbDataReader = cmd.ExecuteReader
        Dim dtr1 As OleDbDataReader
        Dim a As Integer
        Dim strmenudev, strhostnm, strdestdev, strdestintf As String

        Dim arr As Integer
        While dtr.Read()
            ' The same query is run again on each pass and only its first row is used, so each
            ' pass takes the lowest line number still connected after the previous pass deleted
            ' and renumbered rows.
            cmd = New OleDbCommand("select * from IP_Info where hostname = ? and connected = true and lineno <> 0 order by lineno ", con)
            cmd.Parameters.AddWithValue("@hostname", devicenet)
            dtr1 = cmd.ExecuteReader
            dtr1.Read()
            ' Column 7 is used below as the line number of this connection; 0 means no line and
            ' the row is skipped.
            a = dtr1.Item(7)
            strmenudev = dtr1.Item(0)

            If a = 0 Then
            Else
                move_drawint(a, devicenet)
                If Not (arr > 2) Then

                    move_drawint(a, devicenet)
                    Dim in_loop As Integer
                    ' Closes the gap left by line a by copying each later shape one slot down;
                    ' line a sits in Line1(a - 1). With ln = 4 and a = 2, Line1(2) goes to
                    ' Line1(1) and Line1(3) to Line1(2), which leaves Line1(3) as a duplicate of
                    ' the last line.
                    For lno As Integer = a To ln - 1
                        in_loop = lno - 1
                        If Not Line1(in_loop + 1) Is Nothing Then
                            Line1(in_loop).X1 = Line1(in_loop + 1).X1
                            Line1(in_loop).X2 = Line1(in_loop + 1).X2
                            Line1(in_loop).Y1 = Line1(in_loop + 1).Y1
                            Line1(in_loop).Y2 = Line1(in_loop + 1).Y2
                            Line1(in_loop).BorderColor = Line1(in_loop + 1).BorderColor
                            Line1(in_loop).BorderWidth = Line1(in_loop + 1).BorderWidth
                        End If
                    Next
                    booldoinvoke = False
                    picnetwork.Invalidate()
                    picnetwork.Refresh()
                    ' The duplicated last shape is removed from the container and the array
                    ' shrinks by one, so ln and the array size stay in step.
                    If ln <> 0 Then
                        ShapeCon.Shapes.Remove(Line1(ln - 1))
                        Line1(ln - 1).Visible = False
                        Line1(ln - 1).Name = ""
                        ln = ln - 1
                        ReDim Preserve Line1(UBound(Line1) - 1)
                    End If
                    ' The far end is read before dtr1 is closed, because its values can no longer
                    ' be read once it closes.
                    strhostnm = dtr1.Item("todevice")
                    strdestintf = dtr1.Item("tointerface")
                    dtr1.Close()

                    ' Resets the other device's interface so it shows as free: 'UA' replaces the
                    ' peer and the label position becomes 0,0, which procto_loadinterfaces skips.
                    cmd = New OleDbCommand("UPDATE IP_Info SET connected = False,todevice = 'UA',tointerface = 'UA',lineno = 0,label_x = 0,label_y = 0 where hostname = ? and mediatype = ? ", con)
                    cmd.Parameters.AddWithValue("@hostname", strhostnm)
                    cmd.Parameters.AddWithValue("@mediatype", strdestintf)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDbCommand("delete * from IP_Info where hostname = ? and lineno = " & a & " ", con)
                    cmd.Parameters.AddWithValue("@hostname", devicenet)
                    cmd.ExecuteNonQuery()
                    ' Every row above line a moves down one number, in step with the shapes
                    ' shifted in Line1.
                    cmd = New OleDbCommand("UPDATE IP_Info SET lineno = lineno - 1 where lineno > 0 and lineno > " & a, con)
                    cmd.ExecuteNonQuery()
                    ' The line's two ends go the same way, as Remove Connection does for them.
                    cmd = New OleDbCommand("delete * from linestart_endx where lineno = ?", con)
                    cmd.Parameters.AddWithValue("@lineno", a)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDbCommand("UPDATE linestart_endx SET lineno = lineno - 1 where lineno > ?", con)
                    cmd.Parameters.AddWithValue("@lineno", a)
                    cmd.ExecuteNonQuery()
                End If
            End If

        End While

        dtr.Close()
    End Sub

	''' <summary>
	''' Repaints the diagram from strfname. When pic_refresh is False the connector array is reset
	''' to one empty slot with ln = 0, so lines are rebuilt from the file; otherwise the existing
	''' lines are kept.
	''' </summary>
	Private Sub paintpic(Optional ByVal strfname As String = "")

		If pic_refresh = False Then
			ln = 0
			ReDim Line1(0)
		End If
		procto_paintconnectors(strfname)
        procto_loadinterfaces()
    End Sub

    ''' <summary>
    ''' Collects a label for each connected interface as "mediatype#x#y"; for example, mediatype fe0
    ''' with its label at 120, 45 gives "fe0#120#45". Rows whose label_x is 0 are skipped, including
    ''' interfaces reset by procto_remcon. strint_text always ends with one empty slot, since it is
    ''' grown after each entry.
    ''' </summary>
    Private Sub procto_loadinterfaces()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strinttext, strmdev As String
        Dim xpos, ypos As Integer
        Dim intin As Integer
        ReDim strint_text(0)
        cmd = New OleDbCommand("SELECT mediatype,label_x,label_y from IP_Info where connected = true", con)
        dr = cmd.ExecuteReader
        While dr.Read
            If dr(1) <> 0 Then
                strmdev = dr(0)
                xpos = dr(1)
                ypos = dr(2)
                strinttext = strmdev
                strint_text(UBound(strint_text)) = strinttext & "#" & xpos & "#" & ypos
                ReDim Preserve strint_text(UBound(strint_text) + 1)
            End If
        End While
        dr.Close()

        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub

    ''' <summary>
    ''' Rebuilds the diagram from fname and the database, but only when pic_refresh is False. It
    ''' loads the connector lines from the file's &lt;connectors&gt; section, the useddev table from
    ''' the hostnames/devicetemplate join, the three &lt;deviceindex&gt; values and the description
    ''' text. A missing file skips the file parts, but the device table is still loaded.
    ''' </summary>
    Private Sub procto_paintconnectors(ByVal fname As String)

        Dim dtr2 As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strline As String
        Dim strlbl As String

		If pic_refresh = False Then
			If File.Exists(fname) Then
				Dim fsline As New FileStream(fname, FileMode.Open, FileAccess.Read)
				Dim str1line As New StreamReader(fsline)
				ln = 0
				' Each connector is five trimmed lines: X1, X2, Y1, Y2, then a colour name. The
				' inner loop reads records to the end of the file, so every line after
				' <connectors> is treated as part of a record, and CInt throws on a non-numeric
				' line.
				Do While str1line.Peek <> -1
					strline = str1line.ReadLine
					strline = Trim(strline)
					If strline = "<connectors>" Then
						Do While str1line.Peek <> -1
							strline = str1line.ReadLine
							strline = Trim(strline)
							create_linecontrol()

                            Line1(ln).X1 = CInt(strline)

							'putting X2 of the line
							strline = str1line.ReadLine
							strline = Trim(strline)
							Line1(ln).X2 = CInt(strline)

							'putting Y1 of the line
							strline = str1line.ReadLine
							strline = Trim(strline)
							Line1(ln).Y1 = CInt(strline)

							'putting y2 of the line
							strline = str1line.ReadLine
							strline = Trim(strline)
							Line1(ln).Y2 = CInt(strline)


							strline = str1line.ReadLine
							strline = Trim(strline)
							' ln only advances for one of the four known colours; otherwise the
							' next record is written into the same Line1 slot.
							If strline = "Black" Or strline = "Green" Or strline = "DarkBlue" Or strline = "Red" Then
                                procto_assignbordercolorto_line(strline)
                                ln = ln + 1

                            End If

                        Loop

                    End If

                Loop
                str1line.Close()
            End If

            cmd = New OleDbCommand("SELECT [devicetemplate].[device], [hostnames].[hostname], [hostnames].[xpos], [hostnames].[ypos] FROM devicetemplate INNER JOIN hostnames ON [devicetemplate].[Sno]=[hostnames].[devtempid]", con)

            dr = cmd.ExecuteReader
            Dim a As Integer

            ' Counts the join's rows first so useddev can be sized. ReDim Preserve may only change
            ' the last dimension, which is why the row index comes second. With 3 devices useddev
            ' becomes (4, 3), and column 3 stays unused.
            dv = 0
            While dr.Read
                dv = dv + 1
            End While
            dr.Close()
            ReDim Preserve useddev(4, dv)

            a = 0
            cmd = New OleDbCommand("SELECT [devicetemplate].[device], [hostnames].[hostname], [hostnames].[xpos], [hostnames].[ypos] FROM devicetemplate INNER JOIN hostnames ON [devicetemplate].[Sno]=[hostnames].[devtempid]", con)

            dr = cmd.ExecuteReader
            ' In useddev, rows 0 and 1 hold x and y, row 2 the device model, row 3 the hostname
            ' and row 4 the icon path filled by the next query. None of the three queries has an
            ' ORDER BY, so column a refers to one device only if the join returns rows in the same
            ' order each time.
            While dr.Read()
                useddev(0, a) = dr.Item(2)
                useddev(1, a) = dr.Item(3)
                useddev(2, a) = dr.Item(0)
                useddev(3, a) = dr.Item(1)

                a = a + 1
            End While
            dr.Close()
            'makely codding to assign icon according to the device type 
            a = 0
            cmd = New OleDbCommand("SELECT devicetemplate.device, hostnames.hostname, hostnames.xpos, hostnames.ypos " &
                              "FROM devicetemplate INNER JOIN hostnames ON devicetemplate.Sno = hostnames.devtempid", con)

            dr = cmd.ExecuteReader

            While dr.Read()


                ' The model name picks the router, switch or PC icon from the application folder;
                ' a model in none of the lists keeps the strico set for the previous row.
                If dr.Item(0) = "J2320" Or dr.Item(0) = "J2350" Or dr.Item(0) = "J4350" Or dr.Item(0) = "J6350" Or dr.Item(0) = "M7i" Or dr.Item(0) = "M10i" Or dr.Item(0) = "SRX100" Or dr.Item(0) = "SRX110" Or dr.Item(0) = "SRX210" Or dr.Item(0) = "SRX220" Or dr.Item(0) = "SRX240" Or dr.Item(0) = "SRX550" Or dr.Item(0) = "SRX650" Then
                    strico = App_path() & "\" & "router.ico"

                ElseIf dr.Item(0) = "EX2200-24T-4G" Or dr.Item(0) = "EX2200-24P-4G" Or dr.Item(0) = "EX3200-24T" Or dr.Item(0) = "EX3200-24P" Or dr.Item(0) = "EX8200-48T" Or dr.Item(0) = "EX8200-48T-ES" Or dr.Item(0) = "EX8200-48F" Or dr.Item(0) = "EX8200-48F-ES" Or dr.Item(0) = "EX8200-48PL" Or dr.Item(0) = "EX8200-48TL" Then
                    strico = App_path() & "\" & "switch.ico"
                ElseIf dr.Item(0) = "PC" Then
                    strico = App_path() & "\" & "Pc04.ico"
                End If


                useddev(4, a) = strico
                a = a + 1

            End While
            dr.Close()

            If File.Exists(fname) Then
                Dim fs2 As New FileStream(fname, FileMode.Open, FileAccess.Read)
                Dim str As New StreamReader(fs2)
                Do While str.Peek <> -1
                    strline = str.ReadLine
                    strline = Trim(strline)
                    ' Only the first <deviceindex> section is read, as three integers stored in r,
                    ' s and p in that order.
                    If strline = "<deviceindex>" Then
                        strline = str.ReadLine
                        strline = Trim(strline)
                        r = CInt(strline)
                        strline = str.ReadLine
                        strline = Trim(strline)
                        s = CInt(strline)
                        strline = str.ReadLine
                        strline = Trim(strline)
                        p = CInt(strline)
                        Exit Do
                    End If
                Loop
                str.Close()
            End If
            txtnetdes.Text = ""

            If File.Exists(fname) Then
                Dim fsdes As New FileStream(fname, FileMode.Open, FileAccess.Read)
                Dim strdes As New StreamReader(fsdes)
                Do While strdes.Peek <> -1
                    strline = strdes.ReadLine
                    strline = Trim(strline)
                    ' The first line after <description> may carry "description#label", which
                    ' checkfornetlable splits; the remaining lines up to <connectors> are each
                    ' appended after a line break.
                    If strline = "<description>" Then
                        Exit Do
                    End If
                Loop

                strline = strdes.ReadLine
                strline = Trim(strline)
                If strline <> "<connectors>" Then

                    strlbl = strline
                    checkfornetlable(strlbl)

                End If
                Do While strdes.Peek <> -1
                    strline = strdes.ReadLine
                    strline = Trim(strline)
                    If strline = "<connectors>" Then
                        Exit Do
                    End If
                    txtnetdes.Text = txtnetdes.Text & vbCrLf & strline
                Loop
                strdes.Close()

                ' Either the saved placeholder text or an empty description leaves init_txtclk
                ' False, and an empty one is filled with the placeholder.
                If txtnetdes.Text = "Please enter the Description of the Network here" & vbCrLf Then
                    init_txtclk = False
                End If

                If txtnetdes.Text = "" Then
                    txtnetdes.Text = "Please enter the Description of the Network here" & vbCrLf
                    init_txtclk = False
                End If

            End If
        End If

		booldoinvoke = False
		picnetwork.Invalidate()
		picnetwork.Refresh()
	End Sub

    ''' <summary>
    ''' Creates the shape in Line1(ln) and styles it by the connection type in seldev. Line1 must
    ''' already have a slot at index ln, and the closing ReDim adds the slot for the next call. Fast
    ''' Ethernet, T1 and E1 keep the default width, and an unknown seldev also keeps the default
    ''' colour. On an exception the message is shown and the array is not grown.
    ''' </summary>
    Private Sub create_linecontrol()
        Try
            ' One container is created on first use and shared by every line.
            If ShapeCon Is Nothing OrElse ShapeCon.IsDisposed Then
                ShapeCon = New ShapeContainer
                ShapeCon.Name = "shapecon1"
                ShapeCon.Parent = Me.picnetwork
            End If


            'Load new Line and set its Visible property to True
            Line1(ln) = New LineShape
            ' Names are 1-based, so Line1(0) is "Lines1", matching the stored line numbers.
            Line1(ln).Name = "Lines" & ln + 1
            Line1(ln).Parent = ShapeCon
            Line1(ln).Visible = True
            If seldev = "Serial" Then
                Line1(ln).BorderColor = Color.Green
                Line1(ln).BorderWidth = 2
            ElseIf seldev = "Gigabit Ethernet" Or seldev = "Ethernet" Then
                Line1(ln).BorderColor = Color.Black
                Line1(ln).BorderWidth = 3
            ElseIf seldev = "Fast Ethernet" Then
                Line1(ln).BorderColor = Color.Black

            ElseIf seldev = "T1" Then
                Line1(ln).BorderColor = Color.DarkBlue
            ElseIf seldev = "E1" Then
                Line1(ln).BorderColor = Color.DarkBlue
            ElseIf seldev = "T3" Then
                Line1(ln).BorderColor = Color.DarkBlue
                Line1(ln).BorderWidth = 2
            ElseIf seldev = "E3" Then
                Line1(ln).BorderColor = Color.DarkBlue
                Line1(ln).BorderWidth = 2
            ElseIf seldev = "Sonet" Then
                Line1(ln).BorderColor = Color.Red
                Line1(ln).BorderWidth = 2
            End If
            Line1(ln).BringToFront()
            ShapeCon.BringToFront()
            ReDim Preserve Line1(UBound(Line1) + 1)

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a colour read from the file to Line1(ln), using width 2 for all four colours. This
    ''' replaces the width create_linecontrol set from seldev, for example 3 for Ethernet. Any other
    ''' name leaves the line unchanged.
    ''' </summary>
    Private Sub procto_assignbordercolorto_line(ByVal strlinebordercolor As String)
        If strlinebordercolor = "Black" Then
            Line1(ln).BorderColor = Color.Black
            Line1(ln).BorderWidth = 2
        ElseIf strlinebordercolor = "Green" Then
            Line1(ln).BorderColor = Color.Green
            Line1(ln).BorderWidth = 2
        ElseIf strlinebordercolor = "DarkBlue" Then
            Line1(ln).BorderColor = Color.DarkBlue
            Line1(ln).BorderWidth = 2
        ElseIf strlinebordercolor = "Red" Then
            Line1(ln).BorderColor = Color.Red
            Line1(ln).BorderWidth = 2
        End If


    End Sub
    ''' <summary>
    ''' Splits at the first "#": "Core net#Lab 1" puts "Core net" in the description and "Lab 1" in
    ''' the label. Without "#" the whole text becomes the description and the label is untouched.
    ''' </summary>
    Private Sub checkfornetlable(ByVal strds As String)
        Dim ChrP As Integer


        ChrP = InStr(strds, "#")
        If ChrP > 0 Then
            txtnetdes.Text = Mid(strds, 1, ChrP - 1)
            txtnetlabel.Text = Mid(strds, ChrP + 1)
        Else
            txtnetdes.Text = strds
        End If
    End Sub
    Private Sub cmdopenconffile_Click(sender As System.Object, e As System.EventArgs) Handles cmdopenconffile.Click
        procto_openconf()
    End Sub
    Private Sub mnuopenconfig_Click(sender As System.Object, e As System.EventArgs) Handles mnuopenconfig.Click
        procto_openconf()
    End Sub
    ''' <summary>
    ''' Cancelling the dialog leaves strfile empty and nothing changes. Otherwise the steps run in
    ''' order: tables and counters are cleared, the old lines are taken out of ShapeCon, opennetmap
    ''' runs, linestart_endx is reloaded from the file, and paintpic runs with pic_refresh False so
    ''' the connectors are rebuilt. ln is not reset here; paintpic does that.
    ''' </summary>
    Private Sub procto_openconf()
        Dim opnsrc As New OpenFileDialog
        Dim strfile As String = ""
        opnsrc.Filter = "netmap(*.dgm)|*.dgm"
        opnsrc.InitialDirectory = App_path() & "\user_conf\"
        opnsrc.Title = "Open Network File"

        If opnsrc.ShowDialog() = DialogResult.OK Then
            strfile = opnsrc.FileName
        End If
        If strfile <> "" Then
            ReDim useddev(4, 0)
            init_txtclk = True
            init_txtclk1 = True
            picedit = True
            pgmexit()

            picnetwork.Image = Nothing
            pic_refresh = False
            ' ShapeCon must exist when ln is above 0; it is created along with the first line.
            For a As Integer = 0 To ln - 1
                ShapeCon.Shapes.Remove(Line1(a))
                Line1(a).Visible = False
                Line1(a).Name = ""

            Next

            opennetmap(strfile)

            line_startendx_fromfile(strfile)
            picnetwork.Image = Nothing
            paintpic(strfile)
        End If
    End Sub
    ''' <summary>
    ''' Clears the design before a saved one is loaded, as New does. The lines, ln and the edit
    ''' flags are left to procto_openconf, and paintpic reloads dv, r, s and p.
    ''' </summary>
    Private Sub pgmexit()
        delete_tableentries()
        dv = 0
        rec = 0
        nodeclick = False
        ReDim strint_text(0)
    End Sub
    ''' <summary>
    ''' Replaces every row of linestart_endx with the records between the
    ''' &lt;line_startendpoint_inforamtion&gt; header and &lt;deviceindex&gt;. Each record holds one
    ''' value per line in the table's column order and ends with a line starting with "EOR". If the
    ''' header is missing, the file is read to its end and the table is left empty.
    ''' </summary>
    Private Sub line_startendx_fromfile(ByVal strfilename As String)
        Dim strline, strfield As String
        Dim str_insrt As String = ""
        Dim cmd As OleDbCommand
        Dim dtr As OleDbDataReader
        Dim str_fldnm As String = ""
        Dim strinsrtval As String = ""
        Dim a As Integer
        Dim strtype() As String
        Dim chre, d As Integer
        Dim insrtvals As New List(Of Object)

        Dim fs1 As New FileStream(strfilename, FileMode.Open, FileAccess.Read)
        Dim str1 As New StreamReader(fs1)
        While str1.Peek <> -1
            strline = str1.ReadLine
            strline = Trim(strline)
            If strline = "<line_startendpoint_inforamtion>" Then
                Exit While
            End If
        End While
        cmd = New OleDbCommand("select * from linestart_endx", con)


        ' The column names and types come from the reader's schema, which is available even when
        ' the table has no rows.
        dtr = cmd.ExecuteReader
        dtr.Read()
        d = dtr.FieldCount - 1
        ReDim strtype(d)
        For a = 0 To d

            strfield = dtr.GetName(a)
            str_fldnm = str_fldnm & strfield & ","
            strtype(a) = dtr.GetFieldType(a).ToString
        Next
        dtr.Close()
        str_fldnm = Microsoft.VisualBasic.Left(str_fldnm, Len(str_fldnm) - 1)


        chre = 0
        cmd = New OleDbCommand("delete * from linestart_endx", con)
        cmd.ExecuteNonQuery()

        While str1.Peek <> -1
            strline = str1.ReadLine
            strline = Trim(strline)
            If strline = "<deviceindex>" Then
                Exit While
            End If

            ' InStr returns 1 only when the line starts with "EOR". With columns a, b, c and lines
            ' "5", "10", "20", "EOR", the command becomes insert into linestart_endx(a,b,c)
            ' values(?,?,?) with the three converted values. OleDb binds ? markers by position, so
            ' the parameter names do not matter.
            Dim chrp As Integer = InStr(strline, "EOR")
            If chrp = 1 Then
                str_insrt = Microsoft.VisualBasic.Left(str_insrt, Len(str_insrt) - 1)
                cmd = New OleDbCommand("insert into linestart_endx(" & str_fldnm & ") values(" & str_insrt & ")", con)
                For i As Integer = 0 To insrtvals.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, insrtvals(i))
                Next
                cmd.ExecuteNonQuery()
                str_insrt = ""
                insrtvals.Clear()

                chre = 0
            Else
                ' chre selects the column type for the value, so a record with more values than
                ' columns throws here.
                insrtvals.Add(linefield_value(strline, strtype(chre)))
                str_insrt = str_insrt & "?" & ","
                chre = chre + 1
            End If

        End While
        str1.Close()
    End Sub
    ''' <summary>
    ''' Converts a field's text to the column type named by its full name, such as System.Int32. A
    ''' name that Type.GetType cannot resolve, or String, returns the text unchanged, and empty text
    ''' for any other type becomes DBNull. Otherwise Convert.ChangeType parses it with the current
    ''' culture: "12" for System.Int32 gives 12, and unparseable text throws.
    ''' </summary>
    Private Function linefield_value(ByVal strval As String, ByVal strfieldtype As String) As Object
        Dim t As Type = Type.GetType(strfieldtype)
        If t Is Nothing OrElse t Is GetType(String) Then Return strval
        If strval = "" Then Return DBNull.Value
        Return Convert.ChangeType(strval, t)
    End Function
End Class
