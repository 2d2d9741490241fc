Imports System.Reflection
Imports Dorribex

''' <summary>
''' xUnit builds a new instance for every test. The constructor gives each test a fresh database and
''' clears the shared lab globals, and Dispose closes every console left open, so no test sees
''' another test's windows or lab.
''' </summary>
Public Class LabTests
    Implements IDisposable

    Public Sub New()
        FreshDatabase()
        RegisterViewer()
        ' gintlabind is a module-level global that outlives each test. Later asserts expect 0
        ' whenever no lab has been loaded, so it must start at 0 here.
        modsim.gintlabind = 0
        modsim.mnulabmanual = False
        modsim.from_exlabs = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies the open-form list first. Closing a form removes it from
        ' Application.OpenForms, which would break a loop over the live collection.
        For Each console In Application.OpenForms.OfType(Of frmroutsim)().ToList()
            console.Close()
        Next
    End Sub

    ''' <summary>The console as the main window opens it, and the lab window its "Lab manual" button opens.</summary>
    Private Shared Function OpenConsoleAndLabs(ByRef labs As frmlabs) As frmroutsim
        Dim console As New frmroutsim
        ' The console is shown before the click because Button.PerformClick raises Click only when
        ' the button can be selected, which needs it visible.
        console.Show()
        console.cmdlabmanual.PerformClick()
        ' Single fails the test if the button opened no lab window or more than one.
        labs = Application.OpenForms.OfType(Of frmlabs)().Single()
        Return console
    End Function

    Private Shared Sub ClickNode(ByVal labs As frmlabs, ByVal node As TreeNode, ByVal button As MouseButtons)
        ' OnNodeMouseClick is protected, so reflection invokes it to raise NodeMouseClick with the
        ' chosen button, one click, at point 0,0. The left and right buttons take different paths
        ' in the lab window.
        GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(labs.trlabexercise, {New TreeNodeMouseClickEventArgs(node, button, 1, 0, 0)})
    End Sub

    ''' <summary>Answers the view/load dialog with one of its buttons (clicked once the dialog's own loop runs).</summary>
    Private Shared Function Press(ByVal pick As Func(Of frmviewandloadlab, Button)) As Action(Of Form)
        ' BeginInvoke queues the click, so it runs only once ShowDialog is pumping messages. A
        ' direct call would click before the dialog's loop starts.
        Return Sub(f) f.BeginInvoke(New MethodInvoker(AddressOf pick(CType(f, frmviewandloadlab)).PerformClick))
    End Function

    ''' <summary>The console coming to the front, as after the lab window.</summary>
    Private Shared Sub Activate(ByVal console As frmroutsim)
        ' OnActivated is protected. Invoking it raises the console's Activated event without
        ' relying on the desktop moving focus, and the step counter is read only after that event.
        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(console, {EventArgs.Empty})
    End Sub

    Private Shared Function StepCounter(ByVal console As frmroutsim) As String
        ' txtlabsteps is a non-public control array. Element 0 holds the counter as "done/total",
        ' such as "1/2".
        Return CType(GetType(frmroutsim).GetField("txtlabsteps", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(console), Label())(0).Text
    End Function

    Private Shared Function Rows(ByVal sql As String) As String
        ' As the asserts show, fields come back joined by commas and rows by semicolons, as in
        ' "True;False;True".
        Return QueryRows(modsim.con, sql)
    End Function

    <Fact>
    Public Sub LabWindowListsTheLabsBesideTheManualAndJumpsToSectionAndLab()
        Dim labs As frmlabs = Nothing
        Dim console = OpenConsoleAndLabs(labs)
        ' The console's Lab manual button stays disabled while the lab window is open. The lab
        ' window's exit menu enables it again, as the last assert checks.
        Assert.False(console.cmdlabmanual.Enabled)
        Dim viewer = labs.Panel2.Controls.OfType(Of AxAcroPDFLib.AxAcroPDF)().Single()
        Assert.StartsWith("%PDF", File.ReadAllText(viewer.FileName))
        Dim tree = labs.trlabexercise.Nodes
        Assert.Equal({"Router Fundamental Labs", "Static Routing Labs"}, tree.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.Equal({2, 1}, tree.Cast(Of TreeNode)().Select(Function(n) n.Nodes.Count))
        ' A left click on a section node moves the viewer to that section's named destination. A
        ' left click on a lab raises the view/load dialog, and "view" only moves the viewer,
        ' leaving gintlabind at 0.
        ClickNode(labs, tree(0), MouseButtons.Left)
        Assert.Equal("RFMain", viewer.NamedDest)
        WithDialogs(Sub() ClickNode(labs, tree(0).Nodes(1), MouseButtons.Left), Press(Function(d) d.butviewlab))
        Assert.Equal("RF2", viewer.NamedDest)
        Assert.Equal(0, modsim.gintlabind)
        labs.mnuexit.PerformClick()
        Assert.True(console.cmdlabmanual.Enabled)
    End Sub

    <Fact>
    Public Sub LoadedLabCountsTypedStepsAndResumesAfterTheConsoleIsReopened()
        Dim labs As frmlabs = Nothing
        Dim console = OpenConsoleAndLabs(labs)
        ' The console is put into configuration mode before the lab loads. The assert that
        ' "[edit]" is absent later shows that loading the lab replaces that console text.
        TypeKeys(console.txtconsole, vbCr & "configure" & vbCr)
        Dim seen = WithDialogs(Sub() ClickNode(labs, labs.trlabexercise.Nodes(0).Nodes(0), MouseButtons.Left), Press(Function(d) d.butloadlab))
        Assert.Equal({"Lab has been loaded successfully to the simulator"}, seen)
        Activate(console)
        Assert.Equal("0/2", StepCounter(console))
        TypeKeys(console.txtconsole, "show interfaces terse" & vbCr)
        Assert.Equal("1/2", StepCounter(console))
        Assert.DoesNotContain("[edit]", console.txtconsole.Text)
        console.Close()
        ' Closing the console stores the progress: last attempted, not completed, with the lab's
        ' working file named lab1_temp_1.jcf.
        Assert.Equal("1,True,False,lab1_temp_1.jcf", Rows("select labind, last_attempted, lab_completed, lab_conf_filename from Lab_DemoExercises where labind=1"))

        console = OpenConsoleAndLabs(labs)
        ' A right click followed by the load menu loads the lab again with no dialog. It restores
        ' the counter at 1/2, the lab's table file and the commands typed earlier.
        ClickNode(labs, labs.trlabexercise.Nodes(0).Nodes(0), MouseButtons.Right)
        labs.mnuloadlab.PerformClick()
        Activate(console)
        Assert.Equal("1/2", StepCounter(console))
        Assert.EndsWith("\labs\lab1.tbl", modsim.strjfilepath)
        Assert.StartsWith("user@R1>show interfaces terse" & vbCrLf, modsim.strtmpuserconsolecommands)
        TypeKeys(console.txtconsole, "ping 10.0.0.2" & vbCr)
        Assert.Equal("2/2", StepCounter(console))
        ' The second step completes the lab, so both the exercise row and the answer row are
        ' flagged.
        Assert.Equal("True,True", Rows("select e.lab_completed, a.labsuccess from Lab_DemoExercises e, Lab_DemoAnswers a where e.labind=1 and a.labind=1"))
    End Sub

    <Fact>
    Public Sub LabOutsideTheDemoLoadListIsRefused()
        Dim labs As frmlabs = Nothing
        Dim console = OpenConsoleAndLabs(labs)
        ' This is the only lab under the second section; the demo refuses to load it.
        ClickNode(labs, labs.trlabexercise.Nodes(1).Nodes(0), MouseButtons.Right)
        Dim listOnTop As Boolean
        ' While the message box is open, the answer function records whether the lab window was
        ' TopMost. The assert that it was not shows the list never covers the message.
        Dim seen = WithDialogs(Sub() labs.mnuloadlab.PerformClick(), New Func(Of DialogResult)(Function()
                                                                                                   listOnTop = labs.TopMost
                                                                                                   Return DialogResult.OK
                                                                                               End Function))
        Assert.Equal({"Demo version doesn't support this lab"}, seen)
        Assert.False(listOnTop)
        Assert.Equal(0, modsim.gintlabind)
    End Sub

    <Fact>
    Public Sub StepsCountOnlyAsTypedAtTheirDevicePromptAndAllStepsCompleteTheLab()
        Dim labs As frmlabs = Nothing
        Dim console = OpenConsoleAndLabs(labs)
        ClickNode(labs, labs.trlabexercise.Nodes(0).Nodes(1), MouseButtons.Right)
        WithDialogs(Sub() labs.mnuloadlab.PerformClick())
        Activate(console)
        ' "commit" typed at the operational prompt is not counted. Upper-case "CONFIGURE" still
        ' enters configuration mode, and the counter goes from 0/2 to 2/2, so both typed lines
        ' counted there.
        TypeKeys(console.txtconsole, "commit" & vbCr)
        Assert.Equal("0/2", StepCounter(console))
        TypeKeys(console.txtconsole, "CONFIGURE" & vbCr & "commit" & vbCr)
        Assert.Equal("2/2", StepCounter(console))
        Assert.Equal("True,True,True", Rows("select last_attempted, lab_completed, labsuccess from Lab_DemoExercises e, Lab_DemoAnswers a where e.labind=2 and a.labind=2"))
        ' Completing lab 2 writes lab2_temp_2.tbl under user_conf.
        Assert.True(File.Exists(Path.Combine(AppDir, "user_conf", "lab2_temp_2.tbl")))
    End Sub

    <Fact>
    Public Sub ResetAndBookmarkSetTheLabFlagsAndResetTheOpenConsole()
        Dim labs As frmlabs = Nothing
        Dim console = OpenConsoleAndLabs(labs)
        Dim lab1 = labs.trlabexercise.Nodes(0).Nodes(0)
        ClickNode(labs, lab1, MouseButtons.Right)
        WithDialogs(Sub() labs.mnuloadlab.PerformClick())
        Activate(console)
        TypeKeys(console.txtconsole, "show interfaces terse" & vbCr)
        ' Closing the console saves progress. Then lab 1 is reloaded into a new console, so the
        ' reset below acts on an open console that has progress.
        console.Close()
        console = OpenConsoleAndLabs(labs)
        ' The reopened lab window builds a new tree, so the node is fetched again.
        lab1 = labs.trlabexercise.Nodes(0).Nodes(0)
        ClickNode(labs, lab1, MouseButtons.Right)
        labs.mnuloadlab.PerformClick()
        ClickNode(labs, lab1, MouseButtons.Right)
        ' Reset first asks for confirmation, answered Yes, then reports success.
        Assert.Equal({"Do you want to reset this lab?", "Lab has been reset to default values"}, WithDialogs(Sub() labs.mnuresetlabs.PerformClick(), DialogResult.Yes))
        Assert.Equal("0/2", StepCounter(console))
        Assert.EndsWith("user@R1>", console.txtconsole.Text)
        ' After the reset, last_attempted is cleared, lab_reset is set, the file name goes back to
        ' NA, and the stored answer for the typed command is False. The working file is deleted as
        ' well.
        Assert.Equal("False,True,NA,False", Rows("select e.last_attempted, e.lab_reset, e.lab_conf_filename, c.userans from Lab_DemoExercises e, LabDemoConsole_Answers c where e.labind=1 and c.labind=1 and c.command='show interfaces terse'"))
        Assert.False(File.Exists(Path.Combine(AppDir, "user_conf", "lab1_temp_1.jcf")))
        ' Counting starts again from zero: the ping alone now gives 1/2.
        TypeKeys(console.txtconsole, "ping 10.0.0.2" & vbCr)
        Assert.Equal("1/2", StepCounter(console))

        ClickNode(labs, lab1, MouseButtons.Right)
        labs.mnubookmarklab.PerformClick()
        ' Bookmarking the second section node marks its lab, the third row by labind, so the rows
        ' read True;False;True.
        ClickNode(labs, labs.trlabexercise.Nodes(1), MouseButtons.Right)
        labs.mnubookmarklab.PerformClick()
        Assert.Equal("True;False;True", Rows("select lab_bookmarked from Lab_DemoExercises order by labind"))
        ' A bookmarked lab is drawn with a bold font.
        Assert.True(lab1.NodeFont.Bold)
        labs.mnuclearbookmarks.PerformClick()
        Assert.Equal("False;False;False", Rows("select lab_bookmarked from Lab_DemoExercises order by labind"))
    End Sub
End Class
