' Handles the simulator console's Enter key and the form's startup. frmroutsim_Load resets
' database tables and shared modsim state to defaults, shows the welcome text and builds hidden
' lab-progress controls. On each Enter, procfor_keyascii13 reads the last console line and
' extracts either the command after the prompt or, when del_response is set, the yes/no answer. It
' records non-empty commands in history. It then sends them to the config-mode checkers when the
' prompt is "#", or handles quit and configure in operational mode. Output is drawn by rewriting
' the whole console text with cmd_status, cmd_banner and cli_prompt, which are shared modsim and
' form state.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Threading
Imports System.Management
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per Enter press and parses only the last console line. The quit-without-telnet and
    ''' configure branches return early, so they skip proctodisp_resintextbox and draw their own
    ''' output.
    ''' </summary>
    Private Sub procfor_keyascii13()
        Dim cli_command As OleDbCommand
        Dim str() As String
        Dim strline As String
        Dim command_typed As String
        Dim lastline As String
        Dim lstrline As String

        command_typed = ""
        'read data from the console line
        str = Split(Trim(console_rtf()), "\par")
        ' Takes the piece two before the last: for pieces {a, b, c, d} this is b. Needs at least
        ' three pieces, or the index goes negative.
        lastline = str(UBound(str) - 2)
        lastline = Trim_spaces(lastline)
        If del_response = False Then
            command_typed = condfor_delresponsefalse(lastline)
        Else
            command_typed = condfor_delresponsetrue(lastline)
        End If
        ' Empty lines are not added to the up-arrow history, though the store call below still
        ' receives them.
        If command_typed <> "" Then
            condfor_commandtyped(command_typed)
        End If
        procto_store_usertypedcommand(command_typed, "")

        '------------------------------------------------------------------------
        If modsim.prompt = "#" Then
            condfor_promptis_hash(command_typed)
        Else
            modsim.mode = "om"
            If Not command_typed = "" Then
                ' A false result leaves command_typed as typed and falls through to display; true
                ' means commands holds the parsed words.
                If statementpath_check(command_typed) = False Then
                Else
                    ' Rebuilds the command from commands, stopping at the first empty entry, so
                    ' {"show", "version", "", ...} gives "show version".
                    command_typed = commands(0)
                    For intcnt = 1 To UBound(commands)
                        If commands(intcnt) = "" Then Exit For
                        command_typed = command_typed & " " & commands(intcnt)
                    Next
                    command_typed = Trim(command_typed)

                    'exit and quit command code
                    If command_typed = "quit" Then
                        ' Inside a telnet session, quit returns to the device the session started
                        ' from and removes that login row; outside one it just redraws the prompt.
                        If modsim.telnet_session = True Then
                            modsim.telnet_session = False
                            modsim.user_device = modsim.tel_from_use_dev
                            modsim.system_device = modsim.tel_from_sys_dev
                            modsim.user_host = "user@" & modsim.user_device

                            modsim.prompt = ">"
                            modsim.cli_prompt = modsim.user_host & modsim.prompt

                            cmd_status = "Connection closed."
                            cli_command = New OleDbCommand("delete from userlogin_info where user_name=?", modsim.con)
                            ' The binary If operator sends an empty string instead of Nothing when
                            ' tel_from_sys_dev is unset.
                            cli_command.Parameters.AddWithValue("?", If(modsim.tel_from_sys_dev, ""))
                            cli_command.ExecuteNonQuery()
                        Else
                            ' Replaces the console with a bare prompt and returns, skipping the
                            ' normal result display.
                            txtconsole.Text = modsim.cli_prompt
                            txtconsole.SelectionStart = txtconsole.TextLength
                            SendKeys.Send("{END}")
                            Exit Sub
                        End If
                        'code changes for intermediate statement input checking starts here
                    ElseIf (StrComp(command_typed, "configure", CompareMethod.Text) = 0 And modsim.prompt = ">") Then
                        modsim.prompt = "#"
                        modsim.cli_prompt = modsim.user_host & modsim.prompt
                        modsim.mode = "cm"
                        cmd_status = "Entering into Configuration Mode"
                        ' cmd_banner holds the bracketed config level; "[edit]" is the top level,
                        ' which condfor_delresponsetrue maps to "host".
                        modsim.cmd_banner = "[edit]"
                        txtconsole.SelectionStart = 0
                        txtconsole.SelectionLength = Len(txtconsole.Text)
                        ' Rewrites the whole text as old text plus status, banner and prompt;
                        ' setting SelectedText over a full selection leaves the caret after the
                        ' new text.
                        txtconsole.SelectedText = txtconsole.Text & cmd_status & vbCrLf & modsim.cmd_banner & vbCrLf & modsim.cli_prompt
                        cmd_status = ""
                        modsim.not_bkspace = True
                        ' SendKeys sends an End keystroke to the active window so the caret lands
                        ' at the end of the line.
                        SendKeys.Send("{END}")
                        Exit Sub
                    End If
                    'code changes for intermediate statement input checking ends here
                End If
            End If 'condfor_delresponsefalse statement result blank check
        End If

        'to display result in the consolebox
        proctodisp_resintextbox(command_typed)
    End Sub

    ''' <summary>
    ''' The parameter is untyped (Object). When ping or telnet output is flagged, only cmd_status is
    ''' appended: no banner or prompt is added and cmd_status is not cleared.
    ''' </summary>
    Private Sub proctodisp_resintextbox(ByVal command_typed)
        condition_progressbarcheckfor_consolelab()
        If ping_res_display = False And telnet_res_display = False Then
            condfor_pingandtelnetdisplay_false(command_typed)
        Else
            '--------new code added on 06-01-12 starts here  
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            txtconsole.SelectedText = txtconsole.Text & cmd_status
            SendKeys.Send("{END}")
        End If
    End Sub

    ''' <summary>
    ''' Chooses what follows the old text from three inputs: whether cmd_status is set, whether a
    ''' banner exists, and the command. For example, banner "[edit]", status "done" and command "set
    ''' x" give old text &amp; "done" &amp; CRLF &amp; "[edit]" &amp; CRLF &amp; prompt.
    ''' </summary>
    Private Sub condfor_pingandtelnetdisplay_false(ByVal command_typed As String)
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        If cmd_status <> "" Then
            If modsim.cmd_banner = "" Then
                ' A delete prints its question without a prompt and sets del_response, so the next
                ' Enter is parsed as the yes/no answer.
                If command_typed = "delete" Then
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
                    del_response = True
                Else
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & modsim.cli_prompt
                End If
            Else
                If command_typed = "delete" Then
                    del_response = True
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
                Else
                    ' yes and no are the answers returned by condfor_delresponsetrue; their status
                    ' is dropped and only banner and prompt are redrawn.
                    If (command_typed = "yes" Or command_typed = "no") Then
                        txtconsole.SelectedText = txtconsole.Text & vbCrLf & modsim.cmd_banner & vbCrLf & modsim.cli_prompt
                    Else
                        txtconsole.SelectedText = txtconsole.Text & cmd_status & vbCrLf & modsim.cmd_banner & vbCrLf & modsim.cli_prompt
                    End If
                End If
            End If
            ' Clearing here stops the same message from showing again on the next Enter.
            cmd_status = ""
        Else
            If modsim.cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & modsim.cli_prompt
            Else
                txtconsole.SelectedText = txtconsole.Text & modsim.cmd_banner & vbCrLf & modsim.cli_prompt
            End If
        End If
        modsim.not_bkspace = True
        SendKeys.Send("{END}")
    End Sub

    ''' <summary>
    ''' Same operational-mode handling as written inline in procfor_keyascii13, except that a failed
    ''' statementpath_check returns at once, the configure output begins with a line break, and
    ''' Backspace is sent before End.
    ''' </summary>
    Private Sub condfor_promptisnot_hash(ByVal command_typed As String)
        Dim cli_command As OleDbCommand

        modsim.mode = "om"
        If Not command_typed = "" Then
            If statementpath_check(command_typed) = False Then
                Exit Sub
            Else
                command_typed = commands(0)
                For intcnt = 1 To UBound(commands)
                    If commands(intcnt) = "" Then Exit For
                    command_typed = command_typed & " " & commands(intcnt)
                Next
                command_typed = Trim(command_typed)
            End If

            'exit and quit command code
            If command_typed = "quit" Then
                If modsim.telnet_session = True Then
                    modsim.telnet_session = False
                    modsim.user_device = modsim.tel_from_use_dev
                    modsim.system_device = modsim.tel_from_sys_dev
                    modsim.user_host = "user@" & modsim.user_device

                    modsim.prompt = ">"
                    modsim.cli_prompt = modsim.user_host & modsim.prompt

                    cmd_status = "Connection closed."
                    cli_command = New OleDbCommand("delete from userlogin_info where user_name=?", modsim.con)
                    cli_command.Parameters.AddWithValue("?", If(modsim.tel_from_sys_dev, ""))
                    cli_command.ExecuteNonQuery()
                Else
                    txtconsole.Text = modsim.cli_prompt
                    SendKeys.Send("{BACKSPACE}")
                    SendKeys.Send("{END}")
                End If
                'code changes for intermediate statement input checking starts here
            ElseIf (StrComp(command_typed, "configure", CompareMethod.Text) = 0 And modsim.prompt = ">") Then
                modsim.prompt = "#"
                modsim.cli_prompt = modsim.user_host & modsim.prompt
                modsim.mode = "cm"
                cmd_status = "Entering into Configuration Mode"
                modsim.cmd_banner = "[edit]"
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & modsim.cmd_banner & vbCrLf & modsim.cli_prompt
                cmd_status = ""
                modsim.not_bkspace = True
                SendKeys.Send("{BACKSPACE}")
                SendKeys.Send("{END}")
            End If
            'code changes for intermediate statement input checking ends here
            'command handling ends here
        Else 'condfor_delresponsefalse statement result blank check
            'no need to store blank responses in the DB
        End If 'condfor_delresponsefalse statement result blank check
    End Sub

    ''' <summary>
    ''' Config-mode dispatcher. The mode check uses temparray(0), but the Select Case reads the
    ''' shared commands array; a first word with no matching Case does nothing here.
    ''' </summary>
    Private Sub condfor_promptis_hash(ByVal command_typed As String)

        Dim temparray() As String
        Dim strcmd As String

        temparray = Split(command_typed, " ")
        If UBound(temparray) >= 0 Then
            If configmode_topcheck(temparray(0)) = True Then
                Select Case commands(0)
                    Case "edit"
                        edit_check(command_typed)
                    Case "set"
                        set_check(command_typed)
                    Case "top"
                        top_check(command_typed)
                    Case "run"
                        run_check(command_typed)
                    Case "commit"
                        commit_check(command_typed)
                    Case "delete"
                        delete_check(command_typed)
                    Case "rollback"
                        roolback_check(command_typed)
                    Case "save"
                        save_check(command_typed)
                    Case "load"
                        load_check(command_typed)
                    Case "rename"
                        rename_check(command_typed)
                    Case "annotate"
                        annotate_check(command_typed)
                    Case "show"
                        show_check(command_typed)
                    ' exit and quit share one handler in configuration mode.
                    Case "exit", "quit"
                        exit_quit_check(command_typed)
                    Case "up"
                        up_check(command_typed)
                End Select
            Else 'Conditional check for if its config mode or op mode conditional statement when config mode is entered
                ' Messages are set only when cmd_status is empty, so one already set by
                ' configmode_topcheck wins. "configure" gets its own text because the user is
                ' already in configuration mode.
                If (command_typed = "configure" And cmd_status = "") Then
                    cmd_status = "Command not supported in this mode"
                ElseIf (cmd_status = "") Then
                    cmd_status = "Command not Supported"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a command and its time to the parallel cmdhis and cmdhis_time arrays and points
    ''' uparrow_cmd one past the last entry: after three commands UBound is 2 and uparrow_cmd is 3.
    ''' </summary>
    Private Sub condfor_commandtyped(ByVal command_typed As String)

        ' not_first_cmd lets the first command replace the single empty slot frmroutsim_Load
        ' creates, instead of leaving that slot in front.
        If modsim.not_first_cmd = False Then
            ReDim cmdhis_time(0)
            cmdhis_time(0) = DateTime.Now
            ReDim cmdhis(0)
            cmdhis(0) = command_typed
            modsim.uparrow_cmd = 1
            modsim.not_first_cmd = True
        Else
            ReDim Preserve cmdhis_time(UBound(cmdhis_time) + 1)
            cmdhis_time(UBound(cmdhis_time)) = DateTime.Now
            ReDim Preserve cmdhis(UBound(cmdhis) + 1)
            cmdhis(UBound(cmdhis)) = command_typed
            modsim.uparrow_cmd = UBound(cmdhis) + 1
        End If

    End Sub

    ''' <summary>
    ''' Returns the text after the first occurrence of the prompt, or "" when the line has none. For
    ''' "user@R1&gt; show version" with prompt "user@R1&gt;", Mid keeps the line from the prompt on,
    ''' Right drops the prompt, and trimming gives "show version".
    ''' </summary>
    Private Function condfor_delresponsefalse(ByVal lastline As String) As String
        Dim intposition As Integer
        If InStr(lastline, modsim.cli_prompt) <> 0 Then
            intposition = InStr(lastline, modsim.cli_prompt)
            lastline = Mid(lastline, intposition)
            condfor_delresponsefalse = Strings.Right(lastline, Len(lastline) - Len(modsim.cli_prompt))
        Else
            condfor_delresponsefalse = ""
        End If
        condfor_delresponsefalse = Trim(condfor_delresponsefalse)
        condfor_delresponsefalse = Trim_spaces(condfor_delresponsefalse)
    End Function

    ''' <summary>
    ''' Parses the reply to the delete question and, on yes, deletes the config under the current
    ''' banner level. The returned answer becomes command_typed, so it is recorded in history too.
    ''' </summary>
    Private Function condfor_delresponsetrue(ByVal lastline As String) As String
        Dim strconfirm As String
        Dim st_cd As String
        Dim str() As String
        Dim st_card As String = "Delete everything under this level [yes/no]? "

        ' Strips the question text, or the longer form with the "(no) " default when the line is
        ' long enough, then keeps the last three characters: "...[yes/no]? yes" gives "yes" and
        ' "...[yes/no]? no" gives "no".
        If Len(lastline) >= Len(st_card) Then
            strconfirm = Strings.Right(lastline, Len(lastline) - Len("Delete everything under this level [yes/no]? "))
            If Len(lastline) >= Len("Delete everything under this level [yes/no]? (no) ") Then strconfirm = Strings.Right(lastline, Len(lastline) - Len("Delete everything under this level [yes/no]? (no) "))
            strconfirm = Strings.Right(strconfirm, 3)
        End If

        ' Cleared before the check, so any reply, not only yes or no, ends the confirmation state.
        del_response = False
        strconfirm = Trim(strconfirm)

        If StrComp(strconfirm, "yes", CompareMethod.Text) = 0 Then

            ' The top level "[edit]" maps to "host"; deeper levels drop the brackets and the first
            ' word, so "[edit interfaces ge-0/0/0]" becomes "interfaces ge-0/0/0". Any other
            ' banner must hold at least two words, or str(1) is out of range.
            If modsim.cmd_banner = "[edit]" Then
                st_cd = "host"
            Else
                st_cd = Strings.Left(modsim.cmd_banner, (Len(modsim.cmd_banner) - 1))
                st_cd = Strings.Right(st_cd, (Len(st_cd) - 1))
                str = Split(st_cd, " ")
                st_cd = str(1)
                For intcnt = 2 To UBound(str)
                    st_cd = st_cd & " " & str(intcnt)
                Next
            End If
            delete_config(st_cd, modsim.cmd_banner)
        End If
        condfor_delresponsetrue = strconfirm
    End Function
    ''' <summary>
    ''' Startup order matters: the device map is sized before the default tables are read into it,
    ''' and system_device and user_device are taken from it only after that. Ends in operational
    ''' mode with a "&gt;" prompt and the welcome text in the console.
    ''' </summary>
    Private Sub frmroutsim_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim intfilenumber As Integer
        Dim strnwmsg As String

        intfilenumber = FreeFile()
        'Load All Form settings
        procto_restoreformsettings()
        cmdlabmanual.Enabled = True

        modsim.net_des = ""
        modsim.net_des = "The default lab consists of 3 routers R1, R2, and R3(M10) with console terminals attached." & _
        "The physical configuration is as shown in the diagram."
        modsim.ndgmpath = App_path() & "\certsim-fig.jpg"

        modsim.strjfilepath = App_path() & "\certsim-fig.tbl"
        modsim.prev_strjfilepath = modsim.strjfilepath
        ReDim modsim.user_System_devices_map(1, 0)
        procto_copydeftotempandpermanent()
        procto_loaddevnametableswith_defvalue()

        'code to clear the table containing system generated values of links in the beginning of the script
        delete_table_entry()
        ' Opening for Output and closing at once leaves config_stmt.txt empty, creating it if
        ' absent.
        FileOpen(intfilenumber, App_path() & "\config_stmt.txt", OpenMode.Output)
        FileClose(intfilenumber)

        'code changes for devices v-links starts here
        user_devicenames_find()
        ReDim Preserve modsim.gstrVLinkPair(0)

        'code changes for devices vlink handling starts here
        modsim.system_device = modsim.user_System_devices_map(0, 0) 'this info can be extracted after connecting to the DB
        modsim.user_device = modsim.user_System_devices_map(1, 0)

        fetch_devicedet()
        'code changes for ipv6 config enhancement start here
        modsim.add_interfaceinfo_ipv6table()
        modsim.add_interfaceinfo_dhcptable()
        'code changes for ipv6 config enhancement ends here

        strnwmsg = "          The router simulator is a software-based tool provided for learning purpose." & vbCrLf & _
        "                                  " & "Press ""Enter"" to start"
        ' cli_prompt is user_host plus prompt, the text condfor_delresponsefalse searches for on
        ' each Enter.
        modsim.user_host = "user@" & modsim.user_device
        modsim.prompt = ">"
        modsim.cli_prompt = modsim.user_host & modsim.prompt
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        txtconsole.SelectedText = strnwmsg
        txtconsole.TabIndex = 1
        txtconsole.Focus()
        modsim.mode = "om"
        lbldate.Text = System.DateTime.Now.ToString("dddd, MMMM dd, yyyy")
        ' Ticks every 1000 ms to refresh the clock display.
        tmrTimeDisplay.Enabled = True
        tmrTimeDisplay.Interval = 1000

        '-----------------------------basic checks values declarations----------------------------------
        modsim.config_modified = False
        config_load = False
        blnCommited = False
        modsim.guard_band = 0
        modsim.poemanage = ""  'poemanage is used for interface address checking
        modsim.gblnopenexp = False
        '-----------------------------basic checks values declarations ends here----------------------------------

        cmdhis_time = New String(0) {}
        cmdhis = New String(0) {}

        'code changes for progressbar start here
        ProgressBar1.Visible = False
        'code changes for progressbar ends  here

        procto_visinviscontrols()
        create_labprogresstextboxes()

    End Sub

    ''' <summary>
    ''' Builds ten hidden triples (a label, a bordered step label and a text box) in one row on
    ''' Panel2. toppos is the left edge of the first label and toppos1 the top of the step labels.
    ''' </summary>
    Private Sub create_labprogresstextboxes()
        Dim intcnt As Integer = 0
        Dim toppos As Single = 134
        Dim toppos1 As Single = 3

        ' Each array starts with one slot and grows by one after every pass, so it ends with 11
        ' slots, the last left as Nothing.
        ReDim txtlabsteps(0)
        ReDim txtincsteps(0)
        ReDim lblincsteps(0)

        For intcnt = 0 To 9

            txtlabsteps(intcnt) = New Label()
            txtincsteps(intcnt) = New TextBox()
            lblincsteps(intcnt) = New Label()

            txtlabsteps(intcnt).Name = "txtlabsteps" & (intcnt + 1)
            txtincsteps(intcnt).Name = "txtincsteps" & (intcnt + 1)
            lblincsteps(intcnt).Name = "lblincsteps" & (intcnt + 1)

            lblincsteps(intcnt).AutoSize = True
            txtlabsteps(intcnt).Size = New System.Drawing.Size(10, 20)
            txtincsteps(intcnt).Size = New System.Drawing.Size(10, 16)

            txtincsteps(intcnt).BorderStyle = Windows.Forms.BorderStyle.Fixed3D
            lblincsteps(intcnt).Font = New Font("Arial", 10, FontStyle.Regular)
            txtlabsteps(intcnt).Font = New Font("Arial", 9, FontStyle.Regular)
            txtincsteps(intcnt).Font = New Font("Arial", 10, FontStyle.Regular)

            txtlabsteps(intcnt).AutoSize = True
            ' Mono sizes a bordered auto-size label too short for its text under the default text
            ' rendering and then draws no text.
            txtlabsteps(intcnt).UseCompatibleTextRendering = True
            txtlabsteps(intcnt).BorderStyle = Windows.Forms.BorderStyle.FixedSingle

            ' Each label sits 2 pixels after the previous step label, its step label 2 pixels
            ' after it, and the text box below at top 28. If the first label is 20 wide, its step
            ' label and box start at 156.
            If intcnt = 0 Then
                lblincsteps(intcnt).Left = toppos
                lblincsteps(intcnt).Top = 5

                txtlabsteps(intcnt).Top = toppos1
                txtlabsteps(intcnt).Left = (lblincsteps(intcnt).Left + lblincsteps(intcnt).Width + 2)
                txtincsteps(intcnt).Top = 28
                txtincsteps(intcnt).Left = txtlabsteps(intcnt).Left
            Else

                txtlabsteps(intcnt).Top = toppos1
                lblincsteps(intcnt).Top = 5

                lblincsteps(intcnt).Left = (txtlabsteps(intcnt - 1).Left + txtlabsteps(intcnt - 1).Width + 2)
                txtlabsteps(intcnt).Left = (lblincsteps(intcnt).Left + lblincsteps(intcnt).Width + 2)
                txtincsteps(intcnt).Top = 28

                ' Same sum as txtlabsteps(intcnt).Left above, so the box lines up under its step
                ' label.
                txtincsteps(intcnt).Left = (txtlabsteps(intcnt - 1).Left + txtlabsteps(intcnt - 1).Width + 2 + lblincsteps(intcnt).Width + 2)
            End If

            txtlabsteps(intcnt).Visible = False
            txtincsteps(intcnt).Visible = False
            lblincsteps(intcnt).Visible = False

            Me.Panel2.Controls.Add(txtlabsteps(intcnt))
            Me.Panel2.Controls.Add(txtincsteps(intcnt))
            Me.Panel2.Controls.Add(lblincsteps(intcnt))

            ReDim Preserve txtincsteps(UBound(txtincsteps) + 1)
            ReDim Preserve txtlabsteps(UBound(txtlabsteps) + 1)
            ReDim Preserve lblincsteps(UBound(lblincsteps) + 1)

        Next

    End Sub

    ''' <summary>
    ''' Collapses rows 4 and 5 of TableLayoutPanel1 to zero percent height and resets lab attempt
    ''' state. It also clears lab_reset on every Lab_DemoExercises row, since the update has no
    ''' WHERE clause.
    ''' </summary>
    Private Sub procto_visinviscontrols()
        lbllabsteps.Visible = False
        lblnote.Visible = False

        TableLayoutPanel1.RowStyles(4).SizeType = SizeType.Percent
        TableLayoutPanel1.RowStyles(4).Height = 0

        TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Percent
        TableLayoutPanel1.RowStyles(5).Height = 0

        Me.Panel2.BorderStyle = BorderStyle.None
        strconsoleres1 = ""

        modsim.intlabattemptedcnt = 0

        Dim cli_command As New OleDbCommand("update Lab_DemoExercises set lab_reset=no", con)
        cli_command.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Restores dev_names and both interface_details tables from their _def copies and empties
    ''' hostnames; each table is emptied before its insert so the copy does not add to old rows.
    ''' Then fills the device map from dev_names.
    ''' </summary>
    Private Sub procto_loaddevnametableswith_defvalue()
        Dim cli_command As New OleDbCommand("DELETE * from dev_names", con)
        Dim reader As OleDbDataReader
        Dim i As Integer

        'code changes for device name vs user modified devicename table on 21-08-11 starts here
        cli_command.ExecuteNonQuery()
        cli_command = New OleDbCommand("INSERT INTO dev_names SELECT * FROM dev_names_def ", con)
        cli_command.ExecuteNonQuery()

        'clear hostname table

        cli_command = New OleDbCommand("delete * from hostnames", con)
        cli_command.ExecuteNonQuery()

        cli_command = New OleDbCommand("DELETE * from interface_details_temp", con)
        cli_command.ExecuteNonQuery()
        cli_command = New OleDbCommand("DELETE * from interface_details_pmt", con)
        cli_command.ExecuteNonQuery()
        cli_command = New OleDbCommand("INSERT INTO interface_details_temp SELECT * FROM interface_details_def", con)
        cli_command.ExecuteNonQuery()
        cli_command = New OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_def", con)
        cli_command.ExecuteNonQuery()

        cli_command = New OleDbCommand("select * from dev_names", con)
        reader = cli_command.ExecuteReader
        i = 0
        ' Each row's second column (index 1) goes into both rows of the map, and only the last
        ' dimension grows, which is all ReDim Preserve allows. With three device rows the map ends
        ' 2 by 4 with an empty last column. Requires the map to be sized (1, 0) first, as
        ' frmroutsim_Load does.
        Do While reader.Read

            'code changes for device name vs user modified devicename table on 21-08-11 ends here
            modsim.user_System_devices_map(0, i) = reader.Item(1)
            modsim.user_System_devices_map(1, i) = reader.Item(1)
            i = i + 1
            ReDim Preserve modsim.user_System_devices_map(1, i)
        Loop
        reader.Close()
    End Sub

End Class
