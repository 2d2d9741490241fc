' Tracks progress through a guided console lab and shows it as one row of per-device counters and
' growing green bars in row 5 of TableLayoutPanel1. Each time the form is activated, the lab state
' is re-read from Lab_DemoExercises, Lab_DemoAnswers and LabDemoConsole_Answers. The typed console
' lines in strconsoleres1 are then matched against the expected commands for system_device, which
' marks each command and then the device as answered. The three control arrays txtlabsteps,
' txtincsteps and lblincsteps share one index per device; fetch_labsteps builds that mapping, and
' every later update finds a device's slot through the "devname#index" tag it writes. Module flags
' such as gintlabind, gblnlabsuccess, gintlabcomplete and intlabattemptedcnt carry state between
' activations, and closing the form resets them.
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    Public Function up_check(ByVal cmd_typed As String) As Boolean
        Dim boolok As Boolean
        Dim cmdparts() As String
        Dim tmp As String
        Dim tmp1() As String
        Dim i As Integer
        ' Pessimistic default: the status is cleared only when the banner actually moves, so a
        ' multi-word command leaves this message in place.
        cmd_status = "Cannot move to the required level"
        boolok = True
        ' Only a bare one-word command (UBound 0) climbs a level; anything with a space falls to
        ' the empty Else branch and changes nothing.
        cmdparts = Split(cmd_typed, " ")
        If UBound(cmdparts) = 0 Then
            tmp = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
            tmp = Strings.Right(tmp, Len(tmp) - 1)
