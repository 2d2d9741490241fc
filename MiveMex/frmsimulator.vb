''' <summary>
''' Runs one router-simulation question. It reads the question's configuration, text and stored
''' commands from an OleDb database through the shared connection con, keyed by gintqid, and drives
''' the embedded JunosExSim1 terminal control. Load fills the instruction and question labels, loads
''' the configuration into the terminal and replays any saved transcript; then, depending on the
''' gblnResOpen and gblnrevbutclk flags, it switches to a read-only review that can show the
''' expected commands. Saving writes the terminal content to Simures\Sim_&lt;qid&gt;.txt under
''' App_path(), records that name in Simulator_Confpath, and flags each stored command found in the
''' terminal output as typed, while Reset clears those flags and recomputes the question's Attempted
''' flag. The string "NA" is used throughout as the database marker for an absent value.
''' </summary>
Public Class frmsimulator

    ''' <summary>
    ''' Configuration name taken from Simulator_Confpath.Exp_Conf and passed to
    ''' JunosExSim1.load_expfile; it is only assigned when the column is not "NA", so otherwise it
    ''' keeps its earlier value, which is Nothing on a first load.
    ''' </summary>
    Private expconf As String
    ''' <summary>
    ''' Base name of the saved transcript for this question, without folder or .txt extension; "NA"
    ''' stands for none, and a DBNull column is turned into "NA" when read.
    ''' </summary>
    Private exp_file As String
    ''' <summary>
    ''' Scratch token array shared by checkforcmdtyped1 and show_simuquesans; each overwrites it
    ''' before use, so no value carries over between calls.
    ''' </summary>
    Private strCmdSplit() As String
    Private strCmdTypedSplit() As String
    ''' <summary>
    ''' Saved transcript text kept by disptextfilecontent in review modes and placed before the
    ''' answer heading by show_simuquesans and show_simulatorcorans; Load resets it to empty before
    ''' anything reads it.
    ''' </summary>
    Private strrevtmp As String
    Private strhtmlpath As String
#Region "Variables to handle form state"
    ''' <summary>
    ''' WM_SIZE carries 0 in wParam when a window is restored, so this value is what the restore
    ''' case in WndProc matches.
    ''' </summary>
    Const SC_RESTORE As Integer = 0
    Const WM_SIZE As Integer = &H5
    Const SIZE_MINIMIZED As Integer = &H1
    Const SIZE_MAXIMIZED As Integer = &H2
#End Region
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The terminal control is given the application folder on every message, including
        ' messages that arrive before Load runs.
        JunosExSim1.get_applicationpath = My.Application.Info.DirectoryPath
        If m.Msg = WM_SIZE Then
            ' Maximizing and restoring both re-wrap the labels to the new panel widths; minimizing
            ' does nothing.
            Select Case m.WParam.ToInt64
                Case SIZE_MINIMIZED
                    ' Ignore this message.
                Case SIZE_MAXIMIZED
                    setformcontrolsfor_windowstatechange()
                Case SC_RESTORE
                    setformcontrolsfor_windowstatechange()

            End Select
        End If
        ' Every message, the size ones included, still goes to the base handler, so the form's
        ' normal resizing and painting keep working.
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Returns both panels to the top. It caps label width and sizes the labels to their text
    ''' wrapped at that width, so they wrap inside their panels; a height of 0 means no height limit.
    ''' </summary>
    Private Sub setformcontrolsfor_windowstatechange()

        panelsimuques.VerticalScroll.Value = 0
        panelsimdes.VerticalScroll.Value = 0
        lblsimuques.MaximumSize = New Size(panelsimuques.Width - 50, 0)
        lblsimuques.Size = lblsimuques.GetPreferredSize(lblsimuques.MaximumSize)
        lblsimuinstr.MaximumSize = New Size(panelsimdes.Width - 20, 0)
        lblsimuinstr.Size = lblsimuinstr.GetPreferredSize(lblsimuinstr.MaximumSize)
    End Sub

    Private Sub frmsimulator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both panels start scrolled to the top, and the Explanation button stays hidden until
        ' fetch_explanation decides from the database.
        panelsimuques.VerticalScroll.Value = 0
        panelsimdes.VerticalScroll.Value = 0
        butexpln.Visible = False
        strrevtmp = ""

        ' Order matters: populate_simuques loads the configuration into the terminal and, in
        ' review modes, fills strrevtmp from the saved transcript, which show_simuquesans later
        ' places above the answer.
        populate_simuinstruction()
        populate_simuques()
        fetch_explanation()
        ' In exam mode the answer and explanation buttons are hidden; fetch_explanation leaves the
        ' explanation button alone in this mode, so it stays hidden as set above.
        If gblnExamMode Then
            butshowans.Visible = False
            butexpln.Visible = False
        End If
        ' Opened from results, the form is read-only and the expected commands appear only when
        ' some stored command was not typed. Because fetch_explanation_inrevmode does not check
        ' gblnExamMode, the Explanation button reappears here whenever an explanation exists, even
        ' in exam mode.
        If gblnResOpen = True Then
            fetch_explanation_inrevmode()
            butsave.Enabled = False
            butexpln.Text = "Explanation"
            butreset.Visible = False
            butshowans.Visible = False
            checkansfor_simulatortypeques(gintqid)
        ElseIf gblnrevbutclk = True Then
            fetch_explanation_inrevmode()
            butsave.Enabled = False
            butreset.Visible = False
            butexpln.Text = "Explanation"
            butshowans.Visible = False
            show_simuquesans()

        End If
        ' Any other gstrfontcolor value leaves the designer colors in place.
        If gstrfontcolor = "black" Then
            proctochange_controlcolortoblack()
        ElseIf gstrfontcolor = "snow" Then
            proctochange_controlcolortosnow()
        End If
    End Sub
    ''' <summary>
    ''' Light theme: panels and labels get a snow background with black text. This routine and
    ''' proctochange_controlcolortoblack set the same controls, so a new themed control has to be
    ''' added to both.
    ''' </summary>
    Private Sub proctochange_controlcolortosnow()
        panelsimuques.BackColor = Color.Snow
        lblsimuques.BackColor = Color.Snow
        lblsimuques.ForeColor = Color.Black
        panelsimdes.BackColor = Color.Snow
        lblroutsim.BackColor = Color.Snow
        lblroutsim.ForeColor = Color.Black
        lblsimuinstr.BackColor = Color.Snow
        lblsimuinstr.ForeColor = Color.Black
    End Sub
    ''' <summary>
    ''' Dark theme counterpart of proctochange_controlcolortosnow, with white text on black.
    ''' </summary>
    Private Sub proctochange_controlcolortoblack()
        panelsimuques.BackColor = Color.Black
        lblsimuques.BackColor = Color.Black
        lblsimuques.ForeColor = Color.White
        panelsimdes.BackColor = Color.Black
        lblroutsim.BackColor = Color.Black
        lblroutsim.ForeColor = Color.White
        lblsimuinstr.BackColor = Color.Black
        lblsimuinstr.ForeColor = Color.White
    End Sub
    ''' <summary>
    ''' Shows the Explanation button when the question's Expln column holds anything but "NA",
    ''' regardless of exam mode; it is declared as a Function but returns nothing, and its callers
    ''' ignore the result.
    ''' </summary>
    Private Function fetch_explanation_inrevmode()
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        command = New OleDb.OleDbCommand("SELECT Expln FROM Questions where QId = " & gintqid, con)
        reader = command.ExecuteReader()
        ' Expects a Questions row for gintqid, because the column is read without checking what
        ' Read returned.
        reader.Read()
        If CStr(reader("Expln")) <> "NA" Then
            butexpln.Visible = True
        Else
            butexpln.Visible = False
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Shows the expected commands when the user has not typed every stored command. For example, 3
    ''' non-NA rows with 2 flagged typed gives 3 &lt;&gt; 2, so the answer appears; 3 and 3 shows
    ''' nothing, and a question with no command rows gives 0 = 0 and also shows nothing.
    ''' </summary>
    Private Sub checkansfor_simulatortypeques(ByVal shqid As Short)
        Dim intcmdcountwithans As Integer
        Dim intcmdtypedcount As Integer
        'check whether all the commands are types
        Dim command_countcommand As OleDb.OleDbCommand
        Dim reader_countcmd As OleDb.OleDbDataReader
        ' The first count covers every non-NA command row; the second, below, covers only those
        ' whose CmdTyped flag was set when the answer was saved.
        command_countcommand = New OleDb.OleDbCommand("SELECT count(*) FROM Simulator_commands where QId = " & shqid & " and Command<>'NA'", con)
        reader_countcmd = command_countcommand.ExecuteReader()
        reader_countcmd.Read()
        intcmdcountwithans = reader_countcmd(0)
        reader_countcmd.Close()
        'check number of commands inserted by the user
        Dim command_userinputcount As OleDb.OleDbCommand
        Dim reader_inputcount As OleDb.OleDbDataReader
        command_userinputcount = New OleDb.OleDbCommand("SELECT count(*) FROM Simulator_commands where QId = " & shqid & " and CmdTyped = yes and Command<>'NA'", con)
        reader_inputcount = command_userinputcount.ExecuteReader()
        reader_inputcount.Read()
        intcmdtypedcount = reader_inputcount(0)
        reader_inputcount.Close()
        If intcmdcountwithans <> intcmdtypedcount Then
            show_simuquesans()
        End If
    End Sub
    Private Sub populate_simuinstruction()
        ' Both labels take their size from gintfontsize; the instruction label is then capped to
        ' the panel width and sized to its wrapped text, the same way
        ' setformcontrolsfor_windowstatechange does on resize.
        lblroutsim.Font = New Font("Microsoft Sans Serif", gintfontsize, FontStyle.Bold)
        lblsimuinstr.Text = "The task involves router simulations.The functionality of this simulation may not match the functionality of the actual routers, but you will be able to complete all the tasks with available commands. All necessary commands are available from privileged mode. At the top of the window is the problem statement.The problem statement gives you task to perform and information you need to solve the problem.A vertical scrolbar is to the right of the problem statement window. The problem statement window visble at all times."
        lblsimuinstr.Font = New Font("Microsoft Sans Serif", gintfontsize, FontStyle.Regular)
        lblsimuinstr.MaximumSize = New Size(panelsimdes.Width - 20, 0)
        lblsimuinstr.Size = lblsimuinstr.GetPreferredSize(lblsimuinstr.MaximumSize)
    End Sub
    Private Sub populate_simuques()
        lblsimqid.Text = gintqid
        Dim comconf As OleDb.OleDbCommand
        Dim readerconf As OleDb.OleDbDataReader
        ' Only the first Simulator_Confpath row for the question is read.
        comconf = New OleDb.OleDbCommand("select * from Simulator_Confpath where Qid=" & gintqid, con)
        readerconf = comconf.ExecuteReader()
        If readerconf.HasRows = True Then
            readerconf.Read()
            ' An Exp_Conf of "NA" means no configuration. The return value of functo_retext is
            ' discarded, so that call does not change expconf.
            If readerconf("Exp_Conf") <> "NA" Then
                expconf = readerconf("Exp_Conf")
                functo_retext(expconf)
            End If
            ' A DBNull filename is normalized to "NA" so the test below can treat it as no file.
            exp_file = IIf(IsDBNull(readerconf("Simuresfilename")), "NA", readerconf("Simuresfilename"))
            lblsimuques.Text = readerconf("Simuqname")
        End If
        ' The terminal is given the application folder and reset before the configuration is
        ' loaded, and the saved transcript, if any, is displayed only after that.
        JunosExSim1.get_applicationpath = My.Application.Info.DirectoryPath
        JunosExSim1.initialize_controls_variables()
        JunosExSim1.load_expfile(expconf)
        ' With no configuration row exp_file stays Nothing, which VB string comparison treats as
        ' equal to "", so no file is shown.
        If exp_file <> "" And exp_file <> "NA" Then
            disptextfilecontent(exp_file)
        End If

        ' The question label gets the shared font size and is then wrapped to the panel width, as
        ' setformcontrolsfor_windowstatechange does.
        lblsimuques.Font = New Font("Microsoft Sans Serif", gintfontsize, FontStyle.Regular)
        lblsimuques.MaximumSize = New Size(panelsimuques.Width - 50, 0)
        lblsimuques.Size = lblsimuques.GetPreferredSize(lblsimuques.MaximumSize)
        ' The reader stays open until here, across the terminal calls above.
        readerconf.Close() 'explicitly close the datareader
    End Sub

    ''' <summary>
    ''' Returns the second dot-separated part of fname: "r1.conf" gives "conf", "a.b.c" gives "b",
    ''' and a name with no dot returns Nothing because the result is never assigned.
    ''' </summary>
    Private Function functo_retext(ByVal fname As String) As String
        Dim arrfname() As String
        arrfname = Split(fname, ".")
        If UBound(arrfname) > 0 Then
            functo_retext = arrfname(1)
        End If
    End Function
    ''' <summary>
    ''' Sets the Explanation button's visibility from the question's Expln column outside exam mode;
    ''' in exam mode visibility is left as Load set it.
    ''' </summary>
    Private Sub fetch_explanation()
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        command = New OleDb.OleDbCommand("SELECT Expln FROM Questions where QId = " & gintqid, con)
        reader = command.ExecuteReader()
        reader.Read()
        Dim sExpln As String
        sExpln = reader("Expln")
        If gblnExamMode = False Then
            If sExpln <> "NA" Then
                butexpln.Visible = True
            Else
                butexpln.Visible = False
            End If
        End If
        reader.Close()
    End Sub
    ''' <summary>
    ''' Returns the value in the second column (ordinal 1) of the first tblhtmlfilepath row for the
    ''' question, or Nothing when there is no row.
    ''' </summary>
    Private Function checkforhtmlexpln(ByVal intqqid As Integer) As String
        'Fetch htmlfile details
        Dim commandsimu As OleDb.OleDbCommand
        Dim readersimu As OleDb.OleDbDataReader
        commandsimu = New OleDb.OleDbCommand("select * from tblhtmlfilepath where Qid=" & intqqid, con)
        readersimu = commandsimu.ExecuteReader()
        If readersimu.HasRows = True Then
            readersimu.Read()
            checkforhtmlexpln = readersimu(1)
        End If
        readersimu.Close()
    End Function
    ''' <summary>
    ''' Writes the terminal content to Simures\Sim_&lt;qid&gt;.txt under App_path(), records that
    ''' base name in Simulator_Confpath, then marks the typed commands. For example, gintqid 42
    ''' gives Simures\Sim_42.txt and Simuresfilename "Sim_42". Both branches write the same file;
    ''' the first also deletes the previously recorded file and resets the column to "NA" first.
    ''' </summary>
    Private Sub saverestofile()
        Dim sourcefilename As String
        Dim simuresultfilename As String
        sourcefilename = ""
        simuresultfilename = ""
        'check whether previous file exists if not exists just save a new one
        Dim cmdsimu As OleDb.OleDbCommand
        Dim rdrsimures As OleDb.OleDbDataReader
        Dim prev_simuresfile As String
        Dim prev_simuresfilefullpath As String
        ' Only a recorded, non-NA filename counts as a previous result. When called from
        ' butsave_Click, DeleteSimufile has already reset the column to "NA", so that path takes
        ' the Else branch.
        cmdsimu = New OleDb.OleDbCommand("select Simuresfilename from Simulator_Confpath where Qid=" & gintqid & " and Simuresfilename<>'NA'", con)
        rdrsimures = cmdsimu.ExecuteReader()
        If rdrsimures.HasRows = True Then
            rdrsimures.Read()
            'get the prev simu result filename for this qid
            prev_simuresfile = rdrsimures(0)
            prev_simuresfilefullpath = App_path() & "\Simures\" & prev_simuresfile & ".txt"
            If System.IO.File.Exists(prev_simuresfilefullpath) Then
                System.IO.File.Delete(prev_simuresfilefullpath)
            End If
            Dim cmdupdnull As OleDb.OleDbCommand
            cmdupdnull = New OleDb.OleDbCommand("update Simulator_Confpath set Simuresfilename = 'NA' where Qid=" & gintqid, con)
            cmdupdnull.ExecuteNonQuery()
            'load result file for this qid
            sourcefilename = JunosExSim1.copytofile()
            simuresultfilename = "Sim_" & gintqid
            'write the current result to a file
            Dim simuresfullpath As String
            simuresfullpath = App_path() & "\Simures\" & simuresultfilename & ".txt"
            ' StreamWriter with a path creates the file or overwrites an existing one, so an older
            ' Sim_<qid>.txt is replaced; the Simures folder must already exist, since StreamWriter
            ' does not create folders.
            Dim simufileinstance As New System.IO.StreamWriter(simuresfullpath)
            simufileinstance.WriteLine(sourcefilename)
            simufileinstance.Close()
            'update result file name
            Dim cmdupdfile As OleDb.OleDbCommand
            cmdupdfile = New OleDb.OleDbCommand("update Simulator_Confpath set Simuresfilename='" & simuresultfilename & "' where Qid=" & gintqid, con)
            cmdupdfile.ExecuteNonQuery()
        Else
            'load result file for this qid
            sourcefilename = JunosExSim1.copytofile()
            simuresultfilename = "Sim_" & gintqid
            'write the current result to a file
            Dim simuresfullpath As String
            simuresfullpath = App_path() & "\Simures\" & simuresultfilename & ".txt"
            Dim simufileinstance As New System.IO.StreamWriter(simuresfullpath)
            simufileinstance.WriteLine(sourcefilename)
            simufileinstance.Close()
            'update result file name
            Dim cmdupdfile As OleDb.OleDbCommand
            cmdupdfile = New OleDb.OleDbCommand("update Simulator_Confpath set Simuresfilename='" & simuresultfilename & "' where Qid=" & gintqid, con)
            cmdupdfile.ExecuteNonQuery()
        End If
        rdrsimures.Close()
        ' Runs after the file is written, and reads the terminal directly through copytofile1
        ' rather than reading the saved file.
        checkforcmdtyped()
    End Sub
    ''' <summary>
    ''' Flags a stored command as typed when some line of the terminal output, trimmed and compared
    ''' without regard to case, equals "user@" followed by the row's columns at ordinals 2, 3 and 1
    ''' run together. For example, the values R1, &gt; and show route expect the line
    ''' "user@R1&gt;show route"; the first matching line updates the row and stops the line scan for
    ''' that command.
    ''' </summary>
    Private Sub checkforcmdtyped()
        Dim cmdcount As Integer
        Dim cmdinputcount As Integer
        cmdcount = 0
        cmdinputcount = 0
        Dim stridxval As String
        Dim strcmddevname As String
        Dim str_cmd As String
        Dim str_promptstring As String
        Dim strtermcontent As String
        Dim Cmdsplit_tc() As String
        Dim interf As Integer
        Dim strcmd As String
        Dim concatidx As Integer
        concatidx = 0
        'get the terminal output
        Dim strcmdtyped1 As String
        strtermcontent = JunosExSim1.copytofile1()
        'get the command and promptstring
        Dim cmddev As OleDb.OleDbCommand
        Dim cmdname As OleDb.OleDbDataReader
        cmddev = New OleDb.OleDbCommand("select * from Simulator_commands where qid=" & gintqid & " and command <>'NA'", con)
        cmdname = cmddev.ExecuteReader()
        While cmdname.Read
            stridxval = cmdname(1)
            strcmdtyped1 = stridxval
            strcmddevname = cmdname(2)
            strcmddevname = "user" & "@" & strcmddevname
            str_promptstring = cmdname(3)
            str_cmd = strcmddevname & str_promptstring & stridxval
            'if commands ends with a ? there is a chance of duplicate cmd as the ? requires to be a pharase
            'splitup according to lines vbcrlf
            Cmdsplit_tc = Split(strtermcontent, vbNewLine)
            ' The terminal text is split anew for each row, so every command is checked against
            ' all lines.
            For interf = 0 To UBound(Cmdsplit_tc)
                strcmd = Cmdsplit_tc(interf)
                strcmd = Trim(strcmd)
                If UCase(str_cmd) = UCase(strcmd) Then
                    ' The update matches on command text rather than on the row's index, so all
                    ' rows of this question with the same text are flagged together.
                    update_simulator_commands_table(strcmdtyped1)
                    cmdinputcount = cmdinputcount + 1
                    Exit For
                End If
            Next interf
            concatidx = concatidx + 1
        End While
        cmdname.Close()  'explicitly close the datareader
    End Sub
    ''' <summary>
    ''' OleDb binds parameters by position, so the "?" name is only a label; the command text is
    ''' passed as a value, while gintqid is concatenated into the SQL.
    ''' </summary>
    Private Sub update_simulator_commands_table(ByVal strcmdtyped1 As String)
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("update Simulator_commands set cmdtyped =true where Qid =" & gintqid & " and command=?", con)
        cmd.Parameters.AddWithValue("?", strcmdtyped1)
        cmd.ExecuteNonQuery()
    End Sub
    Function zerotoNine() As String
        ' Multiplication binds tighter than Mod, so the scaled Rnd() value is reduced to below 10
        ' before 48 is added; CInt then rounds the sum to a character code that is passed to Chr.
        zerotoNine = Chr(CInt(48.0F + Rnd() * 862150000.0F Mod 10.0F))
    End Function
    Function CreateRandNum() As String
        Dim work_str As String
        Dim i As Integer
        work_str = ""
        'generate random number based on system time
        Randomize()
        ' The loop runs twice and each pass appends one character, so the result is always two
        ' characters long.
        For i = 0 To 1

            work_str += zerotoNine()
        Next i
        CreateRandNum = work_str
    End Function
    ''' <summary>
    ''' Typed-command check that reads the saved result file instead of the live terminal. For each
    ''' stored command it fills in the placeholder values, then looks for a file line whose text
    ''' after the device prompt has the same number of space-separated tokens, comparing the tokens
    ''' one by one with InStr.
    ''' </summary>
    Private Sub checkforcmdtyped1()
        Dim blntypedcommand As Boolean
        blntypedcommand = False
        Dim stridxval As Integer
        Dim strcmddevname As String
        Dim str_promptstring As String
        Dim interf As Integer
        'first get the file corresponding to the displayed filesimuresfilename
        Dim cmdappend As OleDb.OleDbCommand
        Dim rdrsimures As OleDb.OleDbDataReader
        Dim Simuresfilename As String
        Simuresfilename = "" 'initialize the file name
        ' With no row the name stays empty and the path below becomes Simures\.txt; a value of
        ' "NA" becomes Simures\NA.txt. In both cases the check goes on only if such a file exists.
        cmdappend = New OleDb.OleDbCommand("select Simuresfilename from Simulator_Confpath where Qid=" & gintqid, con)
        rdrsimures = cmdappend.ExecuteReader()
        If rdrsimures.HasRows = True Then
            rdrsimures.Read()
            Simuresfilename = rdrsimures("Simuresfilename")
        End If
        rdrsimures.Close()
        'get the command and promptstring
        Dim strcmp As String
        Dim cmddev As OleDb.OleDbCommand
        Dim cmdnameidx As OleDb.OleDbDataReader
        cmddev = New OleDb.OleDbCommand("SELECT [Index],Command,CmdPmt,DevName,Response,ResPmt FROM Simulator_commands WHERE QId = " & gintqid & " and Command<>'NA'", con)
        cmdnameidx = cmddev.ExecuteReader()
        While cmdnameidx.Read

            blntypedcommand = False 'initialize the flag

            'declare vars
            Dim str_Cmdvalonestring As String = ""
            Dim str_Cmdvaltwostring As String = ""
            Dim str_Cmdvalthreestring As String = ""
            Dim str_Cmdvalfourstring As String = ""
            stridxval = cmdnameidx("Index")
            strcmp = cmdnameidx("Command")
            'get the value for the replaceable parts of command     
            strCmdSplit = Split(strcmp, "<")
            If UBound(strCmdSplit) > 0 Then
                Dim idxval As OleDb.OleDbCommand
                Dim idxvalread As OleDb.OleDbDataReader
                idxval = New OleDb.OleDbCommand("select CmdVal1,CmdVal2,CmdVal3,CmdVal4 from Simulator_commands where Qid=" & gintqid & "and [Index]=" & stridxval, con)
                idxvalread = idxval.ExecuteReader()
                If idxvalread.HasRows = True Then
                    idxvalread.Read()
                    If idxvalread("CmdVal1") <> "NA" Then
                        str_Cmdvalonestring = idxvalread("CmdVal1")
                    End If
                    If idxvalread("CmdVal2") <> "NA" Then
                        str_Cmdvaltwostring = idxvalread("CmdVal2")
                    End If
                    If idxvalread("CmdVal3") <> "NA" Then
                        str_Cmdvalthreestring = idxvalread("CmdVal3")
                    End If
                    If idxvalread("CmdVal4") <> "NA" Then
                        str_Cmdvalfourstring = idxvalread("CmdVal4")
                    End If
                End If
                idxvalread.Close()
                'reformat the command string
                strcmp = strCmdSplit(0) & str_Cmdvalonestring & " " & str_Cmdvaltwostring & " " & str_Cmdvalthreestring & " " & str_Cmdvalfourstring
            End If
            strcmddevname = cmdnameidx("CmdPmt")
            ' Here the prompt is DevName followed by CmdPmt, without the "user@" prefix that
            ' checkforcmdtyped uses.
            str_promptstring = cmdnameidx("DevName") & strcmddevname
            'now check whether the command is in file
            'get console output for the this stridxval
            'first check whether sourcefile exits or not
            Dim simuresfilefullpath As String
            simuresfilefullpath = App_path() & "\Simures\" & Simuresfilename & ".txt"
            If System.IO.File.Exists(simuresfilefullpath) Then
                Dim fscmdappend As New System.IO.FileStream(simuresfilefullpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim frcmdappend As New System.IO.StreamReader(fscmdappend)
                Dim devstr As String
                'read the whole file into string str
                While frcmdappend.Peek <> -1
                    devstr = frcmdappend.ReadLine
                    If devstr <> "" Then
                        ' Each line first goes through functoret_interfacecombination, which
                        ' inserts a space before an interface number, and is then trimmed.
                        devstr = functoret_interfacecombination(devstr)
                        devstr = Trim(devstr)
                        ' Only the text after the first occurrence of the prompt is examined; a
                        ' line without the prompt yields a single-element array and is skipped.
                        strCmdTypedSplit = Split(devstr, str_promptstring)
                        If UBound(strCmdTypedSplit) > 0 Then
                            strCmdSplit = Split(Trim(strcmp), " ")
                            If Trim(strCmdTypedSplit(1)) <> "" Then
                                strCmdTypedSplit = Split(Trim(strCmdTypedSplit(1)), " ")
                                For interf = 0 To UBound(strCmdSplit)
                                    ' A line whose token count differs from the stored command's
                                    ' is rejected at once, and the flag keeps its value.
                                    If UBound(strCmdTypedSplit) <> UBound(strCmdSplit) Then
                                        Exit For
                                    End If
                                    ' Both sides are upper-cased, and InStr accepts a typed token
                                    ' that appears anywhere inside the expected one, so "int"
                                    ' matches "interface".
                                    If (InStr(UCase(strCmdSplit(interf)), Trim(UCase(strCmdTypedSplit(interf))))) > 0 Then
                                        blntypedcommand = True
                                    Else
                                        blntypedcommand = False
                                    End If
                                Next interf
                            End If
                        End If
                    End If
                    ' On a match the row is flagged by its Index and the file scan for this
                    ' command stops; the next command opens the file again and reads from its
                    ' start.
                    If blntypedcommand = True Then
                        Dim cmdclkupd As OleDb.OleDbCommand
                        'update the flag in simulator_commands
                        cmdclkupd = New OleDb.OleDbCommand("update Simulator_commands set CmdTyped =true where [Index]=" & stridxval & " and Qid =" & gintqid, con)
                        cmdclkupd.ExecuteNonQuery()
                        Exit While
                    End If
                End While
                frcmdappend.Close()
            End If
        End While
        cmdnameidx.Close()
    End Sub
    ''' <summary>
    ''' Reads Simures\&lt;sfile&gt;.txt under App_path() into one string with a line break before
    ''' every line, so lines "a" and "b" give vbNewLine &amp; "a" &amp; vbNewLine &amp; "b", and
    ''' hands it to the terminal. A missing file shows a message and returns without changing
    ''' strrevtmp or the terminal.
    ''' </summary>
    Private Sub disptextfilecontent(ByVal sfile As String)
        Dim texstr As String
        Dim fs As System.IO.FileStream
        Dim fr As System.IO.StreamReader
        'read the whole file into string str
        Dim sfilefullpath As String
        sfilefullpath = App_path() & "\Simures\" & sfile & ".txt"
        If System.IO.File.Exists(sfilefullpath) Then
            fs = New System.IO.FileStream(sfilefullpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            fr = New System.IO.StreamReader(fs)
            texstr = ""
            While fr.Peek <> -1
                texstr = texstr & vbNewLine & fr.ReadLine
            End While
        Else
            MsgBox("File not found")
            Exit Sub
        End If
        ' Closing the StreamReader also closes the FileStream beneath it.
        fr.Close()
        ' Only review modes keep the text, so show_simuquesans can show it above the heading.
        If gblnrevbutclk = True Or gblnResOpen = True Then
            strrevtmp = texstr
        Else
            strrevtmp = ""
        End If
        JunosExSim1.DispSimufcont(texstr)
    End Sub
    ''' <summary>
    ''' Builds the answer text: a heading, then for each stored command in Index order a line of
    ''' DevName and CmdPmt followed by the command, with placeholder tokens replaced by CmdVal1 to
    ''' CmdVal4, and the Response on its own line unless it is "NA". For example, Command "show
    ''' interfaces &lt;x&gt;" with CmdVal1 "ge-0/0/0" gives "show " and "interfaces " followed by
    ''' "ge-0/0/0" and three spaces.
    ''' </summary>
    Private Sub show_simuquesans()
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim strqans As Object
        Dim temstr As String
        Dim i As Integer
        Dim str_Cmdval1 As String
        Dim str_Cmdval2 As String
        Dim str_Cmdval3 As String
        Dim str_Cmdval4 As String
        Dim cmdsplilimax As Integer
        ' The wording of the heading depends on review mode; in review mode the text is later
        ' prefixed by the saved transcript.
        If gblnrevbutclk = True Or gblnResOpen = True Then
            strqans = "Correct command for this question is as follows"
        Else
            strqans = "Commands"
        End If
        command = New OleDb.OleDbCommand("SELECT Index,Command,CmdPmt,DevName,Response FROM Simulator_commands WHERE QId = " & gintqid & " and Command<>'NA' ORDER BY Index  ", con)
        reader = command.ExecuteReader()
        Dim rdr_cmdval As OleDb.OleDbDataReader
        Dim str_qansret As String
        While reader.Read
            str_qansret = ""
            strqans = strqans & vbNewLine & reader("DevName") & reader("cmdpmt")
            temstr = reader("Command")
            strCmdSplit = Split(temstr, " ")
            cmdsplilimax = UBound(strCmdSplit)
            For i = 0 To cmdsplilimax
                ' Only tokens that begin with "<" count as placeholders. The lookup re-reads the
                ' same row's values, so several placeholders in one command all produce the same
                ' joined string, which is appended once after the literal tokens.
                If InStr(strCmdSplit(i), "<") = 1 Then
                    str_Cmdval1 = ""
                    str_Cmdval2 = ""
                    str_Cmdval3 = ""
                    str_Cmdval4 = ""
                    Dim cmdval As OleDb.OleDbCommand
                    cmdval = New OleDb.OleDbCommand("SELECT CmdVal1,CmdVal2,CmdVal3,CmdVal4 FROM Simulator_commands WHERE Index = " & reader("Index") & " and Qid=" & gintqid, con)
                    rdr_cmdval = cmdval.ExecuteReader()
                    rdr_cmdval.Read()

                    If rdr_cmdval("CmdVal1") <> "NA" Then
                        str_Cmdval1 = rdr_cmdval("CmdVal1")
                    End If
                    If rdr_cmdval("CmdVal2") <> "NA" Then
                        str_Cmdval2 = rdr_cmdval("CmdVal2")
                    End If
                    If rdr_cmdval("CmdVal3") <> "NA" Then
                        str_Cmdval3 = rdr_cmdval("CmdVal3")
                    End If
                    If rdr_cmdval("CmdVal4") <> "NA" Then
                        str_Cmdval4 = rdr_cmdval("CmdVal4")
                    End If
                    str_qansret = str_Cmdval1 & " " & str_Cmdval2 & " " & str_Cmdval3 & " " & str_Cmdval4
                    rdr_cmdval.Close()
                Else
                    strqans = strqans & strCmdSplit(i) & " "
                End If
            Next i
            If str_qansret <> "" Then
                strqans = strqans & str_qansret
            End If

            ' An empty Response still adds an empty line, because only "NA" is skipped.
            If reader("Response") <> "NA" Then
                strqans = strqans & vbNewLine & reader("Response")
            End If
        End While
        reader.Close()
        ' In review modes strrevtmp, filled by disptextfilecontent at load, is shown above the
        ' heading; it stays empty when no saved file was found.
        If gblnrevbutclk = True Or gblnResOpen = True Then
            strqans = strrevtmp & vbNewLine & strqans
        End If
        JunosExSim1.Dispshans(strqans)

    End Sub
    ''' <summary>
    ''' Sets QuestIds.Attempted to No when no command row of the question is flagged typed and to
    ''' Yes when at least one is; unlike the other counts, this one includes "NA" command rows.
    ''' </summary>
    Private Sub update_attemptedflag()
        Dim checkcommand As OleDb.OleDbCommand
        Dim checkreader As OleDb.OleDbDataReader
        checkcommand = New OleDb.OleDbCommand("SELECT count(*) FROM Simulator_commands where QId = " & gintqid & " and CmdTyped = yes ", con)
        checkreader = checkcommand.ExecuteReader()
        checkreader.Read()
        If checkreader(0) = 0 Then
            Dim updatecmd As OleDb.OleDbCommand
            updatecmd = New OleDb.OleDbCommand("update QuestIds set Attempted = No where Qid=" & gintqid, con)
            updatecmd.ExecuteNonQuery()
        Else
            Dim updatecmd As OleDb.OleDbCommand
            updatecmd = New OleDb.OleDbCommand("update QuestIds set Attempted = Yes where Qid=" & gintqid, con)
            updatecmd.ExecuteNonQuery()
        End If
        checkreader.Close()
    End Sub
    ''' <summary>
    ''' Clears the terminal, unflags every command row of the question, then recomputes Attempted;
    ''' after this reset the count is zero, so it writes No.
    ''' </summary>
    Private Sub procto_unchecksimulatorans()
        JunosExSim1.cleartextcontent()
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("update Simulator_commands set CmdTyped = no where Qid=" & gintqid, con)
        cmd.ExecuteNonQuery()
        update_attemptedflag()
    End Sub
    ''' <summary>
    ''' Focus follows the pointer so that wheel events reach this panel, because Windows Forms
    ''' delivers MouseWheel to the focused control.
    ''' </summary>
    Private Sub panelsimuques_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelsimuques.MouseEnter
        panelsimuques.Focus()
    End Sub

    ''' <summary>
    ''' Each wheel event moves the scroll position by 2, whatever the size of Delta, clamped to the
    ''' scrollbar's Minimum and Maximum.
    ''' </summary>
    Private Sub panelsimuques_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelsimuques.MouseWheel

        If e.Delta > 0 Then
            ' Scroll up. 
            If panelsimuques.VerticalScroll.Value - 2 >= panelsimuques.VerticalScroll.Minimum Then
                panelsimuques.VerticalScroll.Value -= 2
            Else
                panelsimuques.VerticalScroll.Value = panelsimuques.VerticalScroll.Minimum
            End If
        Else
            ' Scroll down. 
            If panelsimuques.VerticalScroll.Value + 2 <= panelsimuques.VerticalScroll.Maximum Then
                panelsimuques.VerticalScroll.Value += 2
            Else
                panelsimuques.VerticalScroll.Value = panelsimuques.VerticalScroll.Maximum
            End If
        End If
    End Sub


    ''' <summary>
    ''' Uses the same focus-on-enter arrangement as the question panel.
    ''' </summary>
    Private Sub panelsimdes_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelsimdes.MouseEnter
        panelsimdes.Focus()
    End Sub

    ''' <summary>
    ''' Mirrors panelsimuques_MouseWheel for the instruction panel: steps of 2, clamped at both
    ''' ends.
    ''' </summary>
    Private Sub panelsimdes_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelsimdes.MouseWheel
        If e.Delta > 0 Then
            ' Scroll up. 
            If panelsimdes.VerticalScroll.Value - 2 >= panelsimdes.VerticalScroll.Minimum Then
                panelsimdes.VerticalScroll.Value -= 2
            Else
                panelsimdes.VerticalScroll.Value = panelsimdes.VerticalScroll.Minimum
            End If
        Else
            ' Scroll down. 
            If panelsimdes.VerticalScroll.Value + 2 <= panelsimdes.VerticalScroll.Maximum Then
                panelsimdes.VerticalScroll.Value += 2
            Else
                panelsimdes.VerticalScroll.Value = panelsimdes.VerticalScroll.Maximum
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes the form in both result mode and normal mode without saving, so the CmdTyped flags
    ''' and files keep their last saved state.
    ''' </summary>
    Public Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        If gblnResOpen = True Then
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The button's BackColor doubles as its state: the default Control color means the answer is
    ''' hidden and White means it is shown; any other color makes a click do nothing.
    ''' </summary>
    Private Sub butshowans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butshowans.Click
        If butshowans.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Control) Then
            butshowans.BackColor = System.Drawing.Color.White
            show_simuquesans()
        ElseIf butshowans.BackColor = System.Drawing.Color.White Then
            butshowans.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Control)
            ' Hiding the answer clears the terminal text and returns focus to the terminal.
            JunosExSim1.cleartextcontent()
            JunosExSim1.Focus()
        End If
    End Sub

    Private Sub butreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butreset.Click
        ' The show-answer toggle is first returned to its hidden state, since a reset clears the
        ' terminal.
        If butshowans.BackColor = System.Drawing.Color.White Then
            butshowans.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Control)
        End If
        ' Answering No leaves everything unchanged; Yes clears the terminal, unflags the commands
        ' and recomputes Attempted.
        If MsgBox("Do you want to reset the answer?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
        Else
            procto_unchecksimulatorans()
            JunosExSim1.Focus()
        End If
    End Sub

    Private Sub butexhibit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butexhibit.Click
        JunosExSim1.load_exhibit()
        JunosExSim1.Focus()
    End Sub

    Private Sub butsave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butsave.Click
        ' Order matters: DeleteSimufile removes any recorded file and resets the column to "NA",
        ' so saverestofile then takes its no-previous-file branch before the form closes.
        DeleteSimufile()
        saverestofile()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Deletes every file named by a non-NA Simuresfilename row of the question, skipping names
    ''' with no file on disk, then sets the column to "NA" on all of the question's rows.
    ''' </summary>
    Public Sub DeleteSimufile()
        Dim scmd As OleDb.OleDbCommand
        Dim srdr As OleDb.OleDbDataReader
        Dim strsimufile As String

        scmd = New OleDb.OleDbCommand("select Simuresfilename from Simulator_Confpath where Simuresfilename<>'NA' and Qid=" & gintqid, con)
        srdr = scmd.ExecuteReader()
        While srdr.Read = True
            strsimufile = srdr.Item(0)
            Dim simuresfullpath As String
            simuresfullpath = App_path() & "\Simures\" & strsimufile & ".txt"
            If System.IO.File.Exists(simuresfullpath) Then
                System.IO.File.Delete(simuresfullpath) 'delete the file
            End If
        End While
        srdr.Close() 'explicitly close the datareader
        'Now update the ConfPath
        Dim upscmd As OleDb.OleDbCommand
        upscmd = New OleDb.OleDbCommand("update Simulator_Confpath set Simuresfilename = 'NA' where Qid=" & gintqid, con)
        upscmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Inserts a space between an interface type and its number in a prompt line. For example,
    ''' "R1#interface fa0/1" becomes "R1#interface fa 0/1": the slash is at position 17, Mid from 16
    ''' gives "0/1", and the first 15 characters are kept before the space. A dot is used when there
    ''' is no slash; with neither, only the last character is split off. Lines that fit none of the
    ''' patterns come back unchanged.
    ''' </summary>
    Private Function functoret_interfacecombination(ByVal qrec As String) As String
        Dim tq As String
        Dim str_iname As String
        Dim str_iwochar As String
        Dim pos_slash As Integer
        Dim pos_dot As Integer
        Dim tqsplit() As String
        tqsplit = Split(qrec, "#")
        If UBound(tqsplit) > 0 Then
            Dim strsplit() As String
            strsplit = Split(tqsplit(1), " ")
            ' This branch needs exactly two space-separated words after the first "#", the first
            ' of them being "interface".
            If UBound(strsplit) = 1 Then
                If strsplit(0) = "interface" Then
                    tq = qrec
                    pos_slash = InStr(tq, "/")
                    pos_dot = InStr(tq, ".")
                    If pos_slash > 0 Then
                        str_iname = Mid(tq, pos_slash - 1)
                        str_iwochar = Strings.Left(tq, Len(tq) - Len(str_iname))
                    ElseIf pos_dot > 0 Then
                        str_iname = Mid(tq, pos_dot - 1)
                        str_iwochar = Strings.Left(tq, Len(tq) - Len(str_iname))
                    Else
                        str_iwochar = Strings.Left(tq, Len(tq) - 1)
                        str_iname = Strings.Right(tq, 1)
                    End If
                    str_iname = str_iwochar & " " & str_iname
                Else
                    str_iname = qrec
                End If
            ElseIf UBound(tqsplit) = 2 Then
                If tqsplit(0) = "interface" And tqsplit(2) = "point-to-point" Then
                    tq = qrec
                    pos_slash = InStr(tq, "/")
                    pos_dot = InStr(tq, ".")
                    If pos_slash > 0 Then
                        str_iname = Mid(tq, pos_slash - 1)
                        str_iwochar = Strings.Left(tq, Len(tq) - Len(str_iname))
                    ElseIf pos_dot > 0 Then
                        str_iname = Mid(tq, pos_dot - 1)
                        str_iwochar = Strings.Left(tq, Len(tq) - Len(str_iname))
                    Else
                        str_iwochar = Strings.Left(tq, Len(tq) - 1)
                        str_iname = Strings.Right(tq, 1)
                    End If
                    str_iname = str_iwochar & " " & str_iname
                ElseIf tqsplit(0) = "show" And tqsplit(1) = "interfaces" And tqsplit(2) <> "trunk" And UBound(tqsplit) = 2 Then
                    tq = qrec
                    pos_slash = InStr(tq, "/")
                    pos_dot = InStr(tq, ".")
                    If pos_slash > 0 Then
                        str_iname = Mid(tq, pos_slash - 1)
                        str_iwochar = Strings.Left(tq, Len(tq) - Len(str_iname))
                    ElseIf pos_dot > 0 Then
                        str_iname = Mid(tq, pos_dot - 1)
                        str_iwochar = Strings.Left(tq, Len(tq) - Len(str_iname))
                    Else
                        str_iwochar = Strings.Left(tq, Len(tq) - 1)
                        str_iname = Strings.Right(tq, 1)
                    End If
                    str_iname = str_iwochar & " " & str_iname
                Else
                    str_iname = qrec
                End If
            Else
                str_iname = qrec
            End If
        Else
            str_iname = qrec
        End If
        functoret_interfacecombination = str_iname
    End Function

    Private Sub butexpln_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butexpln.Click
        ' Opens the flash-card form modally, then returns focus to the terminal.
        Dim frmflash As New frmhtmlflashcard
        frmflash.ShowDialog()
        frmflash.Text = "Flash Card"

        JunosExSim1.Focus()
    End Sub
    ''' <summary>
    ''' Shows only the heading, prefixed by the saved transcript in review modes, without any
    ''' command rows.
    ''' </summary>
    Private Sub show_simulatorcorans()
        Dim strqans As String
        If gblnrevbutclk = True Or gblnResOpen = True Then
            strqans = "Correct command for this question is as follows"
        Else
            strqans = "Commands"
        End If
        If gblnrevbutclk = True Or gblnResOpen = True Then
            strqans = strrevtmp & vbNewLine & strqans
        End If
        JunosExSim1.Dispshans(strqans)
    End Sub
End Class
