''' <summary>
''' Shows a network diagram image and lets the user pick a device, either from a drop-down list or
''' by clicking the device's area on the picture, then records that device in shared globals and
''' closes. Load restores the window bounds, loads the image and, for a diagram that is not opened
''' (gblnopenexp False), first copies device rectangles from the diagram file into the
''' netdgm_devcoord table. Mouse handlers hit-test the pointer against that table, or against the
''' hostnames table when gblnopenexp is True. user_System_devices_map links each system name in row
''' 0 to the display name in row 1 at the same column. Two close flags tell FormClosing whether a
''' device was chosen, and it reports this to the caller through gblnnetdgmclose.
''' </summary>
Public Class frmNetdgm

    ''' <summary>
    ''' Set by the Close button so FormClosing reports the form as closed without a selection.
    ''' </summary>
    Dim blncloseclk As Boolean = False
    ''' <summary>
    ''' Set when a device has been chosen; FormClosing then sets gblnnetdgmclose to False and clears
    ''' this flag.
    ''' </summary>
    Dim blnselcloseclk As Boolean = False
    ''' <summary>
    ''' Text after the first '#' in the network description; a non-empty value makes the label row
    ''' visible.
    ''' </summary>
    Dim strnetlabel As String
    Dim strnetdes As String
    ''' <summary>
    ''' Shared by all instances, so the hand cursor is built from the resource only once.
    ''' </summary>
    Shared curhand As Cursor
    ''' <summary>
    ''' Builds the cursor on first use and returns the cached one after that.
    ''' </summary>
    Private Function hand_cursor() As Cursor
        If curhand Is Nothing Then
            Using memStream As New System.IO.MemoryStream(My.Resources.Hand)
                curhand = New Cursor(memStream)
            End Using
        End If
        Return curhand
    End Function
    Private Sub cboDevicelist_DropDownClosed(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Ends the dialog with sel_dev, a display name, as the chosen device. For sel_dev "R1" it sets
    ''' user_host to "user@R1" and cli_prompt to "user@R1&gt;". If no Device row or map entry
    ''' matches, dev_used_ind, device_cat and system_device keep their earlier values.
    ''' </summary>
    Private Sub procto_seldev_andexit(ByVal sel_dev As String)
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader

        user_device = sel_dev
        ' The Device table is keyed by the display name; columns 0 and 1 supply dev_used_ind and
        ' device_cat.
        cmd = New OleDb.OleDbCommand("select * from Device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", If(user_device, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            dev_used_ind = rdr(0)
            device_cat = rdr(1)
        End If
        rdr.Close()

        ' Reverse lookup from the display name in row 1 to the system name in row 0.
        For i = 0 To user_System_devices_map.GetUpperBound(1) - 1
            If user_System_devices_map(1, i) = user_device Then
                system_device = user_System_devices_map(0, i)
                Exit For
            End If
        Next
        user_host = "user@" & user_device
        prompt = ">"
        mode = "om"
        cmd_banner = ""
        telnet_session = False
        cli_prompt = user_host & prompt
        ' This flag combination makes FormClosing report a selection (gblnnetdgmclose False)
        ' rather than a plain close.
        blnselcloseclk = True
        blncloseclk = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closing through the window frame leaves both flags False and counts as closing without a
    ''' selection. Each branch clears the flag it consumed, so the next close starts clean. Neither
    ''' button path leaves both flags True.
    ''' </summary>
    Private Sub frmNetdgm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If blnselcloseclk = False And blncloseclk = False Then
            gblnnetdgmclose = True
        ElseIf (blnselcloseclk = True And blncloseclk = False) Then
            blnselcloseclk = False
            gblnnetdgmclose = False
        ElseIf (blnselcloseclk = False And blncloseclk = True) Then
            blncloseclk = False
            gblnnetdgmclose = True
        End If
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' The steps run in order: window settings, diagram image, coordinate import when needed,
    ''' device list, then details for the first device and the description.
    ''' </summary>
    Private Sub frmNetdgm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim xstr As Integer
        Dim strdevname As String
        Dim strintname As String
        Dim strintip As String
        Dim strintmask As String
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim devno_str As String = ""
        Dim ndx_no As Integer
        Dim jd_str As String = ""
        Dim con_xstr As String = ""
        Dim no_of_devices As Integer = 0

        Call procto_restoreformsettings()
        gblnnetdgmclose = False
        xstr = InStrRev(ndgmpath, ".")
        ' Because the image is built from an in-memory copy of the bytes, no file handle stays
        ' open on ndgmpath.
        picnetdgm.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(ndgmpath)))
        ' A diagram opened this way (gblnopenexp True) is hit-tested against the hostnames table,
        ' so it needs no coordinate import.
        If gblnopenexp = False Then
            If strjfilepath <> "" Then
                Call fetchdevcoord_savetotable()
            End If
        End If

        txtNetDesc.Text = net_des
        no_of_devices = user_System_devices_map.GetUpperBound(1)
        ' Only columns with a non-empty display name become list entries, in map order.
        For ndx_no = 0 To no_of_devices - 1
            If user_System_devices_map(1, ndx_no) <> "" Then
                cboDevicelist.Items.Add(user_System_devices_map(1, ndx_no))
            End If
        Next
        ' Setting the index raises SelectedIndexChanged, which fills the detail list once. The
        ' Clear further down starts it again so the entries are not doubled.
        cboDevicelist.SelectedIndex = 0
        For ndx_no = 0 To no_of_devices - 1
            If user_System_devices_map(1, ndx_no) = cboDevicelist.Text Then
                devno_str = user_System_devices_map(0, ndx_no)
                jd_str = user_System_devices_map(1, ndx_no)
                Exit For
            End If
        Next

        ' The join is filtered by the system name from row 0, not by the display name shown in the
        ' list.
        cmd = New OleDb.OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip,interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(devno_str, ""))

        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            strdevname = rdr(0)
        End If
        rdr.Close()
        lstdevconfdet.Items.Clear()
        ' Unlike SelectedIndexChanged, Load adds the display-name header even when the device has
        ' no interface rows.
        lstdevconfdet.Items.Add(jd_str)

        cmd = New OleDb.OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip,interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(devno_str, ""))

        rdr = cmd.ExecuteReader

        ' Each interface adds three lines to the list: its name, its IPv4 address and its mask.
        While (rdr.Read)
            strintname = rdr(1)
            strintip = rdr(2)
            strintmask = rdr(3)
            lstdevconfdet.Items.Add("Interface: " & strintname)
            lstdevconfdet.Items.Add("IP Address: " & strintip)
            lstdevconfdet.Items.Add("Mask Address: " & strintmask)
        End While
        rdr.Close()

        ':accessing the IPV6 details for all routers 
        Call IPV6detailsfor_router(devno_str)

        Call condto_dispnetworkdes()
        Me.TopMost = True


    End Sub
    ''' <summary>
    ''' Adds IPv6 entries from IPV6_Info_pmt for the device's number. Rows are read as interface,
    ''' address and mask length. Rows whose address column is "UA" are skipped.
    ''' </summary>
    Private Sub IPV6detailsfor_router(ByVal selected_devname As String)

        Dim devno As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader

        ' An unknown name yields 0, so the query then matches rows whose ref is 0.
        devno = function_toretdevicenumber(selected_devname)
        cmd = New OleDb.OleDbCommand("select * from IPV6_Info_pmt where ref=" & devno, con)
        rdr = cmd.ExecuteReader
        Dim strint As String

        While (rdr.Read)
            strint = rdr(0)
            Dim IP6grtor8 As String = rdr(1)
            Dim IP6masklen As String = rdr(2)

            If IP6grtor8 <> "UA" Then
                lstdevconfdet.Items.Add("Interface: " & strint)
                lstdevconfdet.Items.Add("IPV6 Address: " & IP6grtor8)
                lstdevconfdet.Items.Add("Mask Address: " & IP6masklen)
            End If
        End While
        rdr.Close()

    End Sub
    ''' <summary>
    ''' Looks up dev_num by dev_name. When no row matches, the function returns 0, the Integer
    ''' default, because its result is never assigned.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer

        Dim cmd As OleDb.OleDbCommand
        Dim devnum As Integer
        Dim rdr As OleDb.OleDbDataReader

        cmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", con)
        cmd.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            devnum = rdr(0)
            function_toretdevicenumber = devnum
        End If
        rdr.Close()

    End Function
    ''' <summary>
    ''' Splits net_des into description text and label. It then sizes the two rows of
    ''' TableLayoutPanel2: 25 and 80 percent when a label exists, or 0 and 100 percent so the
    ''' description takes all the space.
    ''' </summary>
    Private Sub condto_dispnetworkdes()
        strnetdes = net_des
        Call checkfornetdes(strnetdes)
        txtNetDesc.Text = ""
        txtNetDesc.Text = strnetdes
        If strnetlabel <> "" Then
            lblnetlabel.Visible = True
            lblnetlabel.Text = strnetlabel

            TableLayoutPanel2.RowStyles.Item(0).SizeType = SizeType.Percent
            TableLayoutPanel2.RowStyles.Item(0).Height = 25
            TableLayoutPanel2.RowStyles.Item(1).SizeType = SizeType.Percent
            TableLayoutPanel2.RowStyles.Item(1).Height = 80

        Else

            TableLayoutPanel2.RowStyles.Item(0).SizeType = SizeType.Percent
            TableLayoutPanel2.RowStyles.Item(0).Height = 0
            TableLayoutPanel2.RowStyles.Item(1).SizeType = SizeType.Percent
            TableLayoutPanel2.RowStyles.Item(1).Height = 100
        End If

    End Sub
    ''' <summary>
    ''' Splits at the first '#', so "Core net#Lab A" gives description "Core net" and label "Lab A".
    ''' Without a '#' nothing is changed, and the caller has already put the whole text in
    ''' strnetdes.
    ''' </summary>
    Private Sub checkfornetdes(ByVal strdes As String)
        Dim xint As Integer
        xint = InStr(strdes, "#")
        If xint > 0 Then
            strnetdes = Mid(strdes, 1, xint - 1)
            strnetlabel = Mid(strdes, xint + 1)

        End If
    End Sub
    ''' <summary>
    ''' Reads the section after the "&lt;dev_coordinates&gt;" line in the file at strjfilepath and
    ''' replaces every row of netdgm_devcoord with it. Each line holds one field value, in the
    ''' table's column order. A line starting with "EOR" ends a record, and a blank line or the end
    ''' of the file ends the section. A record must have no more values than the table has columns.
    ''' </summary>
    Private Sub fetchdevcoord_savetotable()
        ' This code is part of saving the network diagram data to the Access table "netdgm_devcoord"
        'this is not needed when the Open is chosen from new server tab
        Dim i As Integer
        Dim arr() As String
        Dim f_lst As String = ""
        Dim v_lst As String = ""
        Dim fldvalstr As String
        Dim ndx As Integer
        Dim xstr As String = strjfilepath

        If System.IO.File.Exists(xstr) Then
            Using fs As New System.IO.FileStream(xstr, IO.FileMode.Open, IO.FileAccess.Read)
            Using sr As New System.IO.StreamReader(fs)

            ' Skips everything up to the section marker. Without the marker the reader reaches the
            ' end of the file and no rows are inserted, although the table is still emptied.
            While (sr.Peek <> -1)
                Dim reader As String
                reader = sr.ReadLine
                reader = Trim(reader)
                If reader = "<dev_coordinates>" Then
                    Exit While
                End If
            End While

            Dim cmd As OleDb.OleDbCommand
            Dim rdr As OleDb.OleDbDataReader
            Dim j, k, l As Integer
            cmd = New OleDb.OleDbCommand("select * from netdgm_devcoord", con)
            cmd.ExecuteNonQuery()
            ' Reads the table's schema: a comma-joined column list for the INSERT, and each
            ' column's .NET type name, such as "System.Int32", stored by position in arr.
            rdr = cmd.ExecuteReader
            Dim fieldname As String
            rdr.Read()

            ReDim arr(rdr.FieldCount - 1)
            For l = 0 To rdr.FieldCount - 1
                fieldname = rdr.GetName(l)
                f_lst = f_lst & fieldname & ","
                arr(l) = rdr.GetFieldType((l)).ToString()
            Next
            f_lst = Microsoft.VisualBasic.Left(f_lst, Len(f_lst) - 1)
            rdr.Close()
            j = 0
            Dim fldvals As New System.Collections.Generic.List(Of Object)
            ' The old contents are deleted only after the schema has been read, so the imported
            ' rows fully replace the earlier ones.
            cmd = New OleDb.OleDbCommand("delete * from netdgm_devcoord", con)
            cmd.ExecuteNonQuery()

            While (sr.Peek <> -1)
                Dim reader As String
                Dim index As Integer
                reader = sr.ReadLine
                reader = Trim(reader)

                If reader = "" Then Exit While

                index = InStr(reader, "EOR")

                ' InStr returns 1 only when the line starts with "EOR"; "EOR" elsewhere in a line
                ' is kept as an ordinary value.
                If index = 1 Then
                    v_lst = Microsoft.VisualBasic.Left(v_lst, Len(v_lst) - 1)
                    ' With three values collected, v_lst is "?,?,?" and the fldvals list is bound
                    ' in the same order, as OleDb positional parameters.
                    cmd = New OleDb.OleDbCommand("insert into netdgm_devcoord(" & f_lst & ") values(" & v_lst & ")", con)
                    For Each fldval As Object In fldvals
                        cmd.Parameters.AddWithValue("?", fldval)
                    Next
                    cmd.ExecuteNonQuery()
                    v_lst = ""
                    fldvals.Clear()
                    j = 0
                Else
                    ' j is the column position, so the value is converted to the type of column j;
                    ' it is reset to 0 after each record.
                    fldvals.Add(fieldvalue_fortype(reader, arr(j)))
                    v_lst = v_lst & "?,"


                    j = j + 1
                End If

            End While

            sr.Close()
            End Using
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Converts one text value to the column type named by strtype. For example "12" with
    ''' "System.Int32" becomes 12. An empty string becomes DBNull. Text that cannot be converted,
    ''' such as "abc", is returned unchanged.
    ''' </summary>
    Private Function fieldvalue_fortype(ByVal strval As String, ByVal strtype As String) As Object
        Dim fldtype As Type = Type.GetType(strtype)
        ' String columns, and type names that Type.GetType cannot resolve, keep the raw text.
        If fldtype Is Nothing OrElse fldtype Is GetType(String) Then Return strval
        If strval = "" Then Return DBNull.Value
        Try
            Return Convert.ChangeType(strval, fldtype)
        Catch ex As Exception
            Return strval
        End Try
    End Function
    ''' <summary>
    ''' Max "2" opens the form maximized, and "1" leaves the designer bounds. Any other value
    ''' applies the saved Left, Top, Width and Height, unless all four are empty.
    ''' </summary>
    Private Sub procto_restoreformsettings()
        'Note: Getting the settings from the registry for each form, if first time then displays 
        'the form in actual size, location and if maximized at any subsequent time
        'it loads in maximized mode as acquired from the registry
        Dim strleft As String = GetSetting("Juniper", "frmnetdgm", "Left", "")
        Dim strtop As String = GetSetting("Juniper", "frmnetdgm", "Top", "")
        Dim strwidth As String = GetSetting("Juniper", "frmnetdgm", "Width", "")
        Dim strheight As String = GetSetting("Juniper", "frmnetdgm", "Height", "")
        Dim strmax As String = GetSetting("Juniper", "frmnetdgm", "Max", "")
        If strmax = "" Then
            'the very first time, there is no form setting in registry and hence to ensure
            'minimal window is seen the height is in order
            Exit Sub
        Else
            If CDbl(strmax) = 2 Then
                Me.WindowState = FormWindowState.Maximized
            ElseIf CDbl(strmax) = 1 Then
            Else
                If strleft = "" And strtop = "" And strwidth = "" And strheight = "" Then
                    Exit Sub
                Else
                    Me.Left = CInt(strleft)
                    Me.Top = CInt(strtop)
                    Me.Width = CInt(strwidth)
                    Me.Height = CInt(strheight)

                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' A click inside a device's rectangle selects that device and closes the form. For a panel
    ''' with CtlLeft 100, CtlTop 40, width 60 and height 30, a click at (130,55) hits it and a click
    ''' at (170,55) does not.
    ''' </summary>
    Private Sub picnetdgm_MouseDown(sender As Object, e As MouseEventArgs) Handles picnetdgm.MouseDown
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim xdev As String
        Dim clickx, clicky As Single
        Dim xdevx As Single
        Dim xdevy As Single
        Dim xdevh As Single
        Dim xdevw As Single
        Dim ndx As Integer

        ndx = user_System_devices_map.GetUpperBound(1)
        clickx = e.X
        clicky = e.Y

        If gblnopenexp = False Then
            cmd = New OleDb.OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", con)
            rdr = cmd.ExecuteReader
            While (rdr.Read)
                xdevx = rdr("CtlLeft")
                xdevy = rdr("CtlTop")
                xdevh = rdr("CtlHeight")
                xdevw = rdr("CtlWidth")

                If clickx >= xdevx And clickx <= xdevx + xdevw And clicky >= xdevy And clicky <= xdevy + xdevh Then
                    ' Column 6 of the row holds the device's system name. It is changed to the
                    ' display name when the map has it, and otherwise passed on as is.
                    xdev = rdr(6)
                    For i = 0 To ndx - 1
                        If user_System_devices_map(0, i) = xdev Then
                            xdev = user_System_devices_map(1, i)
                            Exit For
                        End If
                    Next
                    Call procto_seldev_andexit(xdev)
                    Exit While
                End If
                ' This runs only for rows that miss. When nothing matches, the cursor ends as
                ' Default.
                picnetdgm.Cursor = Cursors.Default
            End While

            rdr.Close()
        ElseIf gblnopenexp = True Then
            Call check_thecoordinatesin_hostnamestable(clickx, clicky)
        End If

    End Sub
    ''' <summary>
    ''' Each hostnames row is treated as a fixed 50 by 50 box. Column 1 holds the system name, and
    ''' columns 2 and 3 hold the box's left and top.
    ''' </summary>
    Private Sub check_thecoordinatesin_hostnamestable(ByVal clickx As Single, ByVal clicky As Single)
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader

        Dim ndx As Integer
        Dim xdev As String
        Dim xdevx As Single
        Dim xdevy As Single
        ndx = user_System_devices_map.GetUpperBound(1)
        cmd = New OleDb.OleDbCommand("select * from hostnames", con)

        rdr = cmd.ExecuteReader
        While (rdr.Read)
            xdevx = rdr(2)
            xdevy = rdr(3)
            If clickx >= xdevx And clickx <= xdevx + 50 And clicky >= xdevy And clicky <= xdevy + 50 Then
                xdev = rdr(1)
                For i = 0 To ndx - 1
                    If user_System_devices_map(0, i) = xdev Then
                        xdev = user_System_devices_map(1, i)
                        Exit For
                    End If
                Next
                Call procto_seldev_andexit(xdev)
                Exit While
            End If
        End While

        rdr.Close()
    End Sub
    ''' <summary>
    ''' Queries the coordinate table on every mouse move so the cursor becomes a hand over any
    ''' device rectangle, using the same hit test as MouseDown. If the table has no rows, the cursor
    ''' is left unchanged.
    ''' </summary>
    Private Sub picnetdgm_MouseMove(sender As Object, e As MouseEventArgs) Handles picnetdgm.MouseMove
        'This is to change the cursor to show a hand on mouse move over the device object
        'This condition is applicable when a network diagram is not loaded (created new)
        Dim clickx, clicky As Single
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim xdevx As Single
        Dim xdevy As Single
        Dim xdevh As Single
        Dim xdevw As Single

        clickx = e.X
        clicky = e.Y
        If gblnopenexp = False Then


            cmd = New OleDb.OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", con)
            rdr = cmd.ExecuteReader
            While (rdr.Read)
                xdevx = rdr("CtlLeft")
                xdevy = rdr("CtlTop")
                xdevh = rdr("CtlHeight")
                xdevw = rdr("CtlWidth")

                If clickx >= xdevx And clickx <= xdevx + xdevw And clicky >= xdevy And clicky <= xdevy + xdevh Then
                    picnetdgm.Cursor = hand_cursor()
                    Exit While
                End If
                picnetdgm.Cursor = Cursors.Default
            End While
            rdr.Close()
        ElseIf gblnopenexp = True Then
            Call check_thecoordinatesin_devicenamestable_inmousemove(clickx, clicky)
        End If
    End Sub
    ''' <summary>
    ''' Same 50 by 50 box test on hostnames as the click handler, here used only to switch the
    ''' cursor.
    ''' </summary>
    Private Sub check_thecoordinatesin_devicenamestable_inmousemove(ByVal clickx As Single, ByVal clicky As Single)
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim xdevx As Single
        Dim xdevy As Single
        cmd = New OleDb.OleDbCommand("select * from hostnames", con)

        rdr = cmd.ExecuteReader
        While (rdr.Read)
            xdevx = rdr(2)
            xdevy = rdr(3)
            If clickx >= xdevx And clickx <= xdevx + 50 And clicky >= xdevy And clicky <= xdevy + 50 Then
                picnetdgm.Cursor = hand_cursor()
                Exit While
            End If
            picnetdgm.Cursor = Cursors.Default
        End While
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Giving the panel focus on entry lets it receive MouseWheel events.
    ''' </summary>
    Private Sub panelnetdgm_MouseEnter(sender As Object, e As EventArgs) Handles panelnetdgm.MouseEnter
        panelnetdgm.Focus()
    End Sub

    ''' <summary>
    ''' Each wheel notch moves the view by 2, whatever the size of Delta, and the value is held
    ''' within the scroll bar's Minimum and Maximum.
    ''' </summary>
    Private Sub panelnetdgm_MouseWheel(sender As Object, e As MouseEventArgs) Handles panelnetdgm.MouseWheel
        If e.Delta > 0 Then

            If (panelnetdgm.VerticalScroll.Value - 2 >= panelnetdgm.VerticalScroll.Minimum) Then
                panelnetdgm.VerticalScroll.Value -= 2

            Else
                panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Minimum
            End If
        Else
            If (panelnetdgm.VerticalScroll.Value + 2 <= panelnetdgm.VerticalScroll.Maximum) Then
                panelnetdgm.VerticalScroll.Value += 2

            Else
                panelnetdgm.VerticalScroll.Value = panelnetdgm.VerticalScroll.Maximum
            End If
        End If
    End Sub
    ''' <summary>
    ''' Discarding every typed character means a device can be chosen only from the drop-down.
    ''' </summary>
    Private Sub cboDevicelist_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboDevicelist.KeyPress
        'to handle the keypress
        e.Handled = True

    End Sub
    ''' <summary>
    ''' Rebuilds the detail list for the chosen display name. It adds a header, then the IPv4
    ''' interfaces from the join, then the IPv6 entries. The header appears only when the join
    ''' returns at least one row.
    ''' </summary>
    Private Sub cboDevicelist_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDevicelist.SelectedIndexChanged
        Dim strdevname As String
        Dim strintname As String
        Dim strintip As String
        Dim strintmask As String
        Dim devno_str As String
        Dim ndx As Integer
        Dim jd_str As String

        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        devno_str = ""
        ndx = user_System_devices_map.GetUpperBound(1)
        lstdevconfdet.Items.Clear()
        ' This is the fallback header when the map lookup below finds no system name; devno_str
        ' then stays "" and the queries match nothing.
        jd_str = cboDevicelist.Text
        For i = 0 To ndx - 1
            If user_System_devices_map(1, i) = cboDevicelist.Text Then
                devno_str = user_System_devices_map(0, i)
                jd_str = user_System_devices_map(1, i)
                Exit For
            End If
        Next


        cmd = New OleDb.OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip,interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(devno_str, ""))

        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            strdevname = rdr(0)
            lstdevconfdet.Items.Add(jd_str)
        End If
        rdr.Close()

        cmd = New OleDb.OleDbCommand("select dev_names.dev_name,interface_details_pmt.interface_name,interface_details_pmt.interface_ip,interface_details_pmt.interface_mask from dev_names inner join interface_details_pmt on dev_names.dev_num=interface_details_pmt.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(devno_str, ""))

        rdr = cmd.ExecuteReader

        While (rdr.Read)
            strintname = rdr(1)
            strintip = rdr(2)
            strintmask = rdr(3)
            lstdevconfdet.Items.Add("Interface: " & strintname)
            lstdevconfdet.Items.Add("IP Address: " & strintip)
            lstdevconfdet.Items.Add("Mask Address: " & strintmask)
        End While
        rdr.Close()

        ':accessing the IPV6 details for all routers 
        Call IPV6detailsfor_router(devno_str)

    End Sub

    ''' <summary>
    ''' These flags make FormClosing report gblnnetdgmclose as True, a close without a selection.
    ''' </summary>
    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        gblnnetdgmclose = True
        blnselcloseclk = False
        blncloseclk = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' An empty list text shows a message and keeps the dialog open.
    ''' </summary>
    Private Sub butselandexit_Click(sender As Object, e As EventArgs) Handles butselandexit.Click

        If cboDevicelist.Text <> "" Then
            Dim selectdev As String = cboDevicelist.Text
            Call procto_seldev_andexit(selectdev)
        Else

            MsgBox("Select the device from drop down list")
        End If


    End Sub


End Class
