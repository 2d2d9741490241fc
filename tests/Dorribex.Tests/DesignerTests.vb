Imports System.Reflection
Imports Dorribex

Public Class DesignerTests

    Public Sub New()
        FreshDatabase()
        ' gblnnetdes starts False, so the exit test can see it turn True when the designer opens
        ' and False again when it closes.
        modsim.gblnnetdes = False
    End Sub

    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        ' Calls the control's protected On… method by reflection, as if real input had raised the
        ' event.
        c.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Private Shared Sub Press(ByVal f As frmnetdes, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' The mouse-down carries the button and position. The click that follows carries neither.
        Raise(f.picnetwork, "OnMouseDown", New MouseEventArgs(button, 1, x, y, 0))
        Raise(f.picnetwork, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Holds the dialogs that Inside records. They are left open until Finish disposes them.
    ''' </summary>
    Private Shared ReadOnly owners As New List(Of Form)

    ''' <summary>
    ''' Disposes the dialogs that owned message boxes, then lets the garbage go before the form is
    ''' disposed (unless kept): Mono finalizes a closed dialog by laying out its owner, which fails
    ''' once the owner or its font is gone.
    ''' </summary>
    Private Shared Sub Finish(ByVal f As Form, Optional ByVal keep As Boolean = False)
        owners.ForEach(Sub(o) o.Dispose())
        owners.Clear()
        ' Collect, then WaitForPendingFinalizers, runs pending finalizers now, while f still
        ' exists. keep is used by tests that press the form's own buttons afterwards.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        If Not keep Then f.Dispose()
    End Sub

    ''' <summary>Rows of a query on the program's connection, each row's values joined by "|".</summary>
    Private Shared Function Rows(ByVal sql As String) As List(Of String)
        ' Builds the command the same way as the database tests. Each value goes through ToString,
        ' so Booleans read as "True" or "False" and numbers as digits.
        Dim cmd As Object = Activator.CreateInstance(modsim.con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), sql, modsim.con)
        Dim rdr As Object = cmd.ExecuteReader()
        Dim all As New List(Of String)
        While rdr.Read()
            all.Add(String.Join("|", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) rdr(i).ToString())))
        End While
        rdr.Close()
        Return all
    End Function

    ''' <summary>
    ''' Drags a palette entry onto the canvas at (x, y): a left press on its node starts the program's
    ''' drag, which an Escape queued beforehand ends at once (Mono's drag loop waits for a real
    ''' pointer), then the drop is raised on the canvas with the pointer there.
    ''' </summary>
    Private Shared Sub Drop(ByVal f As frmnetdes, ByVal entry As String, ByVal x As Integer, ByVal y As Integer)
        ' Only the children of top-level nodes are searched. First throws if no palette entry has
        ' that text.
        Dim node = f.treDevices.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).First(Function(n) n.Text = entry)
        node.EnsureVisible()
        ' XplatUI and Msg are internal types of Mono's System.Windows.Forms, so both are reached
        ' by reflection.
        Dim xplat = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim msg = xplat.Assembly.GetType("System.Windows.Forms.Msg")
        ' The key message for Escape is posted to the tree's handle before the press, so it is
        ' already queued when the drag loop starts reading messages.
        xplat.GetMethod("PostMessage", BindingFlags.NonPublic Or BindingFlags.Static, Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing).
            Invoke(Nothing, {f.treDevices.Handle, [Enum].ToObject(msg, &H100), New IntPtr(Keys.Escape), IntPtr.Zero})
        Raise(f.treDevices, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, node.Bounds.X + 2, node.Bounds.Y + 2, 0))
        ' The drop event's own coordinates are 0, 0, so the cursor is moved to the canvas point
        ' before the drop is raised.
        Cursor.Position = f.picnetwork.PointToScreen(New Drawing.Point(x, y))
        ' A 1×1 bitmap serves as the dragged data, with Copy both allowed and chosen.
        Raise(f.picnetwork, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.Bitmap, New Drawing.Bitmap(1, 1)), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    ''' <summary>Sets the first combo of a module dialog (slot 1, PIC0 of FPC0) and accepts it.</summary>
    Private Shared Function Slot(ByVal card As String) As Action(Of Form)
        Return Sub(d)
                   ' The two name pairs cover both module dialogs: cmbpimslotsel1 with cmdok, and
                   ' cmbfpc0pic0 with butselandclose. One answer therefore serves either model.
                   AllControls(d).OfType(Of ComboBox)().First(Function(c) c.Name = "cmbpimslotsel1" OrElse c.Name = "cmbfpc0pic0").Text = card
                   AllControls(d).OfType(Of Button)().First(Function(b) b.Name = "cmdok" OrElse b.Name = "butselandclose").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Closes the address dialog without assigning anything.
    ''' </summary>
    Private Shared ReadOnly CloseIPassign As Action(Of Form) = Sub(d) CType(d, frmIPassign).cmdclose.PerformClick()

    Private Shared Function Pick(ByVal port As String) As Action(Of Form)
        Return Sub(d)
                   Dim f = CType(d, frminterfaces)
                   ' The port must be in the free-interface list. cmdselect then takes the
                   ' selection.
                   f.lstFreeInterfaces.SelectedItem = port
                   f.cmdselect.PerformClick()
               End Sub
    End Function

    ''' <summary>WithDialogs for an action taken inside a dialog, which is left open (and disposed by Finish).</summary>
    Private Shared Function Inside(ByVal action As Action, ByVal ParamArray answers() As Object) As List(Of String)
        ' An extra first answer records the dialog in owners and leaves it open. The caller's
        ' answers then handle whatever the action shows inside it.
        Return WithDialogs(action, New Object() {CType(Sub(d As Form) owners.Add(d), Action(Of Form))}.Concat(answers).ToArray())
    End Function

    ''' <summary>Answers a file dialog by typing a name and pressing its Save or Open button.</summary>
    Private Shared Function FileAnswer(ByVal name As String) As Action(Of Form)
        Return Sub(d)
                   ' The file-name box is the editable combo (DropDown style), and the confirm
                   ' button is found by its caption.
                   AllControls(d).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = name
                   AllControls(d).OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' The designer with two routers named as proposed, each with a serial module in its first
    ''' slot: R1 (J2350) at (100, 100) and R2 (SRX550) at (300, 100).
    ''' </summary>
    Private Shared Function Routers() As frmnetdes
        Dim f As New frmnetdes
        ' The form is shown so its controls have handles before anything is dragged or posted.
        f.Show()
        WithDialogs(Sub()
                        Drop(f, "J2350", 100, 100)
                        Drop(f, "SRX550", 300, 100)
                    End Sub, Nothing, Slot("2-port Synchronous Serial PIM"), CloseIPassign, Nothing, Slot("1-port Synchronous Serial PIM"), CloseIPassign)
        Return f
    End Function

    ''' <summary>A Serial link dropped on R1 and ended on R2, between their se-1/0/0 ports.</summary>
    Private Shared Function Linked() As frmnetdes
        Dim f = Routers()
        WithDialogs(Sub()
                        ' The drop at (110, 110) lands on R1, placed at (100, 100), and the press
                        ' at (310, 110) lands on R2. Each end then gets its port from a Pick
                        ' answer.
                        Drop(f, "Serial", 110, 110)
                        Press(f, MouseButtons.Left, 310, 110)
                    End Sub, Pick("se-1/0/0"), Pick("se-1/0/0"))
        Return f
    End Function

    ''' <summary>An Ethernet link dropped on R1's ge-0/0/0 and ended on R2's given port.</summary>
    Private Shared Sub Ethernet(ByVal f As frmnetdes, ByVal port As String)
        WithDialogs(Sub()
                        Drop(f, "Ethernet", 110, 110)
                        Press(f, MouseButtons.Left, 310, 110)
                    End Sub, Pick("ge-0/0/0"), Pick(port))
    End Sub

    <Fact>
    Public Sub DroppedDevicesGetTheirBuiltInAndChosenPorts()
        Dim f = Routers()
        WithDialogs(Sub()
                        Drop(f, "M10i", 100, 200)
                        Drop(f, "EX2200-24T-4G", 300, 200)
                        Drop(f, "PC", 200, 250)
                    End Sub, Nothing, Slot("2-port Sonet PIC"), CloseIPassign, Nothing, CloseIPassign, Nothing, CloseIPassign)
        ' Ordering by min(Srno) lists the hosts in drop order. SW1 is left out here because its
        ' ports are counted separately.
        Assert.Equal({"R1|ge-0/0/0,ge-0/0/1,ge-0/0/2,ge-0/0/3,se-1/0/0,se-1/0/1", "R2|ge-0/0/0,ge-0/0/1,ge-0/0/2,ge-0/0/3,ge-0/0/4,ge-0/0/5,se-1/0/0",
                      "R3|so-0/0/0,so-0/0/1", "PC1|Ethernet0"},
                     Rows("select hostname, group_concat(mediatype) from IP_Info where hostname <> 'SW1' group by hostname order by min(Srno)"))
        ' SW1 has 20 port rows, and the largest ipadd among them is "NA".
        Assert.Equal({"20|NA"}, Rows("select count(*), max(ipadd) from IP_Info where hostname = 'SW1'"))
        ' devtempid follows drop order from 1 to 5. The switch is named SW1 and the PC PC1.
        Assert.Equal({"R1|100|100|1", "R2|300|100|2", "R3|100|200|3", "SW1|300|200|4", "PC1|200|250|5"}, Rows("select hostname, xpos, ypos, devtempid from hostnames"))
        Finish(f)
    End Sub

    <Fact>
    Public Sub ANameInUseIsRefused()
        Dim f = Routers()
        ' "r1" differs from R1 only in case and is still refused. seen holds the prompt and then
        ' the refusal.
        Dim seen = WithDialogs(Sub() Drop(f, "PC", 200, 250), "r1")
        Assert.Equal({"Enter The Hostname:", "This hostname is already used,Please choose another name"}, seen)
        ' The refused drop stores no third host.
        Assert.Equal({"R1", "R2"}, Rows("select hostname from hostnames"))
        Finish(f)
    End Sub

    <Fact>
    Public Sub AddressesAreCheckedBeforeTheyAreStored()
        Dim f = Routers()
        Dim seen As New List(Of String)
        Dim assign As Action(Of Form) = Sub(d)
                                            Dim a = CType(d, frmIPassign)
                                            a.lstintname.SelectedItem = "se-1/0/0"
                                            ' Setting SelectedItem raises no click, so OnClick is
                                            ' raised by hand.
                                            Raise(a.lstintname, "OnClick", EventArgs.Empty)
                                            For Each ip In {"20.0.0.300", "20.0.0.1"}
                                                a.txtipaddress.Text = ip
                                                a.txtmaskaddress.Text = "255.255.255.0"
                                                seen.AddRange(Inside(Sub() a.cmdipassign.PerformClick()))
                                            Next
                                            a.cmdclose.PerformClick()
                                        End Sub
        WithDialogs(Sub()
                        Press(f, MouseButtons.Right, 105, 105)
                        f.mnuconfdev.PerformClick()
                        Press(f, MouseButtons.Right, 305, 105)
                        f.mnuconfdev.PerformClick()
                    End Sub, assign, assign)
        ' The messages seen, in order: R1's bad address, then R1's valid one with no message, then
        ' R2's bad address, then R2's duplicate.
        Assert.Equal({"Invalid IP address", "Invalid IP address", "This IP address is already assigned"}, seen)
        Assert.Equal({"R1|se-1/0/0|20.0.0.1|255.255.255.0"}, Rows("select hostname, mediatype, ipadd, maskadd from IP_Info where ipadd <> 'UA'"))
        Finish(f)
    End Sub

    <Fact>
    Public Sub AnInterfaceChosenWithTheArrowKeysGetsTheAddress()
        Dim f = Routers()
        WithDialogs(Sub()
                        Press(f, MouseButtons.Right, 105, 105)
                        f.mnuconfdev.PerformClick()
                    End Sub, CType(Sub(d As Form)
                                       Dim a = CType(d, frmIPassign)
                                       ' As the assertion shows, two Down presses with no click
                                       ' select ge-0/0/1 in R1's list.
                                       PressKey(a.lstintname, Keys.Down)
                                       PressKey(a.lstintname, Keys.Down)
                                       a.txtipaddress.Text = "20.0.0.1"
                                       a.txtmaskaddress.Text = "255.255.255.0"
                                       a.cmdipassign.PerformClick()
                                       a.cmdclose.PerformClick()
                                   End Sub, Action(Of Form)))
        Assert.Equal({"R1|ge-0/0/1|20.0.0.1"}, Rows("select hostname, mediatype, ipadd from IP_Info where ipadd <> 'UA'"))
        Finish(f)
    End Sub

    <Fact>
    Public Sub ALinkJoinsTheChosenPortsAndShowsInTheProperties()
        Dim f = Linked()
        ' The link is stored from both ends. Each row names the other device and port and shares
        ' line number 1.
        Assert.Equal({"R1|se-1/0/0|R2|se-1/0/0|1", "R2|se-1/0/0|R1|se-1/0/0|1"},
                     Rows("select hostname, mediatype, todevice, tointerface, lineno from IP_Info where connected = true"))
        Assert.Equal({"R2|False|True|1|se-1/0/0", "R1|True|False|1|se-1/0/0"}, Rows("select * from linestart_endx"))
        ' The line runs from the drop point to the point pressed on R2.
        Assert.Equal({110, 110, 310, 110}, {f.Line1(0).X1, f.Line1(0).Y1, f.Line1(0).X2, f.Line1(0).Y2})
        Assert.Equal(Drawing.Color.Green, f.Line1(0).BorderColor)
        Dim connections As String() = Nothing
        WithDialogs(Sub()
                        Press(f, MouseButtons.Right, 105, 105)
                        f.mnudevprop.PerformClick()
                    End Sub, CType(Sub(d As Form)
                                       ' The properties dialog's connection list is copied before
                                       ' the dialog is closed.
                                       connections = CType(d, frmdevicestats).lstConnections.Items.Cast(Of String)().ToArray()
                                       d.Close()
                                   End Sub, Action(Of Form)))
        ' Entry 4 of R1's connection list names the far end of the link.
        Assert.Equal("R2,se-1/0/0", connections(4))
        Finish(f)
    End Sub

    <Fact>
    Public Sub RemovingALinkThenADeviceClearsThem()
        Dim f = Linked()
        Dim seen As New List(Of String)
        ' The connection is removed first, through frmremcon, whose remove button is confirmed
        ' from inside. R2 is then removed, with the remaining answers for the messages that
        ' follow.
        seen.AddRange(WithDialogs(Sub()
                                      Press(f, MouseButtons.Right, 105, 105)
                                      f.mnuremcon.PerformClick()
                                      Press(f, MouseButtons.Right, 305, 105)
                                      f.mnuremdev.PerformClick()
                                  End Sub, CType(Sub(d As Form)
                                                     Dim r = CType(d, frmremcon)
                                                     r.lstRemInt.SelectedIndex = 0
                                                     seen.AddRange(Inside(Sub() r.cmdremove.PerformClick(), DialogResult.Yes))
                                                 End Sub, Action(Of Form)), DialogResult.OK, DialogResult.Yes))
        Assert.Equal({"Are you sure you want to remove the connection?", "The Connection has been removed successfully",
                      "Are you sure you want to remove the device", "The device and all its connections have been removed successfully"}, seen)
        ' No row stays connected or keeps a line number.
        Assert.Empty(Rows("select * from IP_Info where connected = true or lineno <> 0"))
        Assert.Empty(Rows("select * from linestart_endx"))
        ' Every R2 row is gone from IP_Info, and only R1 is left in hostnames.
        Assert.Equal({"R1"}, Rows("select distinct hostname from IP_Info"))
        Assert.Equal({"R1"}, Rows("select hostname from hostnames"))
        ' With its only line removed, modjunosnetdes.ln goes back to 0.
        Assert.Equal(0, modjunosnetdes.ln)
        Finish(f)
    End Sub

    <Fact>
    Public Sub RemovingADeviceClearsTheEndsOfItsLines()
        Dim f = Linked()
        ' A second link gives R2 two lines, so removing R2 must clear the ends of both.
        Ethernet(f, "ge-0/0/0")
        WithDialogs(Sub()
                        Press(f, MouseButtons.Right, 305, 105)
                        f.mnuremdev.PerformClick()
                    End Sub, DialogResult.Yes)
        Assert.Empty(Rows("select * from linestart_endx"))
        Finish(f)
    End Sub

    <Fact>
    Public Sub DraggingADeviceLabelsBothEndsOfEachOfItsLinesWithTheirOwnPorts()
        Dim f = Linked()
        Ethernet(f, "ge-0/0/1")
        ' The labels painted while the lines follow R1, before they are reloaded from IP_Info:
        ' the four already placed, then R1's and R2's ends of line 1 and of line 2.
        Dim labels = GetType(frmnetdes).GetField("strint_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim painted As New List(Of String())
        ' Each paint stores a copy of the label array, of the form port#x#y. Later changes to the
        ' field cannot alter a stored snapshot.
        AddHandler f.picnetwork.Paint, Sub() painted.Add(CType(labels.GetValue(f), String()).ToArray())
        Press(f, MouseButtons.Left, 105, 105)
        ' Moving with the left button held after the press on R1 drags it to (150, 200).
        Raise(f.picnetwork, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 150, 200, 0))
        Assert.Equal({"se-1/0/0#194#156", "se-1/0/0#266#152", "ge-0/0/0#194#156", "ge-0/0/1#266#152"},
                     painted.OrderBy(Function(p) p.Length).Last().Skip(4).Take(4))
        Finish(f)
    End Sub

    <Fact>
    Public Sub ClickedDeviceShowsItsModelAndEnlargedPicture()
        Dim f = Routers()
        ' A left press on R2 selects it and fills the model label.
        Press(f, MouseButtons.Left, 305, 105)
        Assert.Equal("Model : SRX550" & vbCrLf & "Services gateway, 6 built-in Gigabit Ethernet ports, PIM and GPIM/XPIM slots", f.lblnetworkdes.Text)
        Assert.NotNull(f.picdevmodel.Image)
        Dim notes As String = Nothing
        ' Double-clicking the model picture opens frmimageresize. Double-clicking that dialog's
        ' picture closes it.
        WithDialogs(Sub() Raise(f.picdevmodel, "OnDoubleClick", EventArgs.Empty), CType(Sub(d As Form)
                                                                                             Dim r = CType(d, frmimageresize)
                                                                                             notes = r.txtdescription.Text
                                                                                             Raise(r.picBox, "OnDoubleClick", EventArgs.Empty)
                                                                                         End Sub, Action(Of Form)))
        Assert.Equal("Notes : Services gateway, 6 built-in Gigabit Ethernet ports, PIM and GPIM/XPIM slots", notes)
        ' buthide hides the description label.
        f.buthide.PerformClick()
        Assert.False(f.lblnetworkdes.Visible)
        Finish(f)
    End Sub

    <Fact>
    Public Sub NewSavesTheDesignOnRequestAndOpenBringsItBack()
        Dim dgm = Path.Combine(AppDir, "user_conf", "designtest.dgm")
        File.Delete(dgm)
        Dim f = Linked()
        ' Each box is clicked before its text is set, as a user would do.
        Raise(f.txtnetlabel, "OnClick", EventArgs.Empty)
        f.txtnetlabel.Text = "Serial lab"
        Raise(f.txtnetdes, "OnClick", EventArgs.Empty)
        f.txtnetdes.Text = "Two routers"
        ' Gathers the three design tables as string rows, so the state before and after can be
        ' compared whole.
        Dim tables = Function() Rows("select * from hostnames").Concat(Rows("select * from IP_Info")).Concat(Rows("select * from linestart_endx")).ToList()
        Dim before = tables()
        ' Cancel on the save question leaves every table unchanged.
        Assert.Equal({"Do you want to save the network"}, WithDialogs(Sub() f.mnunew.PerformClick(), DialogResult.Cancel))
        Assert.Equal(before, tables())
        ' Yes on the save question leads to a file dialog, answered with designtest. The design is
        ' then cleared.
        Dim seen = WithDialogs(Sub() f.mnunew.PerformClick(), DialogResult.Yes, FileAnswer("designtest"))
        Assert.Equal({"Do you want to save the network"}, seen)
        Assert.Empty(Rows("select * from hostnames"))
        Assert.Equal("Enter the Lab Title here", f.txtnetlabel.Text)
        ' Open takes the full path of the saved file and restores the tables, the line and both
        ' texts.
        WithDialogs(Sub() f.cmdopenconffile.PerformClick(), FileAnswer(dgm))
        Assert.Equal(before, tables())
        Assert.Equal({110, 110, 310, 110}, {f.Line1(0).X1, f.Line1(0).Y1, f.Line1(0).X2, f.Line1(0).Y2})
        Assert.Equal({"Serial lab", "Two routers"}, {f.txtnetlabel.Text, f.txtnetdes.Text})
        Finish(f)
        File.Delete(dgm)
    End Sub

    <Fact>
    Public Sub OpenBringsBackADescriptionSavedWithoutATitle()
        Dim dgm = Path.Combine(AppDir, "user_conf", "designtest.dgm")
        File.Delete(dgm)
        Dim f = Linked()
        Raise(f.txtnetdes, "OnClick", EventArgs.Empty)
        f.txtnetdes.Text = "Two routers"
        ' Only the description is set. The title keeps its default.
        WithDialogs(Sub() f.mnunew.PerformClick(), DialogResult.Yes, FileAnswer("designtest"))
        WithDialogs(Sub() f.cmdopenconffile.PerformClick(), FileAnswer(dgm))
        Assert.Equal("Two routers", f.txtnetdes.Text)
        Finish(f)
        File.Delete(dgm)
    End Sub

    <Fact>
    Public Sub ExportWritesTheLabFilesTheConsoleLoads()
        ' The path ends in a dot so each extension can be appended.
        Dim lab = Path.Combine(AppDir, "exp_conf", "designtest.")
        For Each ext In {"jcf", "tbl", "jpg"}
            File.Delete(lab & ext)
        Next
        Dim f = Linked()
        f.txtnetlabel.Text = "Serial lab"
        f.txtnetdes.Text = "Two routers"
        WithDialogs(Sub() f.cmdexpconf.PerformClick(), FileAnswer("designtest"))
        ' The canvas size is read before Finish disposes the form.
        Dim canvas = f.picnetwork.Size
        Finish(f)
        Assert.Equal({"Begin R1", "     Begin system"}, File.ReadLines(lab & "jcf").Take(2))
        Using picture = Drawing.Image.FromStream(New MemoryStream(File.ReadAllBytes(lab & "jpg")))
            ' The picture has the canvas's size at 96 dpi.
            Assert.Equal({canvas.Width, canvas.Height, 96}, {picture.Width, picture.Height, CInt(picture.HorizontalResolution)})
        End Using
        ' A fresh database is loaded from the exported .tbl, as the console loads a lab.
        FreshDatabase()
        modsim.net_des = ""
        modsim.load_tables1(lab & "tbl")
        Assert.Equal({"1|R1", "2|R2"}, Rows("select * from dev_names"))
        Assert.Equal({"1|R1|J2350", "2|R2|SRX550"}, Rows("select * from devmodel_info"))
        ' Each serial interface's row names the other router's port as its next hop.
        Assert.Equal({"se-1/0/0|R2|se-1/0/0|1", "se-1/0/0|R1|se-1/0/0|2"}, Rows("select interface_name, next_dev, next_interface_name, dev_num from interface_details_pmt where next_dev <> 'UA'"))
        ' net_des holds the description, then #, then the title.
        Assert.Equal("Two routers#Serial lab", modsim.net_des)
        For Each ext In {"jcf", "tbl", "jpg"}
            File.Delete(lab & ext)
        Next
    End Sub

    <Fact>
    Public Sub ExitOffersToSaveKeepsTheDesignerOnCancelAndLetsTheMainWindowOpenItAgain()
        RegisterViewer()
        Dim main As New frmnetsimmain
        main.Show()
        main.butnetworkdes.PerformClick()
        Dim f = Application.OpenForms.OfType(Of frmnetdes)().Single()
        WithDialogs(Sub() Drop(f, "PC", 100, 100), Nothing, CloseIPassign)
        ' keep is True because the test still presses the form's buttons afterwards.
        Finish(f, True)
        ' Cancel on the save question keeps the designer open.
        Assert.Equal({"Do you want to save the network"}, WithDialogs(Sub() f.cmdexit.PerformClick(), DialogResult.Cancel))
        Assert.True(f.Visible)
        ' No closes it without saving, clears gblnnetdes and stores "0" under Max.
        Assert.Equal({"Do you want to save the network"}, WithDialogs(Sub() f.cmdexit.PerformClick(), DialogResult.No))
        Assert.False(modsim.gblnnetdes)
        Assert.Equal("0", GetSetting("Juniper", "frmnetdes", "Max"))
        ' The main window can open the designer again, which sets gblnnetdes once more.
        main.butnetworkdes.PerformClick()
        f = Application.OpenForms.OfType(Of frmnetdes)().Single()
        Assert.True(modsim.gblnnetdes)
        WithDialogs(Sub() Drop(f, "PC", 100, 100), Nothing, CloseIPassign)
        Finish(f, True)
        ' Cancel closes the designer without any message, even with a device placed.
        Assert.Empty(WithDialogs(Sub() f.cmdcancel.PerformClick()))
        Assert.False(modsim.gblnnetdes)
        main.Dispose()
    End Sub

    ' A dialog left undisposed is finalized later, and Mono's finalizer then lays out the dialog
    ' that owns its message box, from the finalizer thread: the process dies once a font of that
    ' layout was finalized first. So every dialog a drop shows must be disposed once it closes.
    <Fact>
    Public Sub ADozenDropsLeaveNoDesignerDialogToTheFinalizer()
        Dim main As New frmnetsimmain
        main.Show()
        main.butnetworkdes.PerformClick()
        Dim f = Application.OpenForms.OfType(Of frmnetdes)().Single()
        Dim shown As New List(Of Form)
        ' Wraps an answer so that every dialog it handles is recorded in shown first.
        Dim keep = Function(answer As Action(Of Form)) CType(Sub(d As Form)
                                                                 shown.Add(d)
                                                                 answer(d)
                                                             End Sub, Action(Of Form))
        ' Assign with empty fields: the dialog owns the message box it shows.
        Dim assign = keep(Sub(d)
                              ' With the fields empty, the assign button shows a message box owned
                              ' by the dialog. The nested WithDialogs answers it.
                              WithDialogs(Sub() CType(d, frmIPassign).cmdipassign.PerformClick())
                              CloseIPassign(d)
                          End Sub)
        Dim cards = {"2-port Synchronous Serial PIM", "1-port Synchronous Serial PIM", "2-port Sonet PIC"}
        For i = 0 To 11
            ' m picks the model and its x of 60 + 80m. The first six drops sit at y 60, the next
            ' six at y 160.
            Dim m = i Mod 6, y = 60 + 100 * (i \ 6)
            ' Drop 6 answers the name prompt with r1, which is refused.
            Dim answers As New List(Of Object) From {If(i = 6, "r1", Nothing)}
            If m < 3 Then answers.Add(keep(Slot(cards(m))))
            answers.Add(assign)
            WithDialogs(Sub() Drop(f, {"J2350", "SRX550", "M10i", "EX2200-24T-4G", "PC", "PC"}(m), 60 + 80 * m, y), answers.ToArray())
        Next
        Finish(f, True)
        ' Twelve drops with one refused leave eleven hosts. The sixteen recorded dialogs must all
        ' be disposed.
        Assert.Equal(11, Rows("select hostname from hostnames").Count)
        Assert.Equal(16, shown.Count)
        Assert.All(shown, Sub(d) Assert.True(d.IsDisposed))
        f.cmdcancel.PerformClick()
        main.Dispose()
    End Sub

    <Fact>
    Public Sub IPv4PropertiesLastAddressBoxLetsLeftAClickAndTabGoWhereTheyPoint()
        Dim f As New frmipv4properties
        f.Show()
        ' This option enables the typed address boxes.
        f.optusefolloipadd.PerformClick()
        f.txtstartipadd4.Focus()
        ' Left in the fourth box moves focus to the third.
        PressKey(f.txtstartipadd4, Keys.Left)
        Assert.Equal("txtstartipadd3", f.ActiveControl.Name)
        f.txtstartipadd4.Focus()
        ' Focusing the first box directly keeps the focus there.
        f.txtstartipadd1.Focus()
        Assert.Equal("txtstartipadd1", f.ActiveControl.Name)
        f.txtstartipadd4.Focus()
        ' Tab forward from the fourth box goes to the first mask box.
        f.SelectNextControl(f.txtstartipadd4, True, True, True, True)
        Assert.Equal("txtsubnetmask1", f.ActiveControl.Name)
        Finish(f)
    End Sub

    <Fact>
    Public Sub IPv4PropertiesOkSavesATypedAddressOnceItIsValid()
        ' Rows also runs statements that return no rows, giving an empty list.
        Rows("delete from dev_names")
        Rows("delete from interface_details_temp")
        Rows("insert into dev_names values (1, 'PC1')")
        Rows("insert into interface_details_temp (interface_name, dev_num) values ('Ethernet0', 1)")
        File.WriteAllText(Path.Combine(AppDir, "jconfig_pmt.jcf"), "old")
        File.WriteAllText(Path.Combine(AppDir, "jconfig_tmp.jcf"), "new")
        modsim.system_device = "PC1"
        Dim f As New frmipv4properties
        f.Show()
        f.optusefolloipadd.PerformClick()
        Dim boxes = {f.txtstartipadd1, f.txtstartipadd2, f.txtstartipadd3, f.txtstartipadd4, f.txtsubnetmask1, f.txtsubnetmask2, f.txtsubnetmask3}
        For i = 0 To boxes.Length - 1
            boxes(i).Text = {"30", "0", "0", "2", "255", "255", "255"}(i)
        Next
        Dim seen = WithDialogs(Sub()
                                   ' "300" typed into the DNS box raises the 0-255 message. OK
                                   ' then refuses the mask because its fourth box is empty, so the
                                   ' form stays open.
                                   TypeKeys(f.txtprefdns1, "300")
                                   f.butok.PerformClick()
                               End Sub)
        Assert.Equal({"Invalid ip address,please enter the value between 0-255", "Invalid subnet mask address"}, seen)
        Assert.True(f.Visible)
        f.txtsubnetmask4.Text = "0"
        Assert.Empty(WithDialogs(Sub() f.butok.PerformClick()))
        Assert.False(f.Visible)
        ' The mask is stored as the prefix length 24, and the gateway as "UA".
        Assert.Equal({"Ethernet0|30.0.0.2|24|UA"}, Rows("select interfacetype, ipadd, maskadd, defgateway from pcipv4prop where hostname = 'PC1'"))
        Assert.Equal({"30.0.0.2|24"}, Rows("select interface_ip, interface_mask from interface_details_pmt"))
        ' The working configuration file has been committed over the permanent one.
        Assert.Equal("new", File.ReadAllText(Path.Combine(AppDir, "jconfig_pmt.jcf")).Trim())
        Finish(f)
        f = New frmipv4properties
        f.Show()
        ' A new form edits the third mask octet to 0, giving prefix 16.
        f.txtsubnetmask3.Text = "0"
        Assert.Empty(WithDialogs(Sub() f.butok.PerformClick()))
        Assert.Equal({"Ethernet0|30.0.0.2|16"}, Rows("select interfacetype, ipadd, maskadd from pcipv4prop where hostname = 'PC1'"))
        Assert.Equal({"30.0.0.2|16"}, Rows("select interface_ip, interface_mask from interface_details_pmt"))
        Finish(f)
        f = New frmipv4properties
        f.Show()
        ' A new form shows the stored prefix 16 as 255.255.0.0.
        Assert.Equal({"255", "255", "0", "0"}, {f.txtsubnetmask1.Text, f.txtsubnetmask2.Text, f.txtsubnetmask3.Text, f.txtsubnetmask4.Text})
        Finish(f)
        For Each jcf In {"pmt", "tmp", "roolback"}
            File.Delete(Path.Combine(AppDir, "jconfig_" & jcf & ".jcf"))
        Next
    End Sub
End Class
