' Builds a network drawing: device models loaded from Device_Models fill a palette tree, and
' dragging one onto picnetwork asks for a hostname, stores it in the hostnames table with its drop
' position and records the device in the useddev array that click and double-click hit-testing
' scan. Load clears the session tables, resets the naming counters and the device array, fills the
' palette and restores the window from saved settings, which closing writes back.
' treDevices_MouseDown sets seldev when a drag starts, and the drop handler reads seldev to choose
' between an interface drop and a router, switch or PC drop. The form's fields carry all shared
' state, including the picedit, mnusave_file and blncancelclk flags that decide whether closing
' asks to save.
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports System.Text.UTF8Encoding
Imports System.Linq
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Partial Public Class frmnetdes
    Inherits System.Windows.Forms.Form

    Private Sub frmnetdes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: the tables are emptied and the counters and device array reset before
        ' the palette and window settings load, so each opening of the form starts with an empty
        ' drawing. con must already be open here, because every query in this file runs on it
        ' directly.
        booldoinvoke = True
        blncancelclk = False
        endcon = False
        picedit = False
        init_txtclk = False
        init_txtclk1 = False
        ' r, s and p count routers, switches and PCs and give the default hostnames R1, SW1, PC1
        ' and so on.
        r = 0
        delete_tableentries()
        dv = 0
        s = 0
        p = 0
        ln = 0
        rec = 0
        ' useddev holds one column per placed device: row 0 is x, row 1 is y, row 2 the model, row
        ' 3 the hostname and row 4 the icon path. dv is the number of filled columns, and the
        ' array always keeps one spare column at index dv for the next drop.
        ReDim useddev(4, dv)
        nodeclick = False
        adding_imageto_treeview()
        procto_restoreformsettings()
        mnusave_file = False
        ReDim Line1(0)
        ' Without AllowDrop the picture box raises no DragDrop, so nothing could be placed.
        picnetwork.AllowDrop = True
        ReDim strint_text(0)
        seldevcat = ""
        vis_invisctls()
    End Sub
    ''' <summary>
    ''' Hides the model details by collapsing row 2 of the layout to zero height.
    ''' fetch_devicemodel_info opens it again at 135.
    ''' </summary>
    Private Sub vis_invisctls()
        lblnetworkdes.Visible = False
        picdevmodel.Visible = False
        TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(2).Height = 0
    End Sub
    ''' <summary>
    ''' Fills the palette: one root per device_name of Device_Models with its models under it, in
    ''' device_id order. Root i and its models show icon i, so the models of each kind must follow
    ''' the icon order below.
    ''' </summary>
    Private Sub adding_imageto_treeview()
        Dim imglist As New ImageList
        For Each strimg As String In New String() {"router.ico", "switch.ico", "Pc04.ico", "serial.ico"}
            imglist.Images.Add(New Icon(CStr(App_path() & "\" & strimg)))
        Next
        treDevices.ImageList = imglist
        Dim cmd As New OleDbCommand("select device_name,device_model from Device_Models order by device_id", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim tn As TreeNode = Nothing
        While dr.Read()
            ' A new root starts only when device_name changes from the previous row, so the rows
            ' for one kind must be consecutive in device_id order. Otherwise that kind gets a
            ' second root, which also takes the next icon index.
            If tn Is Nothing OrElse tn.Text <> dr(0) Then
                ' The image index is the root count before the add, so the first root gets 0
                ' (router.ico), the second gets 1, and so on.
                tn = treDevices.Nodes.Add(dr(0), dr(0), treDevices.Nodes.Count, treDevices.Nodes.Count)
            End If
            tn.Nodes.Add(dr(1), dr(1), tn.ImageIndex, tn.ImageIndex)
        End While
        dr.Close()
    End Sub
    'Description:delete all tables contents
    'in the form load.
    Private Sub delete_tableentries()
        ' Clears the hostnames, IP addresses and stored line end points left from an earlier
        ' session.
        Dim cmd As OleDbCommand = New OleDbCommand("delete * from hostnames", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from IP_Info", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from linestart_endx", con)
        cmd.ExecuteNonQuery()

    End Sub
    Private Sub procto_restoreformsettings()
        Dim strleft As String
        Dim strtop As String
        Dim wid As String
        Dim hei As String
        Dim maxim As String
        ' The values are strings and are empty when nothing was ever saved.
        strleft = GetSetting("Juniper", "frmnetdes", "Left")
        strtop = GetSetting("Juniper", "frmnetdes", "Top")
        wid = GetSetting("Juniper", "frmnetdes", "Width")
        hei = GetSetting("Juniper", "frmnetdes", "Height")
        maxim = GetSetting("Juniper", "frmnetdes", "Max")
        If maxim = "" Then
            Exit Sub
        End If
        ' Max is 2 when the form closed maximized and 0 when it closed normal. 1 is accepted but
        ' leaves the default size and place.
        If CDbl(maxim) = 2 Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            Exit Sub
        ElseIf CDbl(maxim) = 1 Then
            Exit Sub
        End If
        If strleft = "" And strtop = "" And wid = "" And hei = "" Then
            Exit Sub
        End If
        ' The strings convert implicitly to the integer bounds, for example "120" becomes 120.
        Me.Left = strleft
        Me.Top = strtop
        Me.Width = wid
        Me.Height = hei


    End Sub


    Private Sub cmdexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdexit.Click
        ' Clearing blncancelclk lets FormClosing ask about saving. The same holds for mnuexit
        ' below.
        blncancelclk = False
        Me.Close()
    End Sub

    Private Sub mnuexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuexit.Click
        blncancelclk = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Exit offers to save a design not saved yet (Cancel & Exit does not), keeps the window place
    ''' for procto_restoreformsettings and lets the main window open the designer again.
    ''' </summary>
    Private Sub frmnetdes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' picedit becomes True once a hostname is entered, so a drawing with no named device never
        ' prompts. No closes without saving, Yes saves first, and Cancel keeps the form open.
        If blncancelclk = False And picedit = True And mnusave_file = False Then
            Select Case MsgBox("Do you want to save the network", vbYesNoCancel + vbQuestion, "Save the Network?")
                Case vbYes
                    procto_quitwithsaving()
                Case vbCancel
                    e.Cancel = True
                    ' Exiting here also skips saving the window settings, because the form stays
                    ' open.
                    Exit Sub
            End Select
        End If
        ' A minimized window writes nothing, so the values from the previous close stay in the
        ' settings.
        If WindowState = FormWindowState.Maximized Then
            SaveSetting("Juniper", "frmnetdes", "Max", 2)
        ElseIf WindowState = FormWindowState.Normal Then
            SaveSetting("Juniper", "frmnetdes", "Left", Me.Left)
            SaveSetting("Juniper", "frmnetdes", "Top", Me.Top)
            SaveSetting("Juniper", "frmnetdes", "Width", Me.Width)
            SaveSetting("Juniper", "frmnetdes", "Height", Me.Height)
            SaveSetting("Juniper", "frmnetdes", "Max", 0)
        End If
        gblnnetdes = False
    End Sub

    Private Sub treDevices_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treDevices.AfterCollapse
        ' The expand and collapse events all clear nodeclick.
        nodeclick = False
    End Sub

    Private Sub treDevices_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treDevices.AfterExpand
        nodeclick = False
    End Sub

    Private Sub treDevices_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treDevices.BeforeExpand
        nodeclick = False

    End Sub
    Private Sub treDevices_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles treDevices.GiveFeedback
        Try
            e.UseDefaultCursors = False
            If (e.Effect And DragDropEffects.Move) = DragDropEffects.Move Then
                Cursor.Current = New Cursor(strico)
            Else
                Cursor.Current = New Cursor(strico)
            End If
        Catch ex As Exception
            MessageBox.Show("Give feed back error")

        End Try
    End Sub
    Private Sub treDevices_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treDevices.MouseDown
        Dim tre As TreeView
        Dim tn As TreeNode
        Dim bm As Bitmap

        tre = sender
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' The node under the pointer is selected before it is checked, so a click on empty
                ' space selects nothing and ends with seldev empty.
                tn = tre.GetNodeAt(e.X, e.Y)
                tre.SelectedNode = tn

                If tre.SelectedNode Is Nothing Then
                    seldev = ""
                    Exit Sub
                ElseIf tre.SelectedNode.Parent Is Nothing Then
                    seldev = ""
                    Exit Sub
                Else
                    seldev = tre.SelectedNode.Text
                    ' seldev names the dragged model or interface, and picnetwork_DragDrop reads
                    ' it later.
                    seldevcat = seldev
                    ' The model lists choose the drag icon. A name in none of them keeps the icon
                    ' path from the previous drag.
                    If seldev = "J2320" Or seldev = "J2350" Or seldev = "J4350" Or seldev = "J6350" _
                     Or seldev = "M7i" Or seldev = "M10i" Or seldev = "SRX100" Or seldev = "SRX110" _
                     Or seldev = "SRX210" Or seldev = "SRX220" Or seldev = "SRX240" Or seldev = "SRX550" _
                     Or seldev = "SRX650" Then
                        strico = App_path() & "\router.ico"
                    ElseIf seldev = "EX2200-24T-4G" Or seldev = "EX2200-24P-4G" Or seldev = "EX3200-24T" Or seldev = "EX3200-24P" _
                    Or seldev = "EX8200-48T" Or seldev = "EX8200-48T-ES" Or seldev = "EX8200-48F" Or seldev = "EX8200-48F-ES" _
                    Or seldev = "EX8200-48PL" Or seldev = "EX8200-48TL" Then
                        strico = App_path() & "\switch.ico"
                    ElseIf seldev = "PC" Then
                        strico = App_path() & "\Pc04.ico"
                    ElseIf seldev = "Serial" Or seldev = "Gigabit Ethernet" Or seldev = "Fast Ethernet" Or seldev = "T1" Or seldev = "E1" Or seldev = "Ethernet" Or seldev = "T3" Or seldev = "Sonet" Then
                        strico = App_path() & "\serial.ico"
                    End If
                    ' The icon file is read fully into memory, so the bitmap holds no handle on
                    ' the file. DoDragDrop does not return until the drop finishes, so the
                    ' DragDrop handler runs inside this call.
                    bm = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(strico)))
                    ' The bitmap is only the drag image. The drop reads seldev, not this data.
                    ' Given as Bitmap data by name: Mono does not infer the format from the object.
                    tre.DoDragDrop(New DataObject(DataFormats.Bitmap, bm), DragDropEffects.Copy)


                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub picnetwork_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picnetwork.Click
        lblnetworkdes.Visible = False
        picdevmodel.Visible = False
        TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(2).Height = 0
        ' conmove must be False for a click to select a device.
        If conmove = False Then
            For i As Integer = 0 To dv - 1
                ' Each placed device is hit-tested as a 30 by 30 square from its stored top-left
                ' corner. For example, a device at (100, 50) is hit by a click at (120, 75) but
                ' not by one at (131, 75). The loop does not stop at a match, so with overlapping
                ' devices the last match in useddev order is the one left shown.
                If dbclickx >= useddev(0, i) And dbclickx <= useddev(0, i) + 30 And dbclicky >= useddev(1, i) And dbclicky <= useddev(1, i) + 30 Then
                    ipassign_dev = useddev(2, i)
                    fetch_devicemodel_info()
                End If
            Next

        End If
    End Sub

    Private Sub fetch_devicemodel_info()
        Dim impath As String
        Dim strdet As String = ""
        lblnetworkdes.Visible = True
        picdevmodel.Visible = True
        ' The description is the fifth column of the first Device_Models row for seldev; with no
        ' row it is empty.
        strdet = fetch_device_information()
        lblnetworkdes.Text = "Model : " & seldev & vbCrLf & strdet
        TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
        ' Opens the details row that vis_invisctls and picnetwork_Click collapse.
        TableLayoutPanel1.RowStyles(2).Height = 135
        impath = fetch_devmodel_imgpath()
        strdevmodelimgpath = impath
        strdevmodeldescription = strdet
        ' The image path from Device_Models is relative to the application folder. The image is
        ' read into memory and scaled to the picture box's height and width.
        If impath <> "" Then
            picdevmodel.Image = Global.Dorribex.modjunosnetdes.ScaleImage(System.Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(App_path() & "\" & impath))), picdevmodel.Height, picdevmodel.Width)
        End If

        If dv > 0 Then
            ' booldoinvoke is cleared before each forced repaint. Invalidate followed by Refresh
            ' paints picnetwork at once instead of waiting for the message loop.
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
    End Sub
    Private Function fetch_device_information() As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strdeviceinform As String = ""
        cmd = New OleDbCommand("select * from Device_Models where device_model=?", con)
        ' If turns Nothing into an empty string, so the parameter always has a value.
        cmd.Parameters.AddWithValue("@device_model", If(seldev, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            ' Only the first matching row is read.
            strdeviceinform = dr(4)
        End If
        dr.Close()
        Return strdeviceinform
    End Function
    Private Function fetch_devmodel_imgpath() As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strpath As String = ""
        cmd = New OleDbCommand("select * from device_models where device_model=?", con)
        cmd.Parameters.AddWithValue("@device_model", If(seldev, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            ' The sixth column holds the image path for the model.
            strpath = dr(5)
        End If
        dr.Close()
        Return strpath
    End Function

    Private Sub picnetwork_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picnetwork.DoubleClick
        If conmove = False Then
            For i As Integer = 0 To dv - 1
                ' Uses the same 30 by 30 hit test as picnetwork_Click, but opens the device
                ' properties instead of the details row.
                If dbclickx >= useddev(0, i) And dbclickx <= useddev(0, i) + 30 And dbclicky >= useddev(1, i) And dbclicky <= useddev(1, i) + 30 Then
                    ipassign_dev = useddev(2, i)
                    showdevprop()
                End If
            Next
        End If

    End Sub


    Private Sub picnetwork_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picnetwork.DragDrop

        ' e.X and e.Y are screen coordinates and go to the checks as they are. localmouseposition
        ' is the drop point in picnetwork's own coordinates, and that is what gets stored as the
        ' device position.
        localmouseposition = picnetwork.PointToClient(Cursor.Position)
        ' When condfor_picdragdrop returns True, the drop is ignored.
        If condfor_picdragdrop(e.X, e.Y) = True Then
            Exit Sub
        End If
        If picdrag = True Then
            condfor_picdragtrue(e.X, e.Y)
        Else
            ' Interface names cause no hostname prompt and go to the interface handler. Any other
            ' name is treated as a router, switch or PC, which shows its model details first.
            If seldev = "Serial" Or seldev = "Gigabit Ethernet" Or seldev = "Fast Ethernet" Or seldev = "T1" Or seldev = "E1" Or seldev = "Ethernet" Or seldev = "T3" Or seldev = "Sonet" Then
                condfor_selected_device_interface()
            Else
                fetch_devicemodel_info()
                condfor_selected_device_routerswitchpc()
            End If
        End If
    End Sub
    Private Sub condfor_hostname()
        drag_device_cat = ""
        Dim pos As Integer
        Dim str As String()
        Dim strpic As String
        If seldev = "J2320" Or seldev = "J2350" Or seldev = "J4350" Or seldev = "J6350" _
       Or seldev = "M7i" Or seldev = "M10i" Or seldev = "SRX100" Or seldev = "SRX110" _
       Or seldev = "SRX210" Or seldev = "SRX220" Or seldev = "SRX240" Or seldev = "SRX550" _
       Or seldev = "SRX650" Then
            ' The counter rises before the prompt so that it can offer a default name. If r was 2,
            ' a router drop suggests R3. condfor_selected_device_routerswitchpc lowers it again if
            ' the name is rejected.
            r = r + 1
            devicenet = "R" & r

            strpic = App_path() & "\" & "router.ico"

        ElseIf seldev = "EX2200-24T-4G" Or seldev = "EX2200-24P-4G" Or seldev = "EX3200-24T" Or seldev = "EX3200-24P" _
     Or seldev = "EX8200-48T" Or seldev = "EX8200-48T-ES" Or seldev = "EX8200-48F" Or seldev = "EX8200-48F-ES" _
     Or seldev = "EX8200-48PL" Or seldev = "EX8200-48TL" Then
            s = s + 1
            devicenet = "SW" & s

            strpic = App_path() & "\" & "switch.ico"
        ElseIf seldev = "PC" Then
            p = p + 1
            devicenet = "PC" & p

            strpic = App_path() & "\" & "Pc04.ico"
        End If

        dragdevice = seldev

        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
        ' InputBox returns an empty string on Cancel, and the callers treat that as no device.
        devicenet = InputBox("Enter The Hostname:", "Host Name", devicenet)
        If devicenet <> "" Then
            picedit = True
        End If
        ' A name with a space is joined without it, for example "core 1" becomes "core1".
        pos = InStr(devicenet, " ")
        If pos > 0 Then
            str = Split(devicenet, " ")
            str(0) = Trim(str(0))
            str(1) = Trim(str(1))
            devicenet = str(0) & str(1)
        End If
    End Sub
    Private Function checkfor_hostnameexists() As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strhost As String = ""
        cmd = New OleDbCommand("select * from hostnames", con)
        dr = cmd.ExecuteReader()
        checkfor_hostnameexists = False
        While dr.Read()
            strhost = dr(1)
            ' The comparison ignores case, so "r1" clashes with an existing "R1". The warning is
            ' shown here, so callers only need the result.
            If UCase(strhost) = UCase(devicenet) Then
                MsgBox("This hostname is already used,Please choose another name", MsgBoxStyle.Critical)
                checkfor_hostnameexists = True
                Exit While
            End If
        End While
        dr.Close()
    End Function

    Private Sub condfor_selected_device_routerswitchpc()
        Dim pos, psx As Integer
        Dim bl As Boolean
        ' Order: pick the name, reject duplicates, insert the hostnames row, add ports or
        ' interfaces, run the modal IP assignment dialog, then store the position. The UPDATE
        ' below needs the row that insert_devicenamestable adds.
        condfor_hostname()
        bl = checkfor_hostnameexists()
        If devicenet <> "" And bl = False Then
            insert_devicenamestable()
            ' Switch models get their ports through portsadd_ip. Any other value of ipassign_dev
            ' goes through the device configuration check and the interface insert.
            If ipassign_dev = "EX2200-24T-4G" Or ipassign_dev = "EX2200-24P-4G" Or ipassign_dev = "EX3200-24T" Or ipassign_dev = "EX3200-24P" _
        Or ipassign_dev = "EX8200-48T" Or ipassign_dev = "EX8200-48T-ES" Or ipassign_dev = "EX8200-48F" Or ipassign_dev = "EX8200-48F-ES" _
        Or ipassign_dev = "EX8200-48PL" Or ipassign_dev = "EX8200-48TL" Then
                portsadd_ip(devicenet)
            Else
                checkfor_device_configures()
                insert_selected_interfaceto_table()
            End If
            If dv > 0 Then
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
            End If

            Dim iv As frmIPassign = New frmIPassign
            iv.ShowDialog()
            iv.Dispose()
            booldoinvoke = False
            picnetwork.Invalidate()

            pos = localmouseposition.X
            psx = localmouseposition.Y
            ' The position values are integers built into the SQL text, while the hostname is
            ' passed as a parameter.
            Dim cmd As OleDbCommand = New OleDbCommand("UPDATE hostnames SET xpos = " & pos & ", ypos = " & psx & " WHERE hostname = ?", con)
            cmd.Parameters.AddWithValue("@hostname", devicenet)
            cmd.ExecuteNonQuery()
            ' Fills the spare column at index dv, then grows the array so that a new spare column
            ' exists. For example, the first drop fills column 0, dv becomes 1, and the array gets
            ' columns 0 and 1.
            useddev(0, dv) = pos
            useddev(1, dv) = psx
            useddev(2, dv) = seldev
            useddev(3, dv) = devicenet
            useddev(4, dv) = strico
            dv = dv + 1
            ReDim Preserve useddev(4, dv)
        Else

            ' An empty or duplicate name rolls back the counter raised in condfor_hostname, so the
            ' next default reuses that number.
            If seldev = "J2320" Or seldev = "J2350" Or seldev = "J4350" Or seldev = "J6350" _
           Or seldev = "M7i" Or seldev = "M10i" Or seldev = "SRX100" Or seldev = "SRX110" _
           Or seldev = "SRX210" Or seldev = "SRX220" Or seldev = "SRX240" Or seldev = "SRX550" _
           Or seldev = "SRX650" Then
                r = r - 1
            ElseIf seldev = "EX2200-24T-4G" Or seldev = "EX2200-24P-4G" Or seldev = "EX3200-24T" Or seldev = "EX3200-24P" _
       Or seldev = "EX8200-48T" Or seldev = "EX8200-48T-ES" Or seldev = "EX8200-48F" Or seldev = "EX8200-48F-ES" _
       Or seldev = "EX8200-48PL" Or seldev = "EX8200-48TL" Then
                s = s - 1

            ElseIf seldev = "PC" Then
                p = p - 1

            End If
        End If
        ' The drawing is repainted whether or not the device was added.
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If


    End Sub

End Class
