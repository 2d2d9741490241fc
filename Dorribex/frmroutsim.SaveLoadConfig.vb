' Saves and restores simulator configurations for frmroutsim, using jconfig_pmt.jcf in the
' application folder as the working copy of the current configuration. Saving copies that file to
' a user-chosen .jcf and writes a companion .tbl table file beside it. Loading copies a .jcf back
' into jconfig_pmt.jcf, jconfig_tmp.jcf and jconfig_tmp1.jcf, loads the matching .tbl and rebuilds
' device names and the console prompt. Exported files take a similar path but also fill
' jconfig_def.jcf and get their table path from fetch_tableentriesfrom_file. Smaller routines
' check for a PDF reader before the lab manual opens and restore console state after key handling.
#Region " Imports "

Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports DllManualSettings
Imports System.Net.NetworkInformation

#End Region

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region " Global Variable Definations "

#End Region

#Region "check for installation of adobe reader "

    ''' <summary>
    ''' Decides whether the lab manual can be opened by looking under HKLM\Software for the reader's
    ''' registry key; if the reader is not found, it offers to open the download page instead.
    ''' </summary>
    Private Sub checkforadobereader_toopenthemanual()
        Dim temp As Integer
        Dim strinstallpath As String
        Dim done As Boolean
        temp = 0

        strinstallpath = ""

        Dim keyAdobe As Microsoft.Win32.RegistryKey
        Dim keyAdobeAcroReader As Microsoft.Win32.RegistryKey
        Dim val() As String
        done = False
        ' OpenSubKey returns Nothing when a key is absent, so each level is tested before going
        ' deeper.
        keyAdobe = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Adobe")
        If Not keyAdobe Is Nothing Then
            keyAdobeAcroReader = keyAdobe.OpenSubKey("Acrobat Reader")
            If Not keyAdobeAcroReader Is Nothing Then


                ' Any subkey under the reader key counts as an installed version; with no subkeys
                ' the loop never runs and done stays False.
                val = keyAdobeAcroReader.GetSubKeyNames()

                For Each currentKey As String In val
                    ' strinstallpath ends up holding the last subkey name returned.
                    strinstallpath = currentKey
                    done = True

                Next
                keyAdobeAcroReader.Close()
                keyAdobe.Close()
            Else
                keyAdobe.Close()
                done = False
            End If
        Else
            done = False

        End If
        If done = True Then

            ' The flag is set before frmlabs is created and shown.
            mnulabmanual = True
            Dim manualacrobat As New frmlabs
            manualacrobat.Show()
        Else
            MsgBox("Acrobat Reader is not installed")

            If MsgBox("Do you want to install?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Shell returns the started process ID, which is kept in temp; the address is
                ' passed as an argument to explorer.exe.
                temp = Shell("explorer.exe http://get.adobe.com/reader/", AppWinStyle.NormalFocus)


            Else : End If
        End If
    End Sub

#End Region

#Region "Save Configuration "

    ''' <summary>
    ''' Saves the current configuration in two parts: the .jcf text and a .tbl file with the same
    ''' base name written by save_tables.
    ''' </summary>
    Private Sub cmdsaveconf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdsaveconf.Click

        Dim filedialog As New SaveFileDialog
        Dim filename, strfilename As String
        Dim pmtentry, tmpentry As Integer
        Dim varinputentry As String
        Dim inlen As Integer
        Dim varfname() As String
        Dim indstrfname, progress As Integer
        filename = ""

        '1
        progress = 10

        filedialog.Title = "Save Config As"
        filedialog.Filter = "jconfig(*.jcf)|*.jcf"
        filedialog.FilterIndex = 1

        ' Both the initial directory and the working file are relative to App_path().
        filedialog.InitialDirectory = App_path() & "\user_conf\"

        If filedialog.ShowDialog = DialogResult.OK Then
            filename = filedialog.FileName
        End If
        ' If the dialog is cancelled, filename stays empty and nothing is written.
        If filename <> "" Then

            '2
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ' The maximum is 70, but the bar only reaches 40 before it is hidden.
            ProgressBar1.Maximum = 70
            ProgressBar1.Value = progress
            progress = progress + 10

            ' FreeFile returns the next unused file number, so each file must be opened before
            ' FreeFile is called again; otherwise both calls would return the same number.
            pmtentry = FreeFile()
            FileOpen(pmtentry, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)

            tmpentry = FreeFile()
            ' OpenMode.Output truncates or creates the target, so an existing .jcf is overwritten
            ' line by line from jconfig_pmt.jcf.
            FileOpen(tmpentry, filename, OpenMode.Output)

            Do While Not EOF(pmtentry)
                varinputentry = LineInput(pmtentry)
                PrintLine(tmpentry, varinputentry)
            Loop
            FileClose(pmtentry)
            FileClose(tmpentry)

            '3
            ProgressBar1.Value = progress
            progress = progress + 10

            ' Derives the .tbl path by dropping the last extension, for example C:\d\my.conf.jcf
            ' gives dir C:\d\, parts my, conf, jcf, and base my.conf, so the result is
            ' C:\d\my.conf.tbl. For a name with no dot such as cfg, UBound is 0, the loop does not
            ' run, and the result is cfg.tbl.
            inlen = InStrRev(filename, "\")
            strfilename = Microsoft.VisualBasic.Left(filename, inlen)
            filename = Microsoft.VisualBasic.Right(filename, Len(filename) - inlen)

            varfname = Split(filename, ".")
            filename = varfname(0)

            For indstrfname = 1 To UBound(varfname) - 1
                filename = filename & "." & varfname(indstrfname)
            Next indstrfname

            '4
            ProgressBar1.Value = progress
            progress = progress + 10

            filename = filename & "."
            filename = strfilename & filename & "tbl"

            save_tables(filename)

            '5
            ProgressBar1.Value = progress
            progress = progress + 30

            MsgBox("Configuration saved successfully")
            txtconsole.Focus()
            ProgressBar1.Visible = False

        End If

    End Sub

#End Region

#Region "Load Configuration "

    ''' <summary>
    ''' A cancelled dialog passes an empty name, which load_configuration treats as a no-op apart
    ''' from focusing the console.
    ''' </summary>
    Private Sub cmdloadconfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdloadconfig.Click
        Dim filename As String = ""
        Dim fdlg As New OpenFileDialog

        fdlg.Filter = "jconfig(*.jcf)|*.jcf"
        fdlg.Title = "Load Configuration"
        fdlg.InitialDirectory = App_path() & "\user_conf"
        If (fdlg.ShowDialog = DialogResult.OK) Then
            filename = fdlg.FileName
        End If
        load_configuration(filename)
    End Sub

    ''' <summary>
    ''' Replaces the simulator state with a saved configuration: it checks the companion .tbl first,
    ''' resets lab state and layout, copies the file into the three working files, then loads tables
    ''' and devices.
    ''' </summary>
    Friend Sub load_configuration(ByVal filename As String)

        Dim str_file, strfsys, varnfname, varfname() As String
        Dim userfile, indstrfname, slashpos As Integer
        Dim systemdevice1, pmtentry, defaultentry As Integer
        Dim progress As Integer

        progress = 10

        If filename <> "" Then

            varnfname = functoret_filefor_tableentries(filename)

            ' The table file is checked before anything is changed, so a missing .tbl leaves the
            ' lab state and working files as they were.
            If (Not System.IO.File.Exists(varnfname)) Then
                MsgBox("Configuration cannot be loaded ,related file is not found")
                Exit Sub
            End If

            '1
            gintlabcomplete = 0
            gblnlabsuccess = False
            gintlabind = 0

            lbllabsteps.Visible = False
            lblnote.Visible = False

            For indstrfname = 0 To UBound(txtincsteps) - 1
                txtincsteps(indstrfname).Visible = False
            Next indstrfname

            For indstrfname = 0 To UBound(txtlabsteps) - 1
                txtlabsteps(indstrfname).Visible = False
            Next indstrfname

            ' Rows 4 and 5 are collapsed to 0 percent, then row 4 is switched to a fixed 14-pixel
            ' height; the last SizeType assignment is the one that takes effect.
            TableLayoutPanel1.RowStyles(4).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles(4).Height = 0
            TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles(5).Height = 0

            TableLayoutPanel1.RowStyles(4).SizeType = SizeType.Absolute
            TableLayoutPanel1.RowStyles(4).Height = 14
            Panel2.BorderStyle = BorderStyle.None

            '2

            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = progress
            progress = progress + 10
            userfile = FreeFile()
            ' The user file is copied verbatim into jconfig_pmt.jcf, jconfig_tmp.jcf and
            ' jconfig_tmp1.jcf; Output mode truncates each one, so their earlier contents are
            ' lost.
            FileOpen(userfile, filename, OpenMode.Input)

            systemdevice1 = FreeFile()
            FileOpen(systemdevice1, App_path() & "\jconfig_pmt.jcf", OpenMode.Output)

            pmtentry = FreeFile()
            FileOpen(pmtentry, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)

            defaultentry = FreeFile()
            FileOpen(defaultentry, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)

            '3
            ProgressBar1.Value = progress
            progress = progress + 10
            Do While Not EOF(userfile)
                str_file = LineInput(userfile)
                PrintLine(systemdevice1, str_file)
                PrintLine(pmtentry, str_file)
                PrintLine(defaultentry, str_file)
            Loop
            FileClose(userfile)
            FileClose(systemdevice1)
            FileClose(pmtentry)
            FileClose(defaultentry)

            '4
            ProgressBar1.Value = progress
            progress = progress + 10

            net_des = ""

            ' Rebuilds the same .tbl path that functoret_filefor_tableentries produced above.
            slashpos = InStrRev(filename, "\")
            strfsys = Microsoft.VisualBasic.Left(filename, slashpos)
            varnfname = Microsoft.VisualBasic.Right(filename, Len(filename) - slashpos)
            varfname = Split(varnfname, ".")
            varnfname = varfname(0)
            For indstrfname = 1 To UBound(varfname) - 1
                varnfname = varnfname & "." & varfname(indstrfname)
            Next indstrfname
            varnfname = varnfname & "."

            varnfname = strfsys & varnfname & "tbl"

            '5
            ProgressBar1.Value = progress
            progress = progress + 10
            load_tables1(varnfname)

            '6
            ProgressBar1.Value = progress
            progress = progress + 10
            ' Device names are fetched only after load_tables1 has loaded the tables from the .tbl
            ' file.
            Call fetch_devicenames()

            '7
            ProgressBar1.Value = progress
            progress = progress + 10
            ' Row 0 of column 0 in the map gives the system device and row 1 gives the user
            ' device; both are read again after fetch_deviceused_index, so the prompt uses the map
            ' as it stands after that call.
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(1, 0)
            fetch_deviceused_index()

            '8
            ProgressBar1.Value = progress
            progress = progress + 10
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(1, 0)
            ' For example, a user device R1 gives the prompt user@R1>; mode is reset to "om".
            user_host = "user" & "@" & user_device
            prompt = ">"
            cli_prompt = user_host & prompt
            mode = "om"

            cmd_banner = ""
            txtconsole.Clear()
            txtconsole.Text = "          " & "The router simulator is a software-based tool provided for learning purpose." & vbCrLf & _
            "                                  " & "Press " & Chr(34) & "Enter" & Chr(34) & " to start"
            ' Selecting all the text and replacing it with itself plus a new line and the prompt
            ' leaves the caret after the prompt, ready for input.
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(Me.txtconsole.Text)
            txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
            '9
            ProgressBar1.Value = progress
            progress = progress + 20
            MsgBox("Configuration loaded successfully to the simulator")
            ProgressBar1.Visible = False
        End If

        ' filename is passed ByVal, so clearing it affects only this local copy.
        filename = ""
        txtconsole.Focus()

    End Sub

#End Region

#Region "function to generate table entry file for the file to be loaded "

    ''' <summary>
    ''' Returns the .tbl path that belongs to a .jcf file by replacing only the text after the last
    ''' dot, keeping the directory and any inner dots, for example C:\x\a.b.jcf becomes
    ''' C:\x\a.b.tbl.
    ''' </summary>
    Private Function functoret_filefor_tableentries(ByVal strfilename As String) As String
        Dim intdirnfile, indstrfname As Integer
        Dim strdirname, varnfname, varfname() As String
        intdirnfile = InStrRev(strfilename, "\")

        strdirname = Microsoft.VisualBasic.Left(strfilename, intdirnfile)
        varnfname = Microsoft.VisualBasic.Right(strfilename, Len(strfilename) - intdirnfile)
        varfname = Split(varnfname, ".")
        varnfname = varfname(0)

        For indstrfname = 1 To UBound(varfname) - 1
            varnfname = varnfname & "." & varfname(indstrfname)
        Next indstrfname

        varnfname = varnfname & "."

        varnfname = strdirname & varnfname & "tbl"

        Return varnfname

    End Function
#End Region

#Region "Export file "


    Private Sub cmdexpfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdexpfile.Click
        load_exportedfile(fetch_exported_filename())
    End Sub

    ''' <summary>
    ''' Loads an exported file; unlike load_configuration, it does not check for a separate .tbl
    ''' file, and the table path comes from fetch_tableentriesfrom_file.
    ''' </summary>
    Friend Sub load_exportedfile(ByVal filename As String)

        Dim strttbl As String
        Dim progress As Integer
        strttbl = ""
        progress = 10

        If filename <> "" Then

            '1
            net_des = ""
            gintlabcomplete = 0
            gblnlabsuccess = False
            gintlabind = 0

            lbllabsteps.Visible = False
            lblnote.Visible = False

            Dim indstrfname As Integer
            For indstrfname = 0 To UBound(txtincsteps) - 1
                txtincsteps(indstrfname).Visible = False
            Next indstrfname

            For indstrfname = 0 To UBound(txtlabsteps) - 1
                txtlabsteps(indstrfname).Visible = False
            Next indstrfname

            TableLayoutPanel1.RowStyles(4).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles(4).Height = 0
            TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles(5).Height = 0

            TableLayoutPanel1.RowStyles(4).SizeType = SizeType.Absolute
            TableLayoutPanel1.RowStyles(4).Height = 14
            Panel2.BorderStyle = BorderStyle.None

            '2
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = progress
            progress = progress + 10

            ' The working files are rewritten first, so the later steps read the exported content.
            readfrom_exportedfile(filename)

            '3
            ProgressBar1.Value = progress
            progress = progress + 10

            fetch_netdgmpath_fromfile(filename)

            '4
            ProgressBar1.Value = progress
            progress = progress + 10

            strttbl = fetch_tableentriesfrom_file(filename)

            '5
            ProgressBar1.Value = progress
            progress = progress + 10
            ' The device steps that follow depend on load_tables1 having loaded these tables.
            load_tables1(strttbl)

            '6
            ProgressBar1.Value = progress
            progress = progress + 10
            fetch_devicenames()

            '7
            ProgressBar1.Value = progress
            progress = progress + 10
            fetch_deviceused_index()

            '8
            ProgressBar1.Value = progress
            progress = progress + 10

            ' The tables are changed after the devices are resolved: delete_tableentry runs first,
            ' then device and interface information is added to the stp, IPv6 and DHCP tables.
            delete_tableentry()

            '9
            ProgressBar1.Value = progress
            progress = progress + 10

            insert_deviceinfo_tostptable()
            add_interfaceinfo_ipv6table()
            add_interfaceinfo_dhcptable()

            '10
            ProgressBar1.Value = progress
            progress = progress + 10
            user_host = "user" & "@" & user_device
            prompt = ">"
            cli_prompt = user_host & prompt

            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(Me.txtconsole.Text)
            txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
            ' Marks that the current configuration came from an exported file.
            gblnopenexp = True

            '11
            ProgressBar1.Value = progress
            progress = progress + 10
            MsgBox("Exported file has been loaded successfully")
            txtconsole.Focus()
        End If
        ' The bar is hidden outside the If, so this also runs when the dialog was cancelled.
        ProgressBar1.Visible = False


    End Sub

#End Region

#Region "read details from exported file "

    ''' <summary>
    ''' Copies the exported file line by line into four working files in the application folder,
    ''' including jconfig_def.jcf, which load_configuration does not write.
    ''' </summary>
    Private Sub readfrom_exportedfile(ByVal strfname As String)

        Dim expfile, systemdevice1 As Integer

        Dim pmtentry, defaultentry, dgmentry As Integer
        Dim strinfile As String = ""


        expfile = FreeFile()
        FileOpen(expfile, strfname, OpenMode.Input)

        systemdevice1 = FreeFile()
        FileOpen(systemdevice1, App_path() & "\jconfig_pmt.jcf", OpenMode.Output)

        pmtentry = FreeFile()
        FileOpen(pmtentry, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)

        defaultentry = FreeFile()
        FileOpen(defaultentry, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)

        dgmentry = FreeFile()
        ' Each handle is taken from FreeFile only after the previous file is open, so all five
        ' numbers are distinct.
        FileOpen(dgmentry, App_path() & "\jconfig_def.jcf", OpenMode.Output)

        '2
        Do While Not EOF(expfile)
            strinfile = LineInput(expfile)
            PrintLine(systemdevice1, strinfile)
            PrintLine(pmtentry, strinfile)
            PrintLine(defaultentry, strinfile)
            PrintLine(dgmentry, strinfile)
        Loop
        FileClose(expfile)
        FileClose(systemdevice1)
        FileClose(pmtentry)
        FileClose(defaultentry)
        FileClose(dgmentry)

    End Sub
#End Region

#Region "Fetch the exported file name from (exp_conf) folder "

    ''' <summary>
    ''' Returns an empty string when the dialog is cancelled, which load_exportedfile treats as no
    ''' operation.
    ''' </summary>
    Private Function fetch_exported_filename() As String

        Dim expdlg As New OpenFileDialog
        Dim filename As String = ""

        '1
        expdlg.Title = "Load Exported (jcf) File"
        expdlg.Filter = "jconfig(*.jcf)|*.jcf"
        expdlg.InitialDirectory = App_path() & "\exp_conf\"


        If (expdlg.ShowDialog = DialogResult.OK) Then
            filename = expdlg.FileName
        End If

        Return filename

    End Function
#End Region

#Region " procfor_keyasciij3 "

    ''' <summary>
    ''' Restores the console to its idle state after a command has finished: buttons back on, the
    ''' ping display stopped, command state cleared and a fresh prompt written.
    ''' </summary>
    Private Sub procfor_keyascii3()

        'make them enable
        cmdsaveconf.Enabled = True
        cmdloadconfig.Enabled = True
        cmdnetwdgm.Enabled = True
        cmdlabmanual.Enabled = True

        'ping display timer disabled
        tmrPingDisplay.Enabled = False
        ping_res_display = False

        'make the cmd flags as blank for oprtation
        cmd_status = ""
        des_ip = ""


        'append prompt
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(Me.txtconsole.Text)
        txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
    End Sub
#End Region

#Region " procfor_keyascii8 "

    ''' <summary>
    ''' Keeps the prompt from being edited: it takes the console's current line from the RTF and
    ''' makes the console read-only once nothing beyond the prompt is left.
    ''' </summary>
    Private Sub procfor_keyascii8()
        Dim strarray() As String
        Dim temprest As String
        ' Splitting on the RTF paragraph marker \par needs at least one marker; with none, UBound
        ' - 1 is -1 and the index fails.
        strarray = Split(console_rtf(), "\par")
        If strarray(UBound(strarray)) <> "" Then
            temprest = strarray(UBound(strarray) - 1)
        Else
            temprest = strarray(UBound(strarray) - 1)
        End If

        ' For example, with prompt user@R1> (9 characters), a current line of 9 or fewer
        ' characters means only the prompt remains.
        If Len(temprest) <= Len(cli_prompt) Then
            txtconsole.ReadOnly = True
        End If

    End Sub
#End Region

End Class
