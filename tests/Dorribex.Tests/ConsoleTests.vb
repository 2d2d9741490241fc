Imports System.Reflection
Imports Dorribex

''' <summary>
''' The console's keys and configuration mode, typed into frmroutsim as the program opens it, on
''' the default lab (R1, R2, R3), then the rules they rest on.
''' </summary>
Public Class ConsoleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each Fact and disposes it afterwards, so every
    ''' test gets its own freshly opened console.
    ''' </summary>
    Private frm As frmroutsim

    Public Sub New()
        FreshDatabase()
        ' The modsim fields are module-wide and would otherwise carry over from the previous test,
        ' so they are reset before the form is made.
        modsim.not_first_cmd = False
        modsim.telnet_session = False
        modsim.gintlabind = 0
        frm = New frmroutsim
        frm.Show()
        ' One Enter before any test runs, so each test starts from a console that already shows a
        ' prompt line, which the expected outputs end with.
        TypeKeys(frm.txtconsole, vbCr)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The exit-button test has already disposed the form, so closing is skipped for it.
        If Not frm.IsDisposed Then frm.Close()
    End Sub

    ''' <summary>Types keys into the console; returns what it printed after them.</summary>
    Private Function Typed(ByVal keys As String) As String
        Dim before As Integer = frm.txtconsole.TextLength
        TypeKeys(frm.txtconsole, keys)
        ' Mid is 1-based, so before + 1 is the first new character: with 10 characters before, the
        ' result starts at character 11. The CRs are removed so that expectations can be written
        ' with vbLf alone.
        Return Mid(frm.txtconsole.Text, before + 1).Replace(vbCr, "")
    End Function

    Private Function Cmd(ByVal line As String) As String
        Return Typed(line & vbCr)
    End Function

    ''' <summary>The line being typed, after the last prompt.</summary>
    Private Function Line() As String
        Dim text As String = frm.txtconsole.Text
        ' Takes the text after the last occurrence of the prompt. For example, if cli_prompt is
        ' the 8-character "user@R1>" at position 1 of "user@R1>conf", Mid starts at 9 and gives
        ' "conf".
        Return Mid(text, InStrRev(text, modsim.cli_prompt) + Len(modsim.cli_prompt))
    End Function

    Private Sub Configure()
        Cmd("configure")
    End Sub

    Private Shared Function AppFile(ByVal name As String) As String
        Return File.ReadAllText(Path.Combine(AppDir, name))
    End Function

    Private Shared Function Sql(ByVal text As String) As Object
        ' The type is taken from the assembly that defined modsim.con's class, so the command
        ' matches the connection class the program was built with rather than any other
        ' System.Data.OleDb the test project sees. The result is late-bound as Object.
        Return Activator.CreateInstance(modsim.con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), text, modsim.con)
    End Function

    Private Shared Function Rows(ByVal table As String) As Integer
        ' count(*) gives one row with one column; CInt accepts whatever numeric type the reader
        ' returns for it.
        Dim rdr As Object = Sql("select count(*) from " & table).ExecuteReader()
        rdr.Read()
        Rows = CInt(rdr(0))
        rdr.Close()
    End Function

    ''' <summary>Answers the console's file dialog with the given file.</summary>
    Private Shared Function PickFile(ByVal name As String) As Action(Of Form)
        Return Sub(d)
                   ' Picks the first ComboBox of exactly that type whose text has no "*", so a
                   ' filter box showing a pattern is passed over. Path.Combine returns its last
                   ' argument unchanged when that argument is rooted, so a full path such as the
                   ' lab2 file is used as given.
                   AllControls(d).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("*")).Text = Path.Combine(AppDir, "user_conf", name)
                   AllControls(d).OfType(Of Button)().First(Function(b) b.Text = "Save" Or b.Text = "Open").PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub EnterAnswersTheLineTypedUnderThePrompt()
        ' Expected output: the echoed line, an empty line, the error, then a new operational
        ' prompt.
        Assert.Equal("xyz" & vbLf & vbLf & "syntax error, expecting <Statement>." & vbLf & "user@R1>", Cmd("xyz"))
    End Sub

    <Fact>
    Public Sub TabAndSpaceCompleteWordsAndListAnAmbiguousPrefix()
        Typed("conf" & vbTab)
        Assert.Equal("configure", Line())
        ' The leading Enter runs "configure", so "set s" is completed in configuration mode, where
        ' it matches both system and security and the line is left as typed.
        Dim listing As String = Typed(vbCr & "set s" & vbTab)
        Assert.Contains("Ambigiuos Command" & vbLf & "Possible completions:" & vbLf & "system ", listing)
        Assert.Contains(vbLf & "security ", listing)
        Assert.Equal("set s", Line())
        ' A space completes a unique prefix just as Tab does: "sec" becomes "security".
        Typed("ec ")
        Assert.StartsWith("set security ", Line())
        Typed(vbCr & "set sys" & vbTab & " ho" & vbTab)
        Assert.Equal("set system host-name", Line())
    End Sub

    <Fact>
    Public Sub QuestionMarkListsWhatMayFollow()
        Dim om As String = Typed("?")
        Assert.Contains(vbLf & "configure     Manipulate software configuration information", om)
        Assert.Contains(vbLf & "quit          Exit the management session", om)
        Assert.Equal("", Line())
        Assert.Contains(vbLf & "configure ", Typed("con?"))
        Assert.Equal("con", Line())
        ' A ? listing leaves the typed text on the line, so the three letters are erased by hand.
        Typed(vbBack & vbBack & vbBack)
        Assert.Contains(vbLf & "neighbor ", Typed("show ospf nei?"))
        Assert.Equal("show ospf nei", Line())
        ' "show ospf nei" is exactly 13 characters, so these backspaces leave an empty line before
        ' configure is typed.
        Typed(StrDup(13, vbBack))
        Configure()
        Assert.Contains(vbLf & "rollback      Roll back to previous committed configuration", Typed("?"))
        Dim after As String = Typed("set ?")
        Assert.Contains(vbLf & "routing-options ", after)
        Assert.Contains(vbLf & "system ", after)
        Assert.Equal("set ", Line())
    End Sub

    <Fact>
    Public Sub UpAndDownWalkTheHistory()
        Cmd("configure")
        Cmd("top")
        ' Up steps from the newest entry back to older ones and Down steps forward again;
        ' afterwards the caret must sit at the end of the text.
        PressKey(frm.txtconsole, Keys.Up)
        Assert.Equal("top", Line())
        PressKey(frm.txtconsole, Keys.Up)
        Assert.Equal("configure", Line())
        PressKey(frm.txtconsole, Keys.Down)
        Assert.Equal("top", Line())
        Assert.Equal(frm.txtconsole.TextLength, frm.txtconsole.SelectionStart)
    End Sub

    <Fact>
    Public Sub BackspaceStopsAtThePrompt()
        ' Two letters, then four backspaces: the extra two must not erase anything before the
        ' prompt.
        Typed("ab" & vbBack & vbBack & vbBack & vbBack)
        Assert.EndsWith(vbLf & "user@R1>", frm.txtconsole.Text)
    End Sub

    <Fact>
    Public Sub ConfigureEntersConfigurationModeAndQuitClearsTheConsole()
        Assert.Equal("configure" & vbLf & "Entering into Configuration Mode" & vbLf & "[edit]" & vbLf & "user@R1#", Cmd("configure"))
        ' A second configure inside configuration mode is refused; exit then returns to the
        ' operational prompt, and quit clears the console down to a bare prompt.
        Assert.Contains("Command not supported in this mode", Cmd("configure"))
        Assert.EndsWith("user@R1>", Cmd("exit"))
        Cmd("quit")
        Assert.Equal("user@R1>", frm.txtconsole.Text)
    End Sub

    <Fact>
    Public Sub EditUpTopAndExitMoveThroughTheHierarchy()
        Configure()
        Assert.EndsWith("[edit system]" & vbLf & "user@R1#", Cmd("edit system"))
        Assert.EndsWith(vbLf & "[edit]" & vbLf & "user@R1#", Cmd("up"))
        Cmd("edit interfaces")
        Assert.EndsWith(vbLf & "[edit]" & vbLf & "user@R1#", Cmd("exit"))
        Cmd("edit security")
        Assert.EndsWith(vbLf & "[edit]" & vbLf & "user@R1#", Cmd("top"))
        Assert.Contains("syntax error, expecting <Statement>.", Cmd("edit foo"))
        Assert.Contains("The configuration has not been yet comitted to rollback", Cmd("rollback"))
        ' Loading a file counts as an uncommitted change, which is why the exit that follows warns
        ' before leaving.
        Cmd("load override jconfig_def")
        Assert.EndsWith("The configuration has been changed but not committed" & vbLf & "Exiting Configuration Mode" & vbLf & "user@R1>", Cmd("exit"))
    End Sub

    <Fact>
    Public Sub CommitAndRollbackCopyTheConfiguration()
        Configure()
        Assert.Contains("Command not found", Cmd("commit now"))
        ' A distinct working file, plus removing device 3's interface rows, makes the copies
        ' visible: commit moves the working file and rows into pmt (4 rows left of 6) and the
        ' previous pmt, the default, into roll (6 rows).
        File.WriteAllText(Path.Combine(AppDir, "jconfig_tmp.jcf"), "working" & vbCrLf)
        Sql("delete from interface_details_temp where dev_num = 3").ExecuteNonQuery()
        Assert.Contains("commit complete", Cmd("commit"))
        Assert.Equal("working" & vbCrLf, AppFile("jconfig_pmt.jcf"))
        Assert.Equal(AppFile("jconfig_def.jcf"), AppFile("jconfig_roolback.jcf"))
        Assert.Equal({4, 6}, {Rows("interface_details_pmt"), Rows("interface_details_roll")})
        ' Rollback copies roll back into the working set, so the working file equals the default
        ' again and the temp table holds 6 rows.
        Assert.Contains("rollback complete", Cmd("rollback"))
        Assert.Equal(AppFile("jconfig_def.jcf"), AppFile("jconfig_tmp.jcf"))
        Assert.Equal(6, Rows("interface_details_temp"))
        Assert.Contains("changed but not committed", Cmd("exit"))
    End Sub

    <Fact>
    Public Sub DeleteAsksAndResetsTheDeviceOnYes()
        Configure()
        ' Puts X1 into jconfig_tmp1.jcf so that the final check can show the reset working file
        ' was not taken from it.
        File.WriteAllText(Path.Combine(AppDir, "jconfig_tmp1.jcf"), AppFile("jconfig_def.jcf").Replace("hostname = R1", "hostname = X1"))
        ' Each OSPF table gets one row for device 2 (index 1) and one for device 1 (index 2); the
        ' expected "1,2" afterwards shows only device 1's row, R1's, is removed.
        Sql("insert into area_temp (area_index, area_num, dev_num) values (1, 0, 2), (2, 0, 1)").ExecuteNonQuery()
        Sql("insert into ospf_interfaces_temp values (1, 'ge-0/0/0', 1, 2), (2, 'ge-0/0/0', 2, 1)").ExecuteNonQuery()
        Sql("insert into ospf_neighbors_temp values (1, '10.0.0.1', 1, 2), (2, '10.0.0.2', 2, 1)").ExecuteNonQuery()
        Assert.EndsWith(vbLf & "Delete everything under this level? [yes/no] (no) ", Cmd("delete"))
        ' Answering no, and answering with an empty line (the default shown as "(no)"), must both
        ' leave config_modified False.
        Cmd("no")
        Assert.False(modsim.config_modified)
        Cmd("delete")
        Assert.EndsWith(vbLf & "[edit]" & vbLf & "user@R1#", Cmd(""))
        Assert.False(modsim.config_modified)
        Cmd("delete")
        ' At the confirmation, ? lists yes as the only thing to type.
        Assert.Contains(vbLf & "yes      Delete everything under this level", Typed("?"))
        Assert.EndsWith("yes" & vbLf & vbLf & "[edit]" & vbLf & "user@R1#", Cmd("yes"))
        Assert.True(modsim.config_modified)
        Assert.DoesNotContain("X1", AppFile("jconfig_tmp.jcf"))
        Assert.Equal("1,2", QueryRows(modsim.con, "select ospf_index, dev_num from ospf_interfaces_temp"))
        Assert.Equal("1,2", QueryRows(modsim.con, "select ospf_index, dev_num from ospf_neighbors_temp"))
    End Sub

    <Fact>
    Public Sub SaveWritesUserConfAndLoadOverrideReadsTheProgramFolder()
        Configure()
        Cmd("save consoletest")
        Dim saved As String = Path.Combine(AppDir, "user_conf", "consoletest")
        Try
            Assert.Equal(AppFile("jconfig_tmp.jcf"), File.ReadAllText(saved & ".jcf"))
            Assert.Contains("<interface_details_pmt>", File.ReadAllText(saved & ".tbl"))
        Finally
            File.Delete(saved & ".jcf")
            File.Delete(saved & ".tbl")
        End Try
        Assert.Contains("File not found", Cmd("load override consoletest"))
        ' An empty working file shows that load override fills it again from jconfig_def in the
        ' program folder.
        File.WriteAllText(Path.Combine(AppDir, "jconfig_tmp.jcf"), "")
        Assert.Contains("load complete", Cmd("load override jconfig_def"))
        Assert.Equal(AppFile("jconfig_def.jcf"), AppFile("jconfig_tmp.jcf"))
    End Sub

    <Fact>
    Public Sub RenameAndAnnotateCheckTheirStatement()
        Configure()
        Assert.Contains("Incomplete Command", Cmd("rename interfaces to system"))
        Assert.Contains("Incomplete Command", Cmd("rename protocols to system"))
        Assert.Contains("syntax error, expecting to.", Cmd("rename interfaces"))
        Assert.Contains("Comment should be with in double quotes", Cmd("annotate system core"))
        Typed("annotate system ")
        ' The quoted comment is inserted into the text box as one block; the empty Cmd then sends
        ' Enter on that line.
        frm.txtconsole.SelectedText = """core router"""
        Cmd("")
        ' The annotation is written under the device's Begin line, indented by five spaces.
        Assert.Contains("Begin R1" & vbCrLf & "     ""core router""", AppFile("jconfig_tmp.jcf"))
    End Sub

    <Fact>
    Public Sub RunAnswersAnOperationalCommandInConfigurationMode()
        Configure()
        Assert.Contains("model: M10i", Cmd("run show version"))
        ' An unknown operational word gives the error and stays in configuration mode.
        Assert.EndsWith("syntax error, expecting <identifier>." & vbLf & "[edit]" & vbLf & "user@R1#", Cmd("run show foo"))
    End Sub

    <Fact>
    Public Sub BareShowPrintsTheLastStatementOnly()
        Configure()
        ' A bare show prints this file's statement as it stands, converted to vbLf by Typed.
        File.WriteAllText(Path.Combine(AppDir, "config_stmt.txt"), "system {" & vbCrLf & "}" & vbCrLf)
        Assert.Equal("show" & vbLf & "system {" & vbLf & "}" & vbLf & "[edit]" & vbLf & "user@R1#", Cmd("show"))
        Assert.Contains("Command Not Found", Cmd("show system"))
    End Sub

    <Fact>
    Public Sub SetOfMoreThanTwoWordsNeedsTheFullVersion()
        Configure()
        Assert.Contains("Incomplete Command", Cmd("set system"))
        Dim before As String = AppFile("jconfig_tmp.jcf")
        ' seen holds the texts of the dialogs raised while the action ran.
        Dim seen = WithDialogs(Sub() Cmd("set system host-name R5"))
        Assert.Equal({"You must have full version to run this Command"}, seen)
        ' After the dialog, the keyboard is back in the console and nothing was changed: neither
        ' the working file nor the device name.
        Assert.True(frm.txtconsole.Focused)
        Assert.Equal(before, AppFile("jconfig_tmp.jcf"))
        Assert.Equal("R1", modsim.user_device)
        Assert.Equal({"You must have full version to run this Command"}, WithDialogs(Sub() Cmd("edit interfaces ge-0/0/0")))
    End Sub

    <Fact>
    Public Sub SaveAndLoadConfigButtonsWriteAndReadJcfAndTbl()
        Dim saved As String = Path.Combine(AppDir, "user_conf", "buttontest")
        Try
            Assert.Equal({"Configuration saved successfully"}, WithDialogs(Sub() frm.cmdsaveconf.PerformClick(), PickFile("buttontest.jcf")))
            Assert.Equal(AppFile("jconfig_pmt.jcf"), File.ReadAllText(saved & ".jcf"))
            ' pmt is emptied so that the load button must restore it from buttontest.jcf.
            File.WriteAllText(Path.Combine(AppDir, "jconfig_pmt.jcf"), "")
            Cmd("configure")
            WithDialogs(Sub() frm.cmdloadconfig.PerformClick(), PickFile("buttontest.jcf"))
        Finally
            File.Delete(saved & ".jcf")
            File.Delete(saved & ".tbl")
        End Try
        Assert.Equal(AppFile("jconfig_def.jcf"), AppFile("jconfig_pmt.jcf"))
        Assert.Equal(6, Rows("interface_details_pmt"))
        ' Although configure was entered before the load, the console ends on a start line and the
        ' operational prompt.
        Assert.EndsWith("start" & vbLf & "user@R1>", frm.txtconsole.Text.Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub OpenExportedFileLoadsTheLabAndGivesTheKeyboardBackToTheConsole()
        ' The button takes focus first, so the assertion below shows focus was moved back to the
        ' console.
        frm.cmdexpfile.Select()
        Assert.Equal({"Exported file has been loaded successfully"}, WithDialogs(Sub() frm.cmdexpfile.PerformClick(), PickFile(Path.Combine(AppDir, "labs", "lab2.jcf"))))
        Assert.Same(frm.txtconsole, frm.ActiveControl)
        Assert.Contains("ge-0/0/0     up      up     inet     10.0.0.1", Cmd("show interfaces terse"))
    End Sub

    <Fact>
    Public Sub NetworkDiagramSwitchesTheConsoleToThePickedDevice()
        Dim click As Action(Of Form) = Sub(d)
                                           Dim pic As PictureBox = CType(d, frmNetdgm).picnetdgm
                                           ' OnMouseDown is protected, so it is called by
                                           ' reflection; a left click at (150, 60) on the diagram
                                           ' picks R2, as the prompt that follows shows.
                                           GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pic, {New MouseEventArgs(MouseButtons.Left, 1, 150, 60, 0)})
                                       End Sub
        WithDialogs(Sub() frm.cmdnetwdgm.PerformClick(), click)
        Assert.EndsWith(vbLf & "user@R2>", frm.txtconsole.Text)
        Dim list As Action(Of Form) = Sub(d)
                                          ' Index 2 of the device list selects R3, whose
                                          ' interfaces include 20.0.0.2.
                                          CType(d, frmNetdgm).cboDevicelist.SelectedIndex = 2
                                          CType(d, frmNetdgm).butselandexit.PerformClick()
                                      End Sub
        WithDialogs(Sub() frm.cmdnetwdgm.PerformClick(), list)
        Assert.EndsWith(vbLf & "user@R3>", frm.txtconsole.Text)
        Assert.Contains("20.0.0.2", Cmd("show interfaces terse"))
    End Sub

    <Fact>
    Public Sub ExitButtonClosesTheConsole()
        frm.cmdexit.PerformClick()
        ' The exit button disposes the form, which Dispose above then skips.
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub CompletionWalksTheTreeByPrefixAndPlaceholderDownToLevelThirteen()
        Configure()
        ' Keywords are completed from their prefixes, while placeholder values such as trust,
        ' untrust and p1 are typed in full, and completion carries on below them down to the
        ' thirteenth word.
        Typed("set sec" & vbTab & " pol" & vbTab & " fr" & vbTab & " trust to" & vbTab & " untrust pol" & vbTab & " p1 th" & vbTab & " per" & vbTab & " tun" & vbTab & " ips" & vbTab & " vp" & vbTab)
        Assert.Equal("set security policies from-zone trust to-zone untrust policy p1 then permit tunnel ipsec-vpn vp", Line())
        Assert.Equal({"You must have full version to run this Command"}, WithDialogs(Sub() Typed(vbCr)))
        ' Completion below an interface name works only for an interface the device has: ge-0/0/0
        ' gets "unit", while ge-9/9/9 leaves "u" as typed.
        Typed("set interfaces ge-0/0/0 u" & vbTab)
        Assert.Equal("set interfaces ge-0/0/0 unit", Line())
        WithDialogs(Sub() Typed(vbCr))
        Typed("set interfaces ge-9/9/9 u" & vbTab)
        Assert.Equal("set interfaces ge-9/9/9 u", Line())
    End Sub

    <Fact>
    Public Sub HelpListsTheChildrenOfEachLevel()
        Configure()
        Dim policy As String = "set security policies from-zone trust to-zone untrust policy p1 then permit "
        Assert.Contains(vbLf & "tunnel ", Typed(policy & "?"))
        Assert.Contains(vbLf & "ipsec-vpn ", Typed("tunnel ?"))
        ' ? after a prefix lists the matching child without changing the line, so "sec-vpn" then
        ' finishes the word ipsec-vpn before the name vpn1 and the closing carriage-return entry.
        Assert.Contains(vbLf & "ipsec-vpn ", Typed("ip?"))
        Assert.Contains(vbLf & "carriage return", Typed("sec-vpn vpn1 ?"))
    End Sub
End Class
