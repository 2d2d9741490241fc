Imports System.Reflection
Imports Dorribex
Imports MiveMex

''' <summary>
''' The exam part (MiveMex): its start and launcher, and the question windows as the mode chooser
''' creates them, on a fresh exam database, with the simulator's console inside; then the answer
''' check and the simlet scoring they rest on.
''' </summary>
Public Class ExamTests
    Implements IDisposable

    Public Sub New()
        FreshDatabase()
        ' Module-level simulator and exam state outlives a single test in the same process, so it
        ' is set back to these starting values before each test runs.
        modsim.not_first_cmd = False
        modsim.telnet_session = False
        modsim.gintlabind = 0
        ' Overwriting exam.mdb with the pristine copy means answers, scores and flags saved by an
        ' earlier test never reach the next one; the True argument permits the overwrite.
        File.Copy(Path.Combine(AppDir, "exam.pristine"), Path.Combine(AppDir, "exam.mdb"), True)
        If modexam.con IsNot Nothing Then modexam.con.Close()
        ' The connection is built by reflection from the OleDbConnection type as the assembly
        ' holding frmmode resolves it, with a connection string naming the fresh copy; Exam below
        ' reads through this same modexam.con.
        modexam.con = Activator.CreateInstance(GetType(frmmode).Assembly.GetType("System.Data.OleDb.OleDbConnection"), "Data Source=" & Path.Combine(AppDir, "exam.mdb"))
        modexam.con.Open()
        ' These three flags select the normal, exam, review and result behaviour of the question
        ' windows, which the tests later switch on one at a time.
        modexam.gblnExamMode = False
        modexam.gblnrevbutclk = False
        modexam.gblnResOpen = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a snapshot because disposing a form removes it from Application.OpenForms.
        ' Leaving windows open would break the later Single() lookups on OpenForms, which throw
        ' when two windows of a type exist.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Assembly Is GetType(frmmode).Assembly).ToList()
            f.Dispose()
        Next
    End Sub

    ''' <summary>Question qid in the window the mode chooser picks for it, shown (the load message answered).</summary>
    Private Shared Function Open(Of T As {Form, New})(ByVal qid As Integer) As T
        ' The global is set before the form is created, because the window takes its question from
        ' it.
        modexam.gintqid = qid
        Dim f As New T
        WithDialogs(Sub() f.Show())
        Return f
    End Function

    Private Shared Function ConsoleIn(ByVal f As Form) As RichTextBox
        ' Single() throws unless the window holds exactly one embedded frmroutsim, so a test fails
        ' loudly rather than reading the wrong console.
        Return AllControls(f).OfType(Of frmroutsim)().Single().txtconsole
    End Function

    Private Shared Function Text(ByVal f As Form) As String
        ' Carriage returns are dropped so assertions can write line breaks as vbLf alone.
        Return ConsoleIn(f).Text.Replace(vbCr, "")
    End Function

    Private Shared Function Exam(ByVal sql As String) As String
        ' Rows come back with columns joined by commas and rows by semicolons, e.g.
        ' "1,True;2,False" for two rows of index and flag.
        Return QueryRows(modexam.con, sql)
    End Function

    ''' <summary>Runs the start (modexam.Main) while act(form) is called on each new window it shows, until act ends the application.</summary>
    Private Shared Sub Start(ByVal act As Action(Of Form))
        ' done.Add returns False for a form already seen, so the filter passes each window to act
        ' only once, on the first tick it is visible.
        Dim done As New HashSet(Of Form)
        ' Tick fires only while a message loop runs on this thread, so the timer is started before
        ' modexam.Main, which does not return until the application ends.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' ToList snapshots the forms, because act may open or close
                                   ' windows and change OpenForms during the loop.
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.Visible AndAlso done.Add(o)).ToList()
                                       act(f)
                                   Next
                               End Sub
        timer.Start()
        modexam.Main()
        timer.Dispose()
    End Sub

    <Fact>
    Public Sub TheStartShowsTheLauncherWhoseExamChoiceOpensTheModeChooser()
        Dim launch As frmexnetsim = Nothing
        Dim chooser As frmmode = Nothing
        Dim prevreport As Boolean
        Start(Sub(f)
                  ' Any window other than the launcher is taken to be the mode chooser.
                  If TypeOf f Is frmexnetsim Then
                      launch = f
                      launch.rdoexsim.Checked = True
                      launch.butnext.PerformClick()
                  Else
                      chooser = f
                      ' The flag is read before Close, while the chooser is still open.
                      prevreport = chooser.rdoprevreport.Visible
                      chooser.Close()
                  End If
              End Sub)
        Assert.True(launch.IsDisposed And prevreport)
        ' The fresh database yields question ids 1 to 5, which are the questions the later tests
        ' open.
        Assert.Equal({"1", "2", "3", "4", "5"}, chooser.cboqid.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
    End Sub

    <Fact>
    Public Sub BackShowsThePreviousScreenWhoseNextReturnsToTheLauncher()
        Dim launch As New frmexnetsim
        launch.Show()
        ' Back disposes the launcher and brings up exactly one frmsingleuser, whose Next reopens a
        ' launcher.
        launch.butback.PerformClick()
        Dim previous = Application.OpenForms.OfType(Of frmsingleuser)().Single()
        Assert.True(launch.IsDisposed)
        previous.butnext.PerformClick()
        Assert.True(previous.IsDisposed)
        Assert.True(Application.OpenForms.OfType(Of frmexnetsim)().Single().Visible)
    End Sub

    ''' <summary>Whether the X server shows the window, asked on a connection of its own.</summary>
    Private Shared Function Mapped(ByVal handle As IntPtr) As Boolean
        ' Mono's X11 backend is reached through its non-public types. A separate display
        ' connection is opened so the query can run from the watcher's background thread.
        Dim x11 As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        Dim display As Object = x11.GetMethod("XOpenDisplay", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {IntPtr.Zero})
        ' Reflection copies ByRef arguments back into the args array, so the attributes structure
        ' filled by XGetWindowAttributes is read from args(2).
        Dim args As Object() = {display, handle, Activator.CreateInstance(GetType(Form).Assembly.GetType("System.Windows.Forms.XWindowAttributes"))}
        x11.GetMethod("XGetWindowAttributes", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, args)
        x11.GetMethod("XCloseDisplay", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {display})
        ' In Xlib, a map_state of 2 is IsViewable; unmapped or unviewable windows give 0 or 1.
        Return CInt(args(2).GetType().GetField("map_state", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(args(2))) = 2
    End Function

    <Fact>
    Public Sub NetworkSimulatorStartsTheSimulatorBesideTheHiddenLauncherAndShowsTheLauncherAgain()
        Dim launch As New frmexnetsim
        launch.Show()
        Dim handle = launch.Handle
        Dim started As String = Nothing
        Dim shownMeanwhile As Boolean = True
        ' The launcher waits for the simulator, a child of this process; this ends it once it runs.
        Dim watcher = Threading.Tasks.Task.Run(Sub()
                                                   ' The deadline ends the scan after 60 seconds even
                                                   ' if no child process ever appears.
                                                   Dim deadline = Now.AddSeconds(60)
                                                   Do While started Is Nothing And Now < deadline
                                                       ' Each directory under /proc whose name is all
                                                       ' digits belongs to one running process.
                                                       For Each proc In Directory.GetDirectories("/proc").Where(Function(d) Path.GetFileName(d).All(AddressOf Char.IsDigit))
                                                           Try
                                                               ' The stat line is split after the last ")" because
                                                               ' the process name in parentheses may itself contain
                                                               ' spaces. For "812 (mono) S 700 …" the tail " S 700
                                                               ' …" splits to "", "S", "700", so item 2 is the
                                                               ' parent id compared with ours.
                                                               If File.ReadAllText(proc & "/stat").Split(")"c).Last().Split(" "c)(2) = CStr(Process.GetCurrentProcess().Id) Then
                                                                   ' The two-second pause gives the launcher time to
                                                                   ' hide before its mapping is checked.
                                                                   Threading.Thread.Sleep(2000)
                                                                   shownMeanwhile = Mapped(handle)
                                                                   ' cmdline separates arguments with NUL characters,
                                                                   ' which are turned into spaces for the Contains
                                                                   ' check.
                                                                   started = File.ReadAllText(proc & "/cmdline").Replace(vbNullChar, " ")
                                                                   ' Killing the child releases the launcher's wait, so
                                                                   ' the click below can return.
                                                                   Process.GetProcessById(CInt(Path.GetFileName(proc))).Kill()
                                                                   Exit For
                                                               End If
                                                           Catch ex As Exception
                                                           End Try
                                                       Next
                                                   Loop
                                               End Sub)
        ' The click blocks on this thread until the watcher kills the simulator.
        launch.butnext.PerformClick()
        Assert.Contains("Juniper-Demo.exe jncia", started)
        Assert.False(shownMeanwhile)
        Assert.True(launch.Visible)
    End Sub

    <Fact>
    Public Sub ModeChooserOpensEachQuestionInTheWindowOfItsKind()
        Dim chooser As New frmmode
        chooser.Show()
        Dim kinds As New List(Of String)
        For Each qid In {2, 4, 5}
            ' Items are "1" to "5" in order, so id qid sits at index qid − 1.
            chooser.cboqid.SelectedIndex = qid - 1
            Dim record As Action(Of Form) = Sub(f)
                                                kinds.Add(f.GetType().Name)
                                                ' Setting DialogResult on a modal form closes it, so
                                                ' each window is recorded by type name and
                                                ' dismissed.
                                                f.DialogResult = DialogResult.Cancel
                                            End Sub
            WithDialogs(Sub() chooser.butopen.PerformClick(), record, record)
        Next
        Assert.Equal({"frmsimulator", "frmsimlet", "frmexhibit"}, kinds)
    End Sub

    <Fact>
    Public Sub SaveRecordsTheSessionAndFlagsTheExpectedCommandsTypedAndReopeningShowsIt()
        Dim sim = Open(Of frmsimulator)(1)
        Assert.Equal("On R1 display the interfaces in brief and verify that R2 (10.0.0.2) can be reached.", sim.lblsimuques.Text)
        ' "show version" is not an expected command, so only index 1 gets flagged.
        TypeKeys(ConsoleIn(sim), "show interfaces terse" & vbCr & "show version" & vbCr)
        sim.butsave.PerformClick()
        ' The session is written to Simures as Sim_ followed by the question id.
        Assert.Contains("user@R1>show version", File.ReadAllText(Path.Combine(AppDir, "Simures", "Sim_1.txt")))
        Assert.Equal("Sim_1", Exam("select Simuresfilename from Simulator_Confpath where Qid=1"))
        Assert.Equal("1,True;2,False", Exam("select [Index], CmdTyped from Simulator_commands where Qid=1"))
        Dim again = Open(Of frmsimulator)(1)
        ' Reopening replays the saved transcript into the console.
        Assert.Contains("user@R1>show interfaces terse" & vbLf & vbLf & "interface", Text(again))
    End Sub

    <Fact>
    Public Sub ResetClearsTheConsoleAndTheFlags()
        Dim sim = Open(Of frmsimulator)(1)
        TypeKeys(ConsoleIn(sim), "show interfaces terse" & vbCr)
        sim.butsave.PerformClick()
        sim = Open(Of frmsimulator)(1)
        ' WithDialogs returns the texts of the messages shown and answers them Yes.
        Assert.Equal({"Do you want to reset the answer?"}, WithDialogs(Sub() sim.butreset.PerformClick(), DialogResult.Yes))
        Assert.Equal("1,False;2,False", Exam("select [Index], CmdTyped from Simulator_commands where Qid=1"))
        ' Reset also clears the Attempted mark of the question.
        Assert.Equal("0", Exam("select count(*) from QuestIds where Qid=1 and Attempted=yes"))
        Assert.DoesNotContain("show interfaces", Text(sim))
    End Sub

    <Fact>
    Public Sub ShowAnswerListsTheExpectedCommandsAndHidingClearsTheConsole()
        Dim sim = Open(Of frmsimulator)(2)
        sim.butshowans.PerformClick()
        ' Show answer replaces the console with the expected commands, each followed by a trailing
        ' space; the second click restores the simulator banner.
        Assert.StartsWith("Commands" & vbLf & "R1>traceroute 20.0.0.2 " & vbLf & "R1>configure " & vbLf & "R1#commit " & vbLf & "commit complete" & vbLf & "user@R1>", Text(sim))
        sim.butshowans.PerformClick()
        Assert.StartsWith("          The router simulator", Text(sim))
    End Sub

    <Fact>
    Public Sub ExhibitShowsTheDiagramOfTheQuestionsLab()
        Dim sim = Open(Of frmsimulator)(1)
        Dim shown As String = Nothing
        WithDialogs(Sub() sim.butexhibit.PerformClick(), CType(Sub(f As Form)
                                                                   shown = f.GetType().Name
                                                                   f.Close()
                                                               End Sub, Action(Of Form)))
        Assert.Equal("frmNetdgm", shown)
        ' The lab picture's path is kept in modsim.ndgmpath with Windows separators.
        Assert.EndsWith("exp_conf\lab1.jpg", modsim.ndgmpath)
    End Sub

    <Fact>
    Public Sub FlashCardShowsTheExplanationAndExamModeHidesItWithTheAnswer()
        Dim sim = Open(Of frmsimulator)(1)
        Dim card As String = Nothing
        WithDialogs(Sub() sim.butexpln.PerformClick(), CType(Sub(f As Form)
                                                                 card = CType(f, frmhtmlflashcard).txtexpln.Text
                                                                 f.Close()
                                                             End Sub, Action(Of Form)))
        Assert.StartsWith("show interfaces terse lists", card)
        ' Exam mode is switched on only after the flash card check, so it affects just the window
        ' opened next.
        modexam.gblnExamMode = True
        sim = Open(Of frmsimulator)(1)
        Assert.False(sim.butshowans.Visible Or sim.butexpln.Visible)
    End Sub

    <Fact>
    Public Sub ResultShowsTheCommandsOnlyWhenOneWasMissedAndReviewAlways()
        Dim heading = "Correct command for this question is as follows"
        TypeKeys(ConsoleIn(Open(Of frmsimulator)(1)), "show interfaces terse" & vbCr)
        Application.OpenForms.OfType(Of frmsimulator)().Single().butsave.PerformClick()
        ' In the result view, save is disabled. The heading appears here because expected command
        ' 2 was never typed.
        modexam.gblnResOpen = True
        Dim result = Open(Of frmsimulator)(1)
        Assert.False(result.butsave.Enabled)
        Assert.Contains("user@R1>show interfaces terse" & vbLf, Text(result))
        Assert.Contains(heading & vbLf & "R1>show interfaces terse", Text(result))
        ' The update marks every command as typed, with the command built by reflection from the
        ' connection's own assembly, so no command is missed and the heading disappears.
        Dim cmd As Object = Activator.CreateInstance(modexam.con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), "update Simulator_commands set CmdTyped=1", modexam.con)
        cmd.ExecuteNonQuery()
        Assert.DoesNotContain(heading, Text(Open(Of frmsimulator)(1)))
        modexam.gblnResOpen = False
        ' Review shows the heading even when every command was typed.
        modexam.gblnrevbutclk = True
        Assert.Contains(heading, Text(Open(Of frmsimulator)(1)))
    End Sub

    <Fact>
    Public Sub OnlyTheWholeLineAtTheExpectedPromptCountsInAnyCase()
        Dim sim = Open(Of frmsimulator)(1)
        ' "show interfaces terse" typed after "configure" sits at another prompt and does not
        ' count, and "show interfaces" is only part of the line, so neither flag is set.
        TypeKeys(ConsoleIn(sim), "configure" & vbCr & "show interfaces terse" & vbCr & "exit" & vbCr & "show interfaces" & vbCr)
        sim.butsave.PerformClick()
        Assert.Equal("1,False;2,False", Exam("select [Index], CmdTyped from Simulator_commands where Qid=1"))
        sim = Open(Of frmsimulator)(1)
        TypeKeys(ConsoleIn(sim), "SHOW INTERFACES TERSE" & vbCr)
        sim.butsave.PerformClick()
        Assert.Equal("1,True;2,False", Exam("select [Index], CmdTyped from Simulator_commands where Qid=1"))
    End Sub

    ''' <summary>Clicks sub-question button n of a simlet (the program listens for the mouse press).</summary>
    Private Shared Sub SubQuestion(ByVal simlet As frmsimlet, ByVal n As Integer)
        Dim button = simlet.panelansoption.Controls.OfType(Of Button)().Single(Function(b) b.Name = "buttestsimques" & n)
        ' OnMouseDown is protected, so it is invoked by reflection; it raises the button's
        ' MouseDown handlers, which PerformClick would not reach.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
    End Sub

    Private Shared Function Options(Of T As ButtonBase)(ByVal simlet As frmsimlet) As List(Of T)
        ' The options come back in the panel's control order, which the tests' indexes rely on.
        ' The controls are rebuilt for each sub-question, so the list is read again after every
        ' switch.
        Return simlet.panelansoption.Controls.OfType(Of T)().ToList()
    End Function

    <Fact>
    Public Sub SimletSavesTheAnswersAndScoreOfASubQuestionWhenAnotherIsChosen()
        Dim simlet = Open(Of frmsimlet)(3)
        Assert.Equal({"1", "2", "3"}, simlet.panelansoption.Controls.OfType(Of Button)().Where(Function(b) b.Visible).Select(Function(b) b.Text))
        ' The second radio button is the correct pick for sub-question 1, as its score of 1 below
        ' shows.
        Options(Of RadioButton)(simlet)(1).Checked = True
        SubQuestion(simlet, 2)
        Dim boxes = Options(Of CheckBox)(simlet)
        boxes(0).Checked = True
        SubQuestion(simlet, 3)
        ' Leaving a sub-question saves it. Sub-question 2 scores 0 with only its first box ticked,
        ' and 1 once the second box is added.
        Assert.Equal("1,1;2,0;3,0", Exam("select SubQid, score from Simlet_SubQus where Qid=3"))
        SubQuestion(simlet, 2)
        boxes = Options(Of CheckBox)(simlet)
        Assert.True(boxes(0).Checked)
        boxes(1).Checked = True
        simlet.butclose.PerformClick()
        Assert.Equal("1,1;2,1;3,0", Exam("select SubQid, score from Simlet_SubQus where Qid=3"))
        ' The newest rows come first, holding the selections 2 and then 1 for sub-question 2.
        Assert.Equal("2,2;2,1", Exam("select SubQid, AnsSel from Simlet_Ans where Qid=3 and AnsSel<>0 and SubQid=2 order by AnsId desc"))
    End Sub

    <Fact>
    Public Sub AMultipleAnswerScoresOnlyWithEveryCorrectOptionAndNoOther()
        Dim simlet = Open(Of frmsimlet)(4)
        Dim boxes = Options(Of CheckBox)(simlet)
        ' Ticking all three boxes scores 0, while unticking the first scores 1. So the correct set
        ' is boxes 2 and 3, matching the ticks from show answer in the next test.
        boxes.ForEach(Sub(b) b.Checked = True)
        SubQuestion(simlet, 2)
        Assert.Equal("1,0;2,0", Exam("select SubQid, score from Simlet_SubQus where Qid=4"))
        SubQuestion(simlet, 1)
        Options(Of CheckBox)(simlet)(0).Checked = False
        simlet.butclose.PerformClick()
        Assert.Equal("1,1;2,0", Exam("select SubQid, score from Simlet_SubQus where Qid=4"))
    End Sub

    <Fact>
    Public Sub SimletShowAnswerTicksTheCorrectOptionsAndResetClearsAnswersAndScores()
        Dim simlet = Open(Of frmsimlet)(4)
        simlet.butshowans.PerformClick()
        Assert.Equal({False, True, True}, Options(Of CheckBox)(simlet).Select(Function(b) b.Checked))
        SubQuestion(simlet, 2)
        ' Switching away saves the shown answer, which scores 1.
        Assert.Equal("1,1", Exam("select SubQid, score from Simlet_SubQus where Qid=4 and score<>0"))
        Options(Of RadioButton)(simlet)(0).Checked = True
        Assert.Equal({"Do you want to reset the answer?"}, WithDialogs(Sub() simlet.butreset.PerformClick(), DialogResult.Yes))
        Assert.False(Options(Of RadioButton)(simlet)(0).Checked)
        ' Reset clears the pick in the current sub-question, while the score already stored for
        ' sub-question 1 stays at 1.
        Assert.Equal("1,1", Exam("select SubQid, score from Simlet_SubQus where Qid=4 and score<>0"))
    End Sub

    <Fact>
    Public Sub SimletReviewLocksTheOptionsAndColoursPicksRedOrGreen()
        Dim simlet = Open(Of frmsimlet)(3)
        SubQuestion(simlet, 3)
        ' The first radio button is a wrong pick for sub-question 3.
        Options(Of RadioButton)(simlet)(0).Checked = True
        simlet.butclose.PerformClick()
        modexam.gblnrevbutclk = True
        simlet = Open(Of frmsimlet)(3)
        SubQuestion(simlet, 3)
        Dim picks = Options(Of RadioButton)(simlet)
        Assert.False(picks.Any(Function(p) p.Enabled) Or simlet.butreset.Visible)
        ' In review, the wrong pick is coloured red (255, 106, 106) and the correct second option
        ' pale green.
        Assert.Equal({Drawing.Color.FromArgb(255, 106, 106).ToArgb(), Drawing.Color.PaleGreen.ToArgb()}, picks.Take(2).Select(Function(p) p.BackColor.ToArgb()))
    End Sub

    <Fact>
    Public Sub SimletResultColoursEachMultipleAnswerPickByItsOwnCorrectness()
        Dim simlet = Open(Of frmsimlet)(4)
        Dim boxes = Options(Of CheckBox)(simlet)
        boxes(0).Checked = True
        boxes(2).Checked = True
        simlet.butclose.PerformClick()
        modexam.gblnResOpen = True
        simlet = Open(Of frmsimlet)(4)
        Dim red = Drawing.Color.FromArgb(255, 106, 106).ToArgb()
        ' Box 1 was picked wrongly and is red. Box 2 was left unticked but is correct, and box 3
        ' is correct, so both are green: each option is coloured by its own correctness.
        Assert.Equal({red, Drawing.Color.PaleGreen.ToArgb(), Drawing.Color.PaleGreen.ToArgb()}, Options(Of CheckBox)(simlet).Select(Function(b) b.BackColor.ToArgb()))
    End Sub

    <Fact>
    Public Sub InstructionLabelsAreTallEnoughForAllTheirWrappedLines()
        Dim sim = Open(Of frmsimulator)(1)
        Dim simlet = Open(Of frmsimlet)(3)
        For Each label In {sim.lblsimuinstr, simlet.lblsimletques}
            ' A preferred size with height 0 at the label's width gives the height its wrapped
            ' text needs, and the label must be at least that tall.
            Assert.InRange(label.Height, label.GetPreferredSize(New Drawing.Size(label.Width, 0)).Height, Integer.MaxValue)
        Next
    End Sub

    <Fact>
    Public Sub ExhibitQuestionShowsItsPictureCentred()
        Dim exhibit = Open(Of frmexhibit)(5)
        Assert.Equal(New Drawing.Size(447, 325), exhibit.picexhibit.Size)
        ' One pixel either side of centre is allowed. For a panel 600 wide, (600 − 447) \ 2 = 76,
        ' so Left may be 75 to 77.
        Assert.InRange(exhibit.picexhibit.Left, (exhibit.Panel1.Width - 447) \ 2 - 1, (exhibit.Panel1.Width - 447) \ 2 + 1)
    End Sub
End Class
