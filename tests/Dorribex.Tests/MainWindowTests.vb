Imports System.Reflection
Imports Dorribex

Public Class MainWindowTests

    ''' <summary>
    ''' Each test starts on a fresh database with the open-window flags cleared.
    ''' </summary>
    Public Sub New()
        FreshDatabase()
        modsim.blnisfrunning = False
        modsim.gblnnetdes = False
    End Sub

    ''' <summary>The main window shown as the program's start shows it, the viewer stand-in registered.</summary>
    Private Shared Function ShowMain() As frmnetsimmain
        ' The console button looks for the viewer's registry key and refuses without it, so the
        ' key is written before any window is built.
        RegisterViewer()
        Dim main As New frmnetsimmain
        main.Show()
        Return main
    End Function

    Private Shared Function OpenOf(Of T As Form)() As List(Of T)
        Return Application.OpenForms.OfType(Of T)().ToList()
    End Function

    ''' <summary>A command on the program's connection (late bound: the framework's OleDb names clash with the stand-in's).</summary>
    Private Shared Function Command(ByVal sql As String) As Object
        ' Activator picks the (string, connection) constructor. The result is an Object, so
        ' ExecuteNonQuery and ExecuteReader bind late.
        Return Activator.CreateInstance(modsim.con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), sql, modsim.con)
    End Function

    <Fact>
    Public Sub ProgramStartOpensDatabaseAndMainWindowAndExitSavesItsPlace()
        ' The pristine copy overwrites the working database, so the start opens known data.
        File.Copy(Path.Combine(AppDir, "junos_cmds.pristine"), Path.Combine(AppDir, "junos_cmds.mdb"), True)
        Dim app As New Dorribex.My.MyApplication
        Dim shown As Boolean = False
        Dim conopen As Boolean = False
        Dim main As Form = Nothing
        ' The handler runs each time the message loop goes idle. The shown flag makes it act only
        ' once the main window is visible. It records the connection state, sets normal bounds and
        ' closes the window, so Run returns.
        Dim idle As EventHandler = Sub(s, e)
                                       main = Application.OpenForms.OfType(Of frmnetsimmain)().FirstOrDefault()
                                       If main IsNot Nothing AndAlso main.Visible AndAlso Not shown Then
                                           shown = True
                                           conopen = modsim.con.State = Data.ConnectionState.Open
                                           main.WindowState = FormWindowState.Normal
                                           main.Bounds = New Drawing.Rectangle(40, 30, 900, 700)
                                           main.Close()
                                       End If
                                   End Sub
        AddHandler Application.Idle, idle
        Try
            app.Run(New String() {})
        Finally
            ' Finally removes the handler, so message loops in later tests never run it.
            RemoveHandler Application.Idle, idle
        End Try
        Assert.True(shown)
        Assert.True(conopen)
        ' A new main window must come back with the bounds saved when the earlier window closed:
        ' Normal state and the rectangle 40,30,900,700.
        Dim again As New frmnetsimmain
        Dim state As FormWindowState
        ' The state as the start leaves it, read before the window is shown (plain Xvfb maximizes nothing).
        AddHandler again.Load, Sub() state = again.WindowState
        again.Show()
        Assert.Equal({FormWindowState.Normal, New Drawing.Rectangle(40, 30, 900, 700)}, {state, again.Bounds})
        again.Dispose()
    End Sub

    <Fact>
    Public Sub ConsoleOpensOnceAndHoldsTheMainWindowOpen()
        Dim main = ShowMain()
        ' The menu opens the first console. The button then refuses a second one, and closing the
        ' main window is refused while the console is open.
        WithDialogs(Sub() main.mnunetsim.PerformClick())
        Dim console = OpenOf(Of frmroutsim)().Single()
        Dim seen = WithDialogs(Sub()
                                   main.butopennetsimconsole.PerformClick()
                                   main.Close()
                               End Sub)
        Assert.Equal({"Close any other open windows to run the simulator or Already opened", "Close any other open windows before closing the main window"}, seen)
        Assert.Single(OpenOf(Of frmroutsim)())
        Assert.True(main.Visible)
        WithDialogs(Sub() console.Close())
        ' Closing the console clears blnisfrunning, the flag the refusals above depend on.
        Assert.False(modsim.blnisfrunning)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub ConsoleWithoutViewerGetsTheNotInstalledAnswer()
        Dim main = ShowMain()
        ' Deleting the viewer's key makes the check fail. The first message is answered OK and the
        ' install question No. Finally writes the key again for later tests.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Adobe\Acrobat Reader")
        Try
            Dim seen = WithDialogs(Sub() main.butopennetsimconsole.PerformClick(), DialogResult.OK, DialogResult.No)
            Assert.Equal({"Acrobat Reader is not installed", "Do you want to install?"}, seen)
            Assert.Empty(OpenOf(Of frmroutsim)())
        Finally
            RegisterViewer()
            main.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub GuiSimulatorMarkerHoldsTheMainWindowUntilTheSimulatorCloses()
        Dim main = ShowMain()
        ' The marker file exists while the GUI simulator is open. Every other entry point, and
        ' exit, is refused until it closes.
        Dim marker = Path.Combine(AppDir, "labs", "junipernetsimgui.txt")
        main.butopennetsimgui.PerformClick()
        ' The GUI window is found by its title, as Single with a predicate.
        Dim gui = OpenOf(Of Form)().Single(Function(f) f.Text = "GUI network simulator stand-in")
        Assert.True(File.Exists(marker))
        ' The launched window's first control shows text containing the application directory.
        Assert.Contains(AppDir, gui.Controls(0).Text)
        Dim seen = WithDialogs(Sub()
                                   main.butopennetsimconsole.PerformClick()
                                   main.mnunetsimgui.PerformClick()
                                   main.butnetworkdes.PerformClick()
                                   main.mnunetess.PerformClick()
                                   main.Close()
                               End Sub)
        Assert.Equal({"Juniper GNC is opened", "Juniper GNC is already opened", "Juniper GNC is opened, close it to run network designer",
                      "Juniper GNC is opened , close it to open the manual", "Close any other open windows before closing the main window"}, seen)
        gui.Close()
        Assert.False(File.Exists(marker))
        main.Dispose()
        ' A leftover marker is deleted when a new main window starts, as the next two lines check.
        File.WriteAllText(marker, "")
        ShowMain().Dispose()
        Assert.False(File.Exists(marker))
    End Sub

    <Fact>
    Public Sub NotesTreeMovesTheViewerToSectionsAndTopics()
        Dim main = ShowMain()
        main.butnetworkess.PerformClick()
        Dim notes = OpenOf(Of frmnetworkess)().Single()
        Dim viewer = AllControls(notes).OfType(Of AxAcroPDFLib.AxAcroPDF)().Single()
        Dim tree = notes.trlabexercise
        Dim click = Sub(n As TreeNode) GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {New TreeNodeMouseClickEventArgs(n, MouseButtons.Left, 1, 0, 0)})
        Assert.Equal({"Introduction", "Subnetting"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        ' Section nodes map to section destinations: the second node gives "subnetting", and a
        ' topic under the first gives "topic2".
        click(tree.Nodes(1))
        Assert.Equal("subnetting", viewer.NamedDest)
        click(tree.Nodes(0).Nodes(1))
        Assert.Equal("topic2", viewer.NamedDest)
        ' The notes menu entry is refused while the notes window is open. The window's exit clears
        ' blnisfrunning.
        Assert.Equal({"Already opened or close any other open windows to run the manual"}, WithDialogs(Sub() main.mnunetess.PerformClick()))
        notes.mnuexit.PerformClick()
        Assert.False(modsim.blnisfrunning)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub RestoreBringsBackTheBackedUpLabStateAndConfigFiles()
        Dim main = ShowMain()
        Dim backup = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "user_backup", "se-cbtJuniperNetSim")
        ' The backup folder is removed first, so the first restore finds nothing and fails with
        ' its message.
        If Directory.Exists(backup) Then Directory.Delete(backup, True)
        Dim conf = Path.Combine(AppDir, "user_conf", "lab1_temp_1.jcf")
        File.WriteAllText(conf, "saved")
        ' State and file are set before the backup. Then the state is cleared and the file
        ' deleted, so the second restore must bring both back.
        Command("update Lab_DemoExercises set lab_completed = true, lab_conf_filename = 'lab1_temp_1'").ExecuteNonQuery()
        Dim seen = WithDialogs(Sub()
                                   main.butrestorelabconf.PerformClick()
                                   main.butbackuplabconf.PerformClick()
                               End Sub)
        Command("update Lab_DemoExercises set lab_completed = false, lab_conf_filename = 'NA'").ExecuteNonQuery()
        File.Delete(conf)
        seen.AddRange(WithDialogs(Sub() main.mnurestorelabconf.PerformClick()))
        Assert.Equal("Could not restore ,backup files not exists", seen(0))
        Assert.StartsWith("Backedup successfuly", seen(1))
        Assert.Equal("Lab configuration restored successfuly", seen(2))
        ' The reader is late-bound; only the first row is checked.
        Dim rdr = Command("select lab_completed, lab_conf_filename from Lab_DemoExercises").ExecuteReader()
        rdr.Read()
        Assert.Equal({True, "lab1_temp_1"}, {rdr(0), rdr(1)})
        rdr.Close()
        Assert.Equal("saved", File.ReadAllText(conf))
        File.Delete(conf)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTheVersion()
        Dim main = ShowMain()
        Dim version As String = Nothing
        ' The handler reads the version label, then clicks OK to close the about box.
        WithDialogs(Sub() main.mnuabout.PerformClick(), New Action(Of Form)(Sub(f)
                                                                                 version = CType(f, frmabout).lblversion.Text
                                                                                 CType(f, frmabout).butok.PerformClick()
                                                                             End Sub))
        Assert.Equal("Version 4.7.0", version)
        main.Dispose()
    End Sub

    <Fact>
    Public Sub ExitIsRefusedWhileTheDesignerIsOpen()
        Dim main = ShowMain()
        main.butnetworkdes.PerformClick()
        ' While the designer is open, its menu entry and the exit button are both refused, and the
        ' main window stays visible.
        Dim designer = OpenOf(Of frmnetdes)().Single()
        Assert.Equal({"Network designer is already opened", "Close any other open windows before closing the main window"},
                     WithDialogs(Sub()
                                     main.mnunetdes.PerformClick()
                                     main.butexit.PerformClick()
                                 End Sub))
        Assert.True(main.Visible)
        designer.Dispose()
        main.Dispose()
    End Sub
End Class