' Rebuilds the path as "edit" plus every word except the first and the last, so one pass drops one
' level. Example: "edit interfaces ge-0" splits into 3 words, keeps word 1 only and gives "edit
' interfaces".
up:         tmp1 = Split(tmp, " ")
            tmp = "edit"
            For i = 1 To UBound(tmp1) - 1
                tmp = tmp & " " & tmp1(i)
            Next
            mode = "cm"
            ' Reaching plain "edit" ends the climb; for "[edit]" the split has UBound 0, the loop
            ' does not run, and the banner stays "[edit]".
            If tmp = "edit" Then
                cmd_banner = tmp
                cmd_banner = "[" & cmd_banner & "]"
                cmd_status = ""
            Else
                ' If statementpath_check rejects the shorter path, the jump back re-splits it and
                ' drops one more word, until a path is accepted or only "edit" remains.
                If statementpath_check(tmp) = True Then
                    cmd_banner = tmp
                    cmd_banner = "[" & cmd_banner & "]"
                    cmd_status = ""
                Else
                    GoTo up
                End If
            End If
            not_bkspace = True
        Else
            'if command is "edit xyz"
        End If
        ' The result is True on every path; callers see whether the move happened only through
        ' cmd_status and cmd_banner.
        Return boolok
    End Function
    Private Sub cmdexit_Click(sender As System.Object, e As System.EventArgs) Handles cmdexit.Click
        Me.Close()
    End Sub
    Private Sub cmdlabmanual_Click(sender As System.Object, e As System.EventArgs) Handles cmdlabmanual.Click
        Dim objdemolabdet As frmlabs
        ' The flags set here tell other code that the manual was opened from this form. Disabling
        ' the button prevents a second manual window from opening.
        mnulabmanual = True
        objdemolabdet = New frmlabs
        objdemolabdet.Show()
        cmdlabmanual.Enabled = False
        from_exlabs = True
        ' Turning off TopMost lets the new manual window come in front of the simulator.
        Me.TopMost = False
    End Sub
    Private Sub frmroutsim_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Activation is the refresh point, so progress typed here, or changed while another window
        ' had focus, is rescored whenever the form regains focus.
        proctocheckfor_labcompletion()
    End Sub
    Private Sub proctocheckfor_labcompletion()
        Dim blnlabsuccess, blnlabattempted_completed As Boolean
        ' With no lab selected (gintlabind = 0), this collapses the progress rows before anything
        ' else runs.
        enabledisablecontrols()
        If gintlabind <> 0 Then
            ' The display is reset only while no device of the lab has succeeded yet; this keeps
            ' bars that are already drawn.
            If checkfor_labsuccess() = False Then   'true,if lab is atleast successfulled attempted once--> followed by try with reset
                proctoset_defvalues_labprogresstext()
                TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Absolute   'showing the lab progress steps and texzt boxes
                TableLayoutPanel1.RowStyles(5).Height = 65
                Panel2.BorderStyle = BorderStyle.FixedSingle
                lbllabsteps.Visible = True
                lblnote.Visible = True
                proctoset_txtcontents()
            End If
        End If
        ' A True result means the stored attempted/completed flags were already handled, so the
        ' live scoring below is skipped for this activation.
        blnlabattempted_completed = check_labattempted_completed()
        If Not blnlabattempted_completed Then
            ' gblnlabsuccess is raised by proctocheck_consolecommands when every command of
            ' system_device has matched; it is consumed once here and then cleared.
            If gblnlabsuccess Then
                procto_increment_labprogresstext_forlabsuccess1()
                gblnlabsuccess = False
            End If
            If gintlabind <> 0 Then
                blnlabsuccess = checkfor_labcompletion()
                If blnlabsuccess Then
                    ' gintlabcomplete rises on every successful completion check, so the
                    ' completion steps below run only on the first detection, when the counter is
                    ' exactly 1.
                    If gintlabcomplete = 1 Then
                        ProgressBar1.Value = ProgressBar1.Maximum
                        procto_increment_labprogresstext_forcompletion()
                        ' The statement has no where clause, so lab_reset is cleared on every row
                        ' of Lab_DemoExercises.
                        Dim cmdreset As New OleDb.OleDbCommand("update Lab_DemoExercises set lab_reset=no", con)
                        cmdreset.ExecuteNonQuery()
                        save_labcompleted()
                        ' The typed-command buffer and the attempt counter are cleared so that the
                        ' next lab starts scoring from nothing.
                        strconsoleres1 = ""
                        intlabattemptedcnt = 0
                        txtconsole.Focus()
                    Else
                    End If
                Else
                End If
            Else
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Draws every device of the lab as fully done. Each Lab_DemoAnswers row names a device in
    ''' column 1, and its box is found through the "devname#index" tag.
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forcompletion()
        Dim rdtmp As OleDb.OleDbDataReader
        Dim cmdtmp As OleDb.OleDbCommand
        Dim str_tmpdevlab As String
        Dim strarr() As String
        Dim ind, i, j As Integer
        cmdtmp = New OleDb.OleDbCommand("select * from Lab_DemoAnswers where labind=" & gintlabind, con)
        rdtmp = cmdtmp.ExecuteReader
        While rdtmp.Read
            str_tmpdevlab = rdtmp(1).ToString
            For i = 0 To UBound(txtincsteps) - 1
                strarr = Split(txtincsteps(i).Tag, "#")
                If strarr(0) = str_tmpdevlab Then
                    ind = CInt(strarr(1))
                    j = CInt(txtlabsteps(ind).Tag)
                    ' The width is reset to 5 and then grows by 3 px per command. Example: a
                    ' device with 4 commands ends 5 + 12 = 17 px wide and reads "4/4".
                    txtincsteps(ind).Width = 5
                    txtincsteps(ind).Width = txtincsteps(ind).Width + (j * 3)
                    txtincsteps(ind).Height = 16
                    txtincsteps(ind).BackColor = Color.LightGreen
                    j = txtlabsteps(ind).Tag
                    txtlabsteps(ind).Text = j & "/" & j
                End If
            Next
        End While
        rdtmp.Close()
    End Sub
    ''' <summary>
    ''' Column 4 of each console-answer row is read as a Boolean answered flag; only a lab with no
    ''' answered command is rebuilt from scratch.
    ''' </summary>
    Private Sub proctoset_defvalues_labprogresstext()
        Dim i, sbadeviceuszcomplete As Integer
        Dim cmdtmplabsteps As OleDb.OleDbCommand
        Dim rdtmplabsteps As OleDb.OleDbDataReader
        Dim blnuserans As Boolean
        sbadeviceuszcomplete = 0
        cmdtmplabsteps = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind, con)
        rdtmplabsteps = cmdtmplabsteps.ExecuteReader
        While rdtmplabsteps.Read
            blnuserans = CBool(rdtmplabsteps(4))
            If blnuserans Then
                sbadeviceuszcomplete = sbadeviceuszcomplete + 1
            End If
        End While
        rdtmplabsteps.Close()
        If sbadeviceuszcomplete = 0 Then
            ' The loops stop at UBound - 1, so the reset covers the same slots that the other
            ' routines in this class walk.
            For i = 0 To UBound(txtincsteps) - 1
                txtincsteps(i).BackColor = Color.White
                txtincsteps(i).Width = 5
                txtincsteps(i).Height = 16
                txtlabsteps(i).Text = ""
                txtlabsteps(i).Size = New Size(10, 20)
                txtlabsteps(i).Visible = False
                txtincsteps(i).Visible = False
                lblincsteps(i).Visible = False
            Next
            ' After the hide pass, fetch_labsteps re-creates the labels, counters and tags for the
            ' current gintlabind.
            fetch_labsteps()
        End If
    End Sub
    Friend Sub proctoset_txtcontents()
        ' frm_load_labs acts as a one-shot latch, so the banner is written once per lab load
        ' however often the form is activated.
        If frm_load_labs Then
            frm_load_labs = False
            txtconsole.Clear()
            txtconsole.Text = "          The router simulator is a software-based tool provided for learning purpose." & vbCrLf & _
         "                                  Press ""Enter"" to start"
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            ' Replacing the whole selection with itself plus a line break and cli_prompt appends
            ' the prompt and leaves the caret after it, ready for typing.
            txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
            txtconsole.Focus()
            ' A resumed lab's answered commands (lastattempted_configfile) count as typed here.
            strconsoleres1 = strtmpuserconsolecommands
        End If
    End Sub
    ''' <summary>
    ''' Reads the lab's attempted and completed flags from columns 4 and 5 by position; with no row
    ''' both stay False, and the function returns False.
    ''' </summary>
    Private Function check_labattempted_completed() As Boolean
        Dim cmdtmp As OleDb.OleDbCommand
        Dim rdtmp As OleDb.OleDbDataReader
        Dim blnlabattempted, blnlabcompleted, tmpblnconsoleansbasedlabstatus As Boolean
        cmdtmp = New OleDb.OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, con)
        rdtmp = cmdtmp.ExecuteReader
        If rdtmp.HasRows Then
            rdtmp.Read()
            blnlabattempted = rdtmp(4)
            blnlabcompleted = rdtmp(5)
        End If
        rdtmp.Close()
        ' For an already completed lab, the display is rebuilt and filled, and gintlabcomplete is
        ' set back to 0 so that a later live completion can trigger again.
        If blnlabattempted And blnlabcompleted Then  'lab_reset mode(lab completed) 
            enablecontrolsforlabcompleted()
            ProgressBar1.Value = ProgressBar1.Maximum
            procto_increment_labprogresstext_forcompletion()
            gblnlabsuccess = False
            gintlabcomplete = 0
            txtconsole.Focus()
            proctoset_txtcontents()
            check_labattempted_completed = True
        ElseIf blnlabattempted And Not blnlabcompleted And intlabattemptedcnt = 0 Then 'lab attempted 
            enablecontrolsforlabcompleted()
            cmdtmp = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind, con)
            rdtmp = cmdtmp.ExecuteReader
            While rdtmp.Read
                tmpblnconsoleansbasedlabstatus = CBool(rdtmp(4))
                ' One answered command is enough. The routine called here redraws every device
                ' from the database, so the loop exits after the first hit.
                If tmpblnconsoleansbasedlabstatus Then
                    procto_increment_labprogresstext_forlabsuccess()
                    gblnlabsuccess = False
                    Exit While
                End If
            End While
            rdtmp.Close()
            Dim blnlabsuccess As Boolean
            ' This also scores the current console buffer, so a resumed lab whose last device is
            ' now finished completes on this pass.
            blnlabsuccess = checkfor_labcompletion()
            If blnlabsuccess Then
                If gintlabcomplete = 1 Then
                    ProgressBar1.Value = ProgressBar1.Maximum
                    procto_increment_labprogresstext_forlabsuccess()
                    gblnlabsuccess = False
                    save_labcompleted()
                    txtconsole.Focus()
                    check_labattempted_completed = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Redraws partial progress from the database. For each device it counts answered commands and
    ''' shows "answered/total", adding 3 px of bar per answered command.
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forlabsuccess()
        Dim tmpdev As String
        Dim ind, i As Integer
        Dim rdtmpans, rdtmp As OleDb.OleDbDataReader
        Dim cmdtmp As OleDb.OleDbCommand
        Dim strarr As String()
        Dim blnuserans As Boolean
        Dim j, incind, tmpind As Integer
        cmdtmp = New OleDb.OleDbCommand("select * from Lab_DemoAnswers where labind=" & gintlabind, con)
        rdtmpans = cmdtmp.ExecuteReader
        While rdtmpans.Read
            j = 0
            tmpind = 0
            tmpdev = rdtmpans(1).ToString
            For i = 0 To UBound(txtincsteps) - 1
                strarr = Split(txtincsteps(i).Tag, "#")
                If strarr(0) = tmpdev Then
                    ind = CInt(strarr(1))
                    ' The counter box tag holds the device's command total, set by fetch_labsteps.
                    ' Example: 2 answered out of 3 gives "2/3" and a bar 6 px wider than before.
                    incind = txtlabsteps(ind).Tag
                    ' OleDb binds "?" placeholders by position, not by name, so the single
                    ' parameter added next fills devname.
                    cmdtmp = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind & " and devname=?", con)
                    cmdtmp.Parameters.AddWithValue("@devname", tmpdev)
                    rdtmp = cmdtmp.ExecuteReader
                    While rdtmp.Read
                        blnuserans = rdtmp(4)
                        If blnuserans Then
                            tmpind = tmpind + 1
                            txtincsteps(ind).Height = 16
                            txtincsteps(ind).BackColor = Color.LightGreen
                            txtincsteps(ind).Width = txtincsteps(ind).Width + 3
                            txtlabsteps(ind).Text = tmpind & "/" & incind
                        End If
                    End While
                    rdtmp.Close()
                    ' Each device has one slot, so the search stops at the first tag match.
                    Exit For
                Else    'if dev name doesnt match then
                End If
            Next
        End While
        rdtmpans.Close()
    End Sub
    ''' <summary>
    ''' Marks only system_device as complete ("n/n"), in response to gblnlabsuccess. It adds one 3
    ''' px step rather than recomputing the full width.
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forlabsuccess1()
        Dim i, intcommcnt As Integer
        Dim str_tmpdevstring() As String
        Dim d As Integer
        For i = 0 To UBound(txtincsteps) - 1
            str_tmpdevstring = Split(txtincsteps(i).Tag, "#")
            If str_tmpdevstring(0) = system_device Then
                d = CInt(str_tmpdevstring(1))
                txtincsteps(d).Width = txtincsteps(d).Width + 3
                txtincsteps(d).Height = 16
                txtincsteps(d).BackColor = Color.LightGreen
                intcommcnt = txtlabsteps(d).Tag
                txtlabsteps(d).Text = intcommcnt & "/" & intcommcnt
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Scoring the console buffer comes first, because it can set labsuccess for system_device
    ''' before the counts are taken.
    ''' </summary>
    Private Function checkfor_labcompletion() As Boolean
        Dim cmdtmp As OleDb.OleDbCommand
        Dim rdtmp As OleDb.OleDbDataReader
        Dim bolchk As Boolean
        Dim intnoofsteps, noofstepscomlete As Integer
        bolchk = False
        proctocheck_consolecommands()
        cmdtmp = New OleDb.OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind, con)
        rdtmp = cmdtmp.ExecuteReader
        If rdtmp.HasRows Then
            rdtmp.Read()
            intnoofsteps = rdtmp(0)
        End If
        rdtmp.Close()
        cmdtmp = New OleDb.OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
        rdtmp = cmdtmp.ExecuteReader
        If rdtmp.HasRows Then
            rdtmp.Read()
            noofstepscomlete = rdtmp(0)
        End If
        rdtmp.Close()
        ' The lab is complete only when every Lab_DemoAnswers row for it has labsuccess. A lab
        ' with no rows gives 0 of 0 and stays incomplete.
        If noofstepscomlete <> 0 Then
            If intnoofsteps = noofstepscomlete Then
                bolchk = True
                ' This counter is the once-only guard that the callers test against 1.
                gintlabcomplete = gintlabcomplete + 1
            End If
        End If
        Return bolchk
    End Function
    ''' <summary>
    ''' Returns every slot to a hidden white 5 px state, shows the progress row at a fixed 65 px,
    ''' then rebuilds the slots from the database.
    ''' </summary>
    Private Sub enablecontrolsforlabcompleted()
        Dim i As Integer
        For i = 0 To UBound(txtincsteps) - 1
            txtincsteps(i).BackColor = Color.White
            txtincsteps(i).Width = 5
            txtincsteps(i).Height = 16
        Next
        For i = 0 To UBound(txtlabsteps) - 1
            txtlabsteps(i).Size = New Size(10, 20)
            txtlabsteps(i).Text = ""
            txtlabsteps(i).Visible = False
            txtincsteps(i).Visible = False
            lblincsteps(i).Visible = False
        Next
        proctoset_txtcontents()
        TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Absolute   'showing the lab progress steps and texzt boxes
        TableLayoutPanel1.RowStyles(5).Height = 65
        Panel2.BorderStyle = BorderStyle.FixedSingle
        lbllabsteps.Visible = True
        lblnote.Visible = True
        fetch_labsteps()
        ' This increment is what limits the resume branch in check_labattempted_completed to a
        ' single run.
        intlabattemptedcnt = intlabattemptedcnt + 1
    End Sub
    ''' <summary>
    ''' Lays out one slot per Lab_DemoAnswers row, left to right. The slot has a device label, a
    ''' "0/total" counter at y 9, and a bar at y 28 under the counter.
    ''' </summary>
    Private Sub fetch_labsteps()
        Dim cmdtmp, cmdtmp1 As OleDb.OleDbCommand
        Dim dr1 As OleDb.OleDbDataReader
        Dim j, i, inc1, inc2, diff As Integer
        Dim tmpdevname As String = ""
        Dim str_tmpdevlab As String
        Dim dr11 As OleDb.OleDbDataReader
        i = 0
        j = 0
        cmdtmp = New OleDb.OleDbCommand("select devname from Lab_DemoAnswers where labind=" & gintlabind, con)
        dr1 = cmdtmp.ExecuteReader
        While dr1.Read
            inc1 = 0
            tmpdevname = ""
            str_tmpdevlab = dr1(0).ToString
            inc2 = functoret_numberofsteps_foradevice(str_tmpdevlab)
            cmdtmp1 = New OleDb.OleDbCommand("select command from LabDemoConsole_Answers where devname=? and labind=" & gintlabind, con)
            cmdtmp1.Parameters.AddWithValue("@devname", str_tmpdevlab)
            dr11 = cmdtmp1.ExecuteReader
            ' Counts the device's expected commands by reading every row; the same total is stored
            ' in the counter's Tag for later "x/total" text.
            While dr11.Read
                inc1 = inc1 + 1   'displays the No.of steps of each devname
            End While
            dr11.Close()
            txtlabsteps(j).Text = "0/" & inc1
            lblincsteps(j).Visible = True
            lblincsteps(j).Text = str_tmpdevlab & ":"
            ' i and j always advance together, so the index in the "devname#index" tag is also the
            ' slot of the matching txtlabsteps and lblincsteps.
            txtincsteps(i).Tag = str_tmpdevlab & "#" & i   'each incsteps box tag is added witgh devname and incrt. no. as stated below
            txtlabsteps(j).Tag = inc1

            If i = 0 Then
                ' The first label sits 10 px right of lbllabsteps; for example, Left 10 and Width
                ' 60 put it at 80. Each later label sits 10 px past the previous counter.
                lblincsteps(i).Left = lbllabsteps.Left + lbllabsteps.Width + 10
                lblincsteps(i).Top = 9
                txtlabsteps(i).Top = 9
                txtlabsteps(i).Left = lblincsteps(i).Left + lblincsteps(i).Width + 2
                txtincsteps(i).Top = 28
                txtincsteps(i).Left = txtlabsteps(i).Left
            Else
                txtlabsteps(i).Top = 9
                lblincsteps(i).Top = 9
                lblincsteps(i).Left = txtlabsteps(i - 1).Left + txtlabsteps(i - 1).Width + 10
                txtlabsteps(i).Left = lblincsteps(i).Left + lblincsteps(i).Width + 2
                txtincsteps(i).Top = 28
                txtincsteps(i).Left = txtlabsteps(i).Left
            End If
            txtlabsteps(j).Visible = True
            txtincsteps(i).Visible = True
            j = j + 1
            i = i + 1
            diff = inc1
        End While
        dr1.Close()
    End Sub
    ''' <summary>
    ''' Returns how many expected commands the lab has for the given device; a Nothing name is bound
    ''' as an empty string.
    ''' </summary>
    Private Function functoret_numberofsteps_foradevice(ByVal strtmpdevname As String) As Integer
        Dim cmdtmp1 As OleDb.OleDbCommand
        Dim dr1 As OleDb.OleDbDataReader
        Dim inc1 As Integer
        cmdtmp1 = New OleDb.OleDbCommand("select command from LabDemoConsole_Answers where devname=? and labind=" & gintlabind, con)
        cmdtmp1.Parameters.AddWithValue("@devname", If(strtmpdevname, ""))
        dr1 = cmdtmp1.ExecuteReader
        While dr1.Read
            inc1 = inc1 + 1   'displays the No.of steps of each devname
        End While
        dr1.Close()
        Return inc1
    End Function
    ''' <summary>
    ''' True as soon as any device of the current lab has labsuccess set; the caller uses False to
    ''' decide that a full display reset is allowed.
    ''' </summary>
    Private Function checkfor_labsuccess() As Boolean
        Dim cmdtmp As OleDb.OleDbCommand
        Dim rdtmp As OleDb.OleDbDataReader
        Dim intlabsuccesscnt As Integer
        Dim blnhasrows As Boolean
        intlabsuccesscnt = 0
        cmdtmp = New OleDb.OleDbCommand("select labsuccess from Lab_DemoAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
        rdtmp = cmdtmp.ExecuteReader
        While rdtmp.Read
            blnhasrows = CBool(rdtmp(0))
            If blnhasrows Then
                intlabsuccesscnt = intlabsuccesscnt + 1
            End If
        End While
        rdtmp.Close()
        If intlabsuccesscnt > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only with no lab selected: rows 4 and 5 shrink to 0 percent, every slot is hidden, and the
    ''' typed buffer is dropped. The arrays may still be Nothing before any lab has been laid out.
    ''' </summary>
    Private Sub enabledisablecontrols()
        If gintlabind = 0 Then
            lbllabsteps.Visible = False
            lblnote.Visible = False
            TableLayoutPanel1.RowStyles(4).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles(4).Height = 0
            TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles(5).Height = 0
            strconsoleres1 = ""
            If Not txtincsteps Is Nothing Then
                Dim i As Integer
                For i = 0 To UBound(txtincsteps) - 1
                    txtincsteps(i).Visible = False
                Next
                For i = 0 To UBound(txtlabsteps) - 1
                    txtlabsteps(i).Visible = False
                Next
                For i = 0 To UBound(lblincsteps) - 1
                    lblincsteps(i).Visible = False
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scores the typed console lines for system_device only. Each expected row becomes one line
    ''' and is searched for among the typed lines.
    ''' </summary>
    Private Sub proctocheck_consolecommands()
        Dim cmdtmp, cmdtmp1 As OleDb.OleDbCommand
        Dim rdtmp As OleDb.OleDbDataReader
        Dim strdevname, strorgcmd, strcmdtyped, strconscmd As String
        Dim boolana As Boolean
        Dim rdcount, strconsoleresarr() As String
        Dim intcnt As Integer
        Dim int1, intstepcomplete As Integer
        int1 = 0
        intstepcomplete = 0
        cmdtmp = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind & " and devname=?", con)
        cmdtmp.Parameters.AddWithValue("@devname", If(system_device, ""))
        rdtmp = cmdtmp.ExecuteReader
        While rdtmp.Read
            boolana = False
            strdevname = rdtmp(1).ToString
            ' Column 1 holds the command itself, which is later passed on as the key for marking
            ' that command answered.
            strorgcmd = strdevname
            strconscmd = rdtmp(2).ToString
            strconscmd = "user@" & strconscmd
            strdevname = rdtmp(3).ToString
            ' The expected line is "user@" + column 2 + column 3 + column 1. For example, "R1",
            ' ">" and "show" would need a trimmed typed line equal to "user@R1>show", ignoring
            ' case.
            strcmdtyped = strconscmd & strdevname & strorgcmd
            strconsoleresarr = Split(strconsoleres1, vbCrLf)
            For intcnt = 0 To UBound(strconsoleresarr)
                rdcount = strconsoleresarr(intcnt)
                rdcount = Trim(rdcount)
                If UCase(strcmdtyped) = UCase(rdcount) Then
                    boolana = True
                    update_lab_consoleanswers_table(strorgcmd)
                    int1 = int1 + 1
                    Exit For
                End If
            Next
            ' intstepcomplete counts every expected row and int1 counts the matched ones; the
            ' device succeeds only when the two are equal.
            intstepcomplete = intstepcomplete + 1
        End While
        rdtmp.Close()
        ' boolana keeps the result of the last row, so a device with no expected rows never
        ' succeeds here.
        If boolana And intstepcomplete = int1 Then
            Dim blnlabstepcompleted As Boolean
            cmdtmp = New OleDb.OleDbCommand("select labsuccess from Lab_DemoAnswers where labind=" & gintlabind & " and devname=?", con)
            cmdtmp.Parameters.AddWithValue("@devname", If(system_device, ""))
            rdtmp = cmdtmp.ExecuteReader
            If rdtmp.HasRows Then
                rdtmp.Read()
                blnlabstepcompleted = rdtmp(0)
            End If
            rdtmp.Close()
            ' labsuccess is written only once per device, so gblnlabsuccess rises only on the
            ' transition and the bar is not extended again later.
            If Not blnlabstepcompleted Then
                gblnlabsuccess = True
                cmdtmp1 = New OleDb.OleDbCommand("update Lab_DemoAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
                cmdtmp1.Parameters.AddWithValue("@devname", If(system_device, ""))
                cmdtmp1.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marks one command of system_device as answered the first time it matches and updates that
    ''' device's counter and bar; a repeated match changes nothing.
    ''' </summary>
    Private Sub update_lab_consoleanswers_table(ByVal strcmdtyped As String)
        Dim cmdtmp As OleDb.OleDbCommand
        Dim rdtmp As OleDb.OleDbDataReader
        Dim strarr() As String
        Dim ind As Integer
        Dim i, tmplabstepsind1, intincstepsdevcomms As Integer
        Dim blnuseransbased As Boolean
        cmdtmp = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where command=? and labind=" & gintlabind & " and devname=?", con)
        ' Parameters are added in placeholder order, command then devname, because OleDb ignores
        ' the names.
        cmdtmp.Parameters.AddWithValue("@command", If(strcmdtyped, ""))
        cmdtmp.Parameters.AddWithValue("@devname", If(system_device, ""))
        rdtmp = cmdtmp.ExecuteReader
        rdtmp.Read()
        blnuseransbased = CBool(rdtmp(4))
        rdtmp.Close()
        If Not blnuseransbased Then
            cmdtmp = New OleDb.OleDbCommand("update LabDemoConsole_Answers set userans=yes where command=? and labind=" & gintlabind & " and devname=?", con)
            cmdtmp.Parameters.AddWithValue("@command", If(strcmdtyped, ""))
            cmdtmp.Parameters.AddWithValue("@devname", If(system_device, ""))
            cmdtmp.ExecuteNonQuery()
            For i = 0 To UBound(txtincsteps) - 1
                strarr = Split(txtincsteps(i).Tag, "#")
                If strarr(0) = system_device Then
                    ind = CInt(strarr(1))
                    intincstepsdevcomms = txtlabsteps(i).Tag
                    Exit For
                End If
            Next
            ' The counter shows the answered count re-read from the database, so the numerator
            ' stays correct however the commands were reached.
            tmplabstepsind1 = functoret_numberofsteps()
            txtlabsteps(ind).Text = tmplabstepsind1 & "/" & intincstepsdevcomms
            txtincsteps(ind).Width = txtincsteps(ind).Width + 3
            txtincsteps(ind).Height = 16
            txtincsteps(ind).BackColor = Color.LightGreen
        End If
    End Sub
    ''' <summary>
    ''' Counts the answered commands of system_device in the current lab.
    ''' </summary>
    Private Function functoret_numberofsteps() As Integer
        Dim cmdtmp As OleDb.OleDbCommand
        Dim rdtmp As OleDb.OleDbDataReader
        Dim intuseransbasedsteps As Integer
        cmdtmp = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where userans=yes and labind=" & gintlabind & " and devname=?", con)
        cmdtmp.Parameters.AddWithValue("@devname", If(system_device, ""))
        rdtmp = cmdtmp.ExecuteReader
        While rdtmp.Read
            intuseransbasedsteps = intuseransbasedsteps + 1
        End While
        rdtmp.Close()
        Return intuseransbasedsteps
    End Function
    Private Sub frmroutsim_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Window bounds are saved first, while the form still holds its final size and state.
        saveform_settingstoregistry()
        ' These module-wide values outlive the form, so they are cleared here and the next session
        ' starts with no lab, banner or prompt.
        cmd_banner = ""
        user_host = ""
        prompt = ""
        mode = ""
        cli_prompt = ""
        cmd_status = ""
        cmd_banner = ""
        user_device = ""
        system_device = ""
        telnet_session = False
        gblnopenexp = False
        mnulabmanual = False
        frm_load_labs = False
        from_exlabs = False
        save_labcompleted()
        ' Removes a working folder under the common application data directory, with everything in
        ' it.
        procto_deleteafile()
        gintlabcomplete = 0
        intlabattemptedcnt = 0
        gintlabind = 0
        gblnlabsuccess = False
        strconsoleres1 = ""
        gintprevlabind = 0
        gstrprevlabname = ""
        Dim cancel As Boolean = e.Cancel
        Dim reason As CloseReason = e.CloseReason

        ' Only a user-initiated close also closes the lab manual window.
        If reason = CloseReason.UserClosing Then
            'check for every opened form in the system
            Try
                ' Closing a form changes Application.OpenForms while it is being enumerated, which
                ' can throw; the empty Catch ends the sweep quietly.
                For Each frm In Application.OpenForms()
                    If frm.name = "frmlabs" Then
                        frm.close()
                        frm.dispose()
                    End If
                Next
            Catch ex As Exception
            End Try
            e.Cancel = cancel
            blnisfrunning = False
        End If
    End Sub
    Private Sub procto_deleteafile()
        Try
            Dim getdir As String
            Dim dirnewfilepath As String
            getdir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            dirnewfilepath = getdir & "\netsimwdesforjuniper"
            If System.IO.Directory.Exists(dirnewfilepath) Then
                ' The recursive delete removes the folder's files and subfolders; any failure is
                ' reported in a message box, not raised.
                System.IO.Directory.Delete(dirnewfilepath, True)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub saveform_settingstoregistry()
        ' A maximized window stores only Max = 2 and keeps the bounds saved earlier; a minimized
        ' window writes nothing.
        If WindowState = FormWindowState.Maximized Then
            ' SaveSetting stores these values under the current user's Visual Basic program
            ' settings in the registry.
            SaveSetting("Juniper", "frmroutsim", "Max", 2)
        ElseIf WindowState = FormWindowState.Normal Then
            SaveSetting("Juniper", "frmroutsim", "Left", Me.Left)
            SaveSetting("Juniper", "frmroutsim", "Top", Me.Top)
            SaveSetting("Juniper", "frmroutsim", "Width", Me.Width)
            SaveSetting("Juniper", "frmroutsim", "Height", Me.Height)
            SaveSetting("Juniper", "frmroutsim", "Max", 0)
        End If
    End Sub
End Class
