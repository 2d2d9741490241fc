Imports DllManualSettings
Imports System.IO
Imports JuniperGNCDemo.JuniperJweb
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Xml
Imports System.Security.Cryptography
Imports Microsoft.Win32

''' <summary>
''' Main window of the program: it launches the console simulator, the GUI simulator, the network
''' designer and the manual, and blocks each launch while another tool is marked open. It also runs
''' a rotating image banner, shows menu hover hints in a custom status bar, remembers the window
''' bounds, checks for updates, and backs up and restores lab progress together with the lab
''' configuration files.
''' </summary>
Public Class frmnetsimmain

    ''' <summary>
    ''' Shows the about form modally, so this window waits until it is closed.
    ''' </summary>
    Private Sub mnuabout_Click(sender As System.Object, e As System.EventArgs) Handles mnuabout.Click
        Dim frm1 As New Dorribex.frmabout
        frm1.ShowDialog()
    End Sub


    ''' <summary>
    ''' Me.Close raises FormClosing, which may cancel the close when another tool is still marked
    ''' open.
    ''' </summary>
    Private Sub mnuexit_Click(sender As System.Object, e As System.EventArgs) Handles mnuexit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the window bounds on every close attempt, then decides whether the program may end.
    ''' When the user closes the window and no tool is marked open, it closes any lab form, releases
    ''' the shared connection and exits. Otherwise it cancels the close.
    ''' </summary>
    Private Sub frmnetsimmain_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' blnvar only mirrors e.Cancel, and each branch below writes it back to e.Cancel.
        Dim blnvar As Boolean = e.Cancel
        ' Runs before the close decision, so the bounds are stored even when the close is later
        ' cancelled.
        saveform_settingstoregistry()
        'as the netsim lab can be opened via Jweb from and the reg key set
        'as number_questions is non zero so make it to run from the menu mode automatically,
        'to handle this bool from_exlabs is used which is set to false before closing.
        from_exlabs = False

        ' The marker file in the labs folder stands for an open GUI simulator.
        Dim blnjwebexists As Boolean = check_jwebfileexists()
        ' Only UserClosing is handled. For any other close reason the settings are saved and the
        ' form closes without these checks.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' All three signals must be clear: no designer flag, no running tool flag and no
                ' marker file. If any one is set, the close is refused.
                If gblnnetdes = False And blnisfrunning = False And blnjwebexists = False Then
                    Try
                        ' Uses late binding on frm.name and frm.close. Closing a form removes it
                        ' from OpenForms while the loop is still walking that collection. The
                        ' empty Catch absorbs any error this raises, so the exit continues.
                        For Each frm As Object In Application.OpenForms
                            If frm.name = "frmlabs" Then
                                frm.close()
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                    blnvar = False
                    e.Cancel = blnvar
                    ' con is the shared database connection. It is closed and disposed here
                    ' because Application.Exit follows directly.
                    con.Close()
                    con.Dispose()
                    MyBase.Dispose()
                    Application.Exit()
                Else
                    ' TopMost is set so the message box is not hidden behind other windows. It is
                    ' cleared again after the box is dismissed.
                    TopMost = True
                    MsgBox("Close any other open windows before closing the main window")
                    blnvar = True
                    e.Cancel = blnvar
                    TopMost = False
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Reads the first statusof_jweb value from tempjweb, then clears gblnnetdes and writes no to
    ''' the column. It needs con to be open already, because ExecuteReader does not open it.
    ''' </summary>
    Private Sub condto_checkforjweb()
        'this sub is to handle the error of when run from exlabs
        Dim cmdsel1 As New OleDbCommand("select statusof_jweb from tempjweb", con)
        Dim drr1 As OleDbDataReader = cmdsel1.ExecuteReader
        Dim blnrows As Boolean
        If drr1.HasRows Then
            drr1.Read()
            ' Only the first row is read, and its value is converted to Boolean. An empty table
            ' leaves blnrows False.
            blnrows = drr1(0)
        End If
        drr1.Close()

        ' Both branches end in the same state: gblnnetdes is False and every row holds no. The
        ' value read above only selects which branch runs.
        If blnrows = True Or gblnnetdes = True Then
            gblnnetdes = False
            blnrows = False
            ' The update has no WHERE clause, so it changes every row of tempjweb.
            cmdsel1 = New OleDbCommand("update tempjweb set statusof_jweb= no", con)
            cmdsel1.ExecuteNonQuery()
        Else

            blnrows = False
            gblnnetdes = False
            cmdsel1 = New OleDbCommand("update tempjweb set statusof_jweb= no", con)
            cmdsel1.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' The startup order matters. The stale marker is removed before any launch check can see it,
    ''' and the saved bounds are applied before the form is shown. The banner timer starts inside
    ''' procload_images, and the text timer starts last.
    ''' </summary>
    Private Sub frmnetsimmain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim blnret1 As New DllManualSettings.ClsSettings
        ' Calls ChangeSettings from the referenced settings library before any of this form's
        ' setup runs.
        blnret1.ChangeSettings()

        ' Removes a marker file left behind by an earlier run, so check_jwebfileexists starts out
        ' False.
        checkfor_netsimguifileexists()
        proctorestore_formsettings()
        CreateMyStatusBar()
        ' The bar stays hidden until a menu item is hovered.
        statusBar1.Visible = False
        ' Timer1 starts only if all four images load.
        procload_images()


        procload_text()
        ' These lines write entry 0 of each feature array directly. Timer2 then continues from
        ' index 1.
        lblmainfeatures1.Text = "---> Lab exercises - currently 100+ labs are included for both Console and GUI based."
        lblrecentupdates1.Text = "---> Saving and reloading half compleated labs."

        ' The next array index that Timer2_Tick will append.
        inttxtcnt = 1

        ' One new line is added every 6000 ms, which is 6 seconds.
        Timer2.Interval = 6000
        Timer2.Start()


    End Sub



    ''' <summary>
    ''' Deletes the marker file if it exists. File.Delete would also succeed if the file were
    ''' absent, and the File.Exists check keeps that case explicit.
    ''' </summary>
    Private Sub checkfor_netsimguifileexists()
        Dim strnetsimgui As String = App_path() & "\labs\junipernetsimgui.txt"
        If File.Exists(strnetsimgui) Then
            File.Delete(strnetsimgui)
        End If
    End Sub


    ''' <summary>
    ''' Five slots, indices 0 to 4. Both arrays are filled by procload_text and read by Timer2_Tick
    ''' with the same index.
    ''' </summary>
    Dim strmainfeatures(4) As String
    Dim strmainfeatures1(4) As String
    Dim inttxtcnt As Integer
    ''' <summary>
    ''' Fills the parallel images and imagenames lists that drive the banner slideshow, then starts
    ''' Timer1. Each file is read fully into a MemoryStream first, so the image is not tied to the
    ''' open file on disk.
    ''' </summary>
    Private Sub procload_images()
        Dim strdirectory As String
        strdirectory = App_path()

        Try

            images.Add(Image.FromStream(New MemoryStream(File.ReadAllBytes(strdirectory & "\juniperconsolesim.jpg"))))
            images.Add(Image.FromStream(New MemoryStream(File.ReadAllBytes(strdirectory & "\juniperguisim.jpg"))))
            images.Add(Image.FromStream(New MemoryStream(File.ReadAllBytes(strdirectory & "\junipernetdes.jpg"))))
            images.Add(Image.FromStream(New MemoryStream(File.ReadAllBytes(strdirectory & "\junipernetwessmanual.jpg"))))

            ' The names follow the same order as the images, because Timer1_Tick and the Btn
            ' handlers use one index for both lists.
            imagenames.Add("Network Simulator Console based")
            imagenames.Add("Network Simulator GUI based")
            imagenames.Add("Network Designer")
            imagenames.Add("Networking Essentials (Notes)")
            ' The banner advances every 3800 ms.
            Timer1.Interval = 3800
            Timer1.Start()

        Catch ex As Exception
            ' If any one file is missing, the images already added stay in the list but no names
            ' are added, and Timer1 is never started.
            MsgBox(ex.Message, 0 + 0, "Image missing error")
        End Try
    End Sub


    ''' <summary>
    ''' Fills the two text arrays that Timer2_Tick reveals one entry per tick.
    ''' </summary>
    Private Sub procload_text()


        strmainfeatures(0) = "Lab exercises - currently 100+ labs are included for both Console and GUI based."
        strmainfeatures(1) = "Configure J-series, SRX-series and M-series routers and EX-series switches"
        strmainfeatures(2) = "Network designer provides drag and drop feature for inserting devices and connectors."
        strmainfeatures(3) = "Connectors available are Serial,Ethernet,Sonet,T1,E1 and T3"
        ' Left empty on purpose: Timer2_Tick adds nothing to the main features label for an empty
        ' entry.
        strmainfeatures(4) = ""

        strmainfeatures1(0) = "Saving and reloading half compleated labs."
        strmainfeatures1(1) = "Reseting individual and all labs to default."
        strmainfeatures1(2) = "Marking not attempted , not compleated and compleated labs in different color for easy identification."
        strmainfeatures1(3) = "Bookmarking individual labs."
        strmainfeatures1(4) = "Bookmaring all labs under selected section."
    End Sub
    ''' <summary>
    ''' The status bar is built in code, not in the designer. It is shown by the hover handlers and
    ''' hidden on mouse move, mouse down and top-level menu hover.
    ''' </summary>
    Private statusBar1 As New StatusBar()
    Private panel1 As New StatusBarPanel()
    Private panel2 As New StatusBarPanel()

    ''' <summary>
    ''' Builds the status bar around panel1, whose text the hover handlers replace. The panel is
    ''' owner-drawn, so DrawCustomStatusBarPanel paints it.
    ''' </summary>
    Private Sub CreateMyStatusBar()
        panel1.BorderStyle = StatusBarPanelBorderStyle.Sunken
        panel1.Text = "Ready..."
        panel1.AutoSize = StatusBarPanelAutoSize.Spring

        panel2.BorderStyle = StatusBarPanelBorderStyle.Raised
        panel2.ToolTipText = "Started: " & DateTime.Now.ToShortTimeString()
        panel2.Text = DateTime.Today.ToLongDateString()
        panel2.AutoSize = StatusBarPanelAutoSize.Contents

        statusBar1.ShowPanels = True
        ' Only panel1 is added to the bar, so Panels(0) below is panel1.
        statusBar1.Panels.Add(panel1)

        ' Specify that user-drawn panels will be in this StatusBar.
        statusBar1.Panels(0).Style = StatusBarPanelStyle.OwnerDraw
        ' DrawCustomStatusBarPanel also uses this font when it draws the text.
        statusBar1.Font = New Font("Microsoft Sans Serif", 10.0, FontStyle.Regular)



        ' Adding the DrawItem event handler below.
        AddHandler statusBar1.DrawItem, AddressOf DrawCustomStatusBarPanel


        ' A StatusBar docks to the bottom of the form by default once it is added to Controls.
        Me.Controls.Add(statusBar1)
    End Sub

    ''' <summary>
    ''' Paints the owner-drawn panel: a pink fill over its bounds, then the panel text, centred
    ''' vertically and aligned to the left. Setting panel1.Text from a hover handler causes a
    ''' repaint through this handler.
    ''' </summary>
    Private Sub DrawCustomStatusBarPanel(sender As Object, e As System.Windows.Forms.StatusBarDrawItemEventArgs)


        e.Graphics.FillRectangle(Brushes.Pink, e.Bounds)


        Dim sf As New StringFormat()
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Near

        ' The panel bounds are converted to a RectangleF so the StringFormat can align the text
        ' inside them.
        e.Graphics.DrawString(e.Panel.Text, statusBar1.Font, Brushes.Black, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height), sf)

    End Sub


    ''' <summary>
    ''' Reads the bounds saved by saveform_settingstoregistry from the application's section of the
    ''' per-user VB settings store. GetSetting returns strings, and an empty string means the value
    ''' is absent.
    ''' </summary>
    Private Sub proctorestore_formsettings()
        Dim reg_left As String = GetSetting("Juniper", "frmnetsimmain", "Left", "")
        Dim reg_top As String = GetSetting("Juniper", "frmnetsimmain", "Top", "")
        Dim reg_width As String = GetSetting("Juniper", "frmnetsimmain", "Width", "")
        Dim reg_height As String = GetSetting("Juniper", "frmnetsimmain", "Height", "")
        Dim reg_max As String = GetSetting("Juniper", "frmnetsimmain", "Max", "")
        ' No saved Max value means the form was never saved, so the designer's default position is
        ' kept.
        If reg_max = "" Then Exit Sub
        'maximised
        If reg_max = 2 Then
            WindowState = FormWindowState.Maximized
        ElseIf reg_max = 1 Then
            Exit Sub
        ElseIf reg_left = "" And reg_top = "" And reg_width = "" And reg_height = "" Then
            Exit Sub
        Else
            ' Manual is required, because otherwise the form's StartPosition would move the window
            ' when it is shown and override Left and Top.
            StartPosition = FormStartPosition.Manual
            WindowState = FormWindowState.Normal
            ' Each string is converted implicitly. For example, Left "120", Top "80", Width "900"
            ' and Height "650" place the window at (120, 80) with a size of 900 by 650.
            Left = reg_left : Top = reg_top : Width = reg_width : Height = reg_height
        End If
    End Sub
    ''' <summary>
    ''' Writes Max 2 when the window is maximised and keeps the previous normal bounds. In the
    ''' normal state it writes all four bounds and Max 0. A minimised window writes nothing, so the
    ''' earlier values stay.
    ''' </summary>
    Private Sub saveform_settingstoregistry()
        If WindowState = FormWindowState.Maximized Then
            SaveSetting("Juniper", "frmnetsimmain", "Max", 2)
        ElseIf WindowState = FormWindowState.Normal Then
            SaveSetting("Juniper", "frmnetsimmain", "Left", Left)
            SaveSetting("Juniper", "frmnetsimmain", "Top", Top)
            SaveSetting("Juniper", "frmnetsimmain", "Width", Width)
            SaveSetting("Juniper", "frmnetsimmain", "Height", Height)
            'setting the max value to zero
            SaveSetting("Juniper", "frmnetsimmain", "Max", 0)
        End If
    End Sub
    ''' <summary>
    ''' Opens the contents of the help file that sits in the application directory.
    ''' </summary>
    Private Sub mnucont_Click(sender As System.Object, e As System.EventArgs) Handles mnucont.Click
        Dim strhelpfile As String = My.Application.Info.DirectoryPath & "\certsimhelp1.chm"
        Help.ShowHelp(Me.ParentForm, strhelpfile, HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnudiscl_Click(sender As System.Object, e As System.EventArgs) Handles mnudiscl.Click
        Dim strhelpfile As String = My.Application.Info.DirectoryPath & "\certsimhelp1.chm"
        ' Opens the disclaimer topic from the same help file.
        Help.ShowHelp(Me.ParentForm, strhelpfile, HelpNavigator.Topic, "disclaimer.htm")
    End Sub

    Private Sub mnureg_Click(sender As System.Object, e As System.EventArgs) Handles mnureg.Click
        Dim strhelpfile As String = My.Application.Info.DirectoryPath & "\certsimhelp1.chm"
        ' Opens the register topic from the same help file.
        Help.ShowHelp(Me.ParentForm, strhelpfile, HelpNavigator.Topic, "register.htm")
    End Sub


    ''' <summary>
    ''' The checks run in order: the GUI marker first, then the designer flag, then the running tool
    ''' flag. Only the first blocking condition is reported.
    ''' </summary>
    Private Sub mnunetess_Click(sender As System.Object, e As System.EventArgs) Handles mnunetess.Click
        'this sub opens the manual
        Dim blnjwebexists As Boolean = check_jwebfileexists()

        If blnjwebexists Then
            MsgBox("Juniper GNC is opened , close it to open the manual")
        ElseIf gblnnetdes = True Then
            MsgBox("Network designer is opened , Close it to run manual")
        ElseIf blnisfrunning = True Then
            MsgBox("Already opened or close any other open windows to run the manual")
        Else
            ' The netess request opens frmnetworkess once a PDF reader is found.
            checkforadobereader_toopenthemanual("netess")
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other launchers, this one tests the statusof_jweb column in tempjweb instead of
    ''' the marker file. It needs con to be open.
    ''' </summary>
    Private Sub mnulabex_Click(sender As System.Object, e As System.EventArgs)
        'this sub opens the  lab manual
        Dim cmdsel1 As New OleDbCommand("select statusof_jweb from tempjweb", con)
        Dim drr1 As OleDbDataReader = cmdsel1.ExecuteReader
        Dim blnrows As Boolean
        If drr1.HasRows Then
            drr1.Read()
            ' Reads only the first row, converted to Boolean. An empty table counts as not open.
            blnrows = drr1(0)
        End If
        drr1.Close()

        If blnrows = True Then
            MsgBox("Juniper GNC is opened , close it to open the manual")
        Else
            checkforadobereader_toopenthemanual("labex")
        End If
    End Sub
    ''' <summary>
    ''' Decision table, with d for gblnnetdes and m for the marker. d False and m True blocks for
    ''' the GUI simulator. d True and m False reports the designer as already open. d False, m False
    ''' and blnisfrunning True blocks. Any other mix opens the designer, including d True with m
    ''' True, and all three False.
    ''' </summary>
    Private Sub mnunetdes_Click(sender As System.Object, e As System.EventArgs) Handles mnunetdes.Click
        Dim blnrows As Boolean = check_jwebfileexists()

        If gblnnetdes = False And blnrows = True Then
            MsgBox("Juniper GNC is opened, close it to run network designer")
        ElseIf gblnnetdes = True And blnrows = False Then
            MsgBox("Network designer is already opened")
        ElseIf gblnnetdes = False And blnrows = False And blnisfrunning = True Then
            MsgBox("Close any other open windows to run network designer")
        Else

            Dim frm1 As New Dorribex.frmnetdes
            frm1.Show()
            ' Set after Show, so later launchers see the designer as open.
            gblnnetdes = True

        End If
    End Sub


    ''' <summary>
    ''' Looks for a PDF reader install path in two HKLM software subkeys, one here and one in
    ''' checkforadobereader. If neither is found, it offers a download. Otherwise it opens the tool
    ''' named by strfname. Only netess, labexconsole and labexgui open anything; any other value
    ''' does nothing.
    ''' </summary>
    Private Sub checkforadobereader_toopenthemanual(ByVal strfname As String)
        Dim reg_file As RegistryKey
        Dim reg_file1 As RegistryKey
        Dim reg_file3 As RegistryKey

        Dim i As Integer = 0
        Dim strJavaVersion As String = ""
        Dim blnjinstalled As Boolean = False
        Dim blnfilepresent As Boolean

        ' Walks HKLM\Software and then the vendor subkey. A missing vendor key leaves
        ' blnjinstalled False.
        reg_file3 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Adobe")


        If reg_file3 IsNot Nothing Then


            reg_file1 = reg_file3.OpenSubKey("Acrobat Reader")
            If reg_file1 IsNot Nothing Then
                ' Each subkey name is an installed version. A version counts when it has an
                ' InstallPath subkey.
                Dim myArray As String() = reg_file1.GetSubKeyNames()


                For Each k As String In myArray
                    strJavaVersion = k
                    reg_file = reg_file1.OpenSubKey(k & "\InstallPath", False)
                    If reg_file IsNot Nothing Then
                        Dim dir As String = reg_file.GetValue("")
                        ' One matching version is enough. The loop still visits every version and
                        ' closes each key it opened.
                        blnjinstalled = True
                        reg_file.Close()
                    End If
                Next

                reg_file1.Close()
                reg_file3.Close()

            Else
                reg_file3.Close()
                blnjinstalled = False
            End If

        Else
            blnjinstalled = False
        End If



        ' The three branches below match the ones in the fallback path further down. A change to
        ' one set should be made to both.
        If blnjinstalled = True Then
            'just try to open the file
            If strfname = "netess" Then
                Dim frmnetess As New frmnetworkess

                frmnetess.Show()
                ' blnisfrunning makes the other launchers refuse to open another tool while it is
                ' True.
                blnisfrunning = True
            ElseIf strfname = "labexconsole" Then
                Dim frmconsoleex As New frmroutsim
                frmconsoleex.Show()
                blnisfrunning = True

            ElseIf strfname = "labexgui" Then
                ' The marker is created before the GUI simulator starts, so check_jwebfileexists
                ' reports it as open for the rest of the session.
                create_netsimguifile()

                ' The wait cursor covers the whole callingmainform call and is reset only after
                ' that call returns.
                Me.Cursor = Cursors.WaitCursor
                Dim objjsim As New clsjuniperjweb

                ' Passes both database folder paths to the GUI simulator object before
                ' callingmainform, which needs them set.
                objjsim.getdatabase_path = App_path()
                objjsim.getdatabase_path1 = app_path1()
                objjsim.callingmainform()
                Me.Cursor = Cursors.Default

            End If
        Else

            ' The first key held no install path, so the second product key is tried before the
            ' user is told no reader is installed.
            If checkforadobereader() = False Then
                MsgBox("Acrobat Reader is not installed", 0 + 0, Nothing)
                If MsgBox("Do you want to install?", vbYesNo) = vbYes Then

                    ' Opens the vendor's reader download page through explorer. Shell returns the
                    ' process id, which is stored in i.
                    i = Shell("explorer.exe http://get.adobe.com/reader/", vbNormalFocus, False, -1)
                Else
                End If

            Else
                ' Same dispatch as above, used when only the second product key holds an install
                ' path.
                If strfname = "netess" Then
                    Dim frmnetess As New frmnetworkess

                    frmnetess.Show()
                    blnisfrunning = True
                ElseIf strfname = "labexconsole" Then
                    Dim frmconsoleex As New frmroutsim
                    frmconsoleex.Show()
                    blnisfrunning = True

                ElseIf strfname = "labexgui" Then
                    create_netsimguifile()

                    Me.Cursor = Cursors.WaitCursor
                    Dim objjsim As New clsjuniperjweb

                    objjsim.getdatabase_path = App_path()
                    objjsim.getdatabase_path1 = app_path1()

                    objjsim.callingmainform()

                    Me.Cursor = Cursors.Default

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when any version subkey under the second product key of the vendor's HKLM key
    ''' has an InstallPath subkey. A missing vendor key or product key gives False.
    ''' </summary>
    Private Function checkforadobereader() As Boolean
        Dim reg_file As RegistryKey
        Dim reg_file1 As RegistryKey
        Dim reg_file3 As RegistryKey

        Dim i As Integer = 0
        Dim strJavaVersion As String = ""
        Dim blnjinstalled As Boolean = False
        Dim blnfilepresent As Boolean
        ' Sets the default return value up front, so every path that does not find an install
        ' returns False.
        checkforadobereader = False
        reg_file3 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Adobe")


        If reg_file3 IsNot Nothing Then


            reg_file1 = reg_file3.OpenSubKey("Adobe Acrobat")
            If reg_file1 IsNot Nothing Then
                Dim myArray As String() = reg_file1.GetSubKeyNames()


                For Each k As String In myArray
                    strJavaVersion = k
                    ' Opens each version's InstallPath read-only. A version without that subkey is
                    ' skipped.
                    reg_file = reg_file1.OpenSubKey(k & "\InstallPath", False)
                    If reg_file IsNot Nothing Then
                        Dim dir As String = reg_file.GetValue("")
                        blnjinstalled = True
                        reg_file.Close()
                    End If
                Next

                reg_file1.Close()
                reg_file3.Close()

            Else
                blnjinstalled = False
            End If

        Else
            blnjinstalled = False
        End If
        If blnjinstalled = True Then

            checkforadobereader = True
        Else

            checkforadobereader = False
        End If

    End Function
    ''' <summary>
    ''' The checks run in order: the designer flag with no marker, then the marker with no designer,
    ''' then blnisfrunning. If none applies, the console simulator opens through the reader check.
    ''' </summary>
    Private Sub mnunetsim_Click(sender As System.Object, e As System.EventArgs) Handles mnunetsim.Click
        Dim blnjwebexists As Boolean = check_jwebfileexists()

        If blnjwebexists = False And gblnnetdes = True Then
            MsgBox("Network designer is opened")
        ElseIf gblnnetdes = False And blnjwebexists = True Then
            MsgBox("Juniper GNC is opened")
        ElseIf blnisfrunning = True Then
            MsgBox("Close any other open windows to run the simulator or Already opened")
        Else

            checkforadobereader_toopenthemanual("labexconsole")
        End If
    End Sub

    ''' <summary>
    ''' Returns whether the GUI marker file exists in the labs folder. The launch checks,
    ''' FormClosing and mnunetess all use this as the test for whether the GUI simulator is open.
    ''' </summary>
    Private Function check_jwebfileexists() As Boolean
        Dim strnetsimgui As String = App_path() & "\labs\junipernetsimgui.txt"
        If File.Exists(strnetsimgui) Then
            check_jwebfileexists = True
        Else
            check_jwebfileexists = False
        End If
    End Function

    ''' <summary>
    ''' Each hover handler below shows the status bar and puts a one-line hint in panel1. The
    ''' owner-draw handler repaints it.
    ''' </summary>
    Private Sub mnunetsim_MouseHover(sender As Object, e As System.EventArgs) Handles mnunetsim.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens a Network Simulator window, which may consist of a network of routers and switches. Several labs are also available."
    End Sub

    Private Sub mnuexit_MouseHover(sender As Object, e As System.EventArgs) Handles mnuexit.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Exits the application"
    End Sub

    Private Sub mnunetdes_MouseHover(sender As Object, e As System.EventArgs) Handles mnunetdes.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens Network Designer window wherein you can design your own network consisting of routers,switches, and workstations."
    End Sub

    Private Sub mnunetess_MouseHover(sender As Object, e As System.EventArgs) Handles mnunetess.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens networking essentials manual. It consists of important information useful for beginners."
    End Sub

    Private Sub mnulabex_MouseHover(sender As Object, e As System.EventArgs)
        statusBar1.Visible = True
        panel1.Text = "Opens Lab Manual. You will find several pre-defined labs for hands-on practice."
    End Sub

    Private Sub mnucont_MouseHover(sender As Object, e As System.EventArgs) Handles mnucont.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Contents"
    End Sub

    Private Sub mnudiscl_MouseHover(sender As Object, e As System.EventArgs) Handles mnudiscl.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Disclaimer"
    End Sub

    Private Sub mnureg_MouseHover(sender As Object, e As System.EventArgs) Handles mnureg.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Register"
    End Sub
    Private Sub mnuabout_MouseHover(sender As Object, e As System.EventArgs) Handles mnuabout.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Displays the about window"
    End Sub

    ''' <summary>
    ''' Any mouse activity over the form itself hides the hint bar again.
    ''' </summary>
    Private Sub frmnetsimmain_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        statusBar1.Visible = False
    End Sub

    Private Sub frmnetsimmain_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        statusBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Hovering a top-level menu hides the bar, so a hint from a previous item does not stay on
    ''' screen.
    ''' </summary>
    Private Sub mnuhelp_MouseHover(sender As Object, e As System.EventArgs) Handles mnuhelp.MouseHover
        statusBar1.Visible = False
    End Sub

    Private Sub mnusim_MouseHover(sender As Object, e As System.EventArgs) Handles mnusim.MouseHover
        statusBar1.Visible = False
    End Sub

    Private Sub mnunetdesmain_MouseHover(sender As Object, e As System.EventArgs) Handles mnunetdesmain.MouseHover
        statusBar1.Visible = False
    End Sub

    Private Sub mnumanuals_MouseHover(sender As Object, e As System.EventArgs) Handles mnumanuals.MouseHover
        statusBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Blocks only when exactly one of the three flags is set. Any other mix, such as the designer
    ''' flag together with the marker, clears gblnnetdes and goes on to the launch.
    ''' </summary>
    Private Sub mnunetsimgui_Click(sender As System.Object, e As System.EventArgs) Handles mnunetsimgui.Click
        Dim blnjwebexists As Boolean = check_jwebfileexists()

        If gblnnetdes = True And blnjwebexists = False And blnisfrunning = False Then
            MsgBox("Network designer is opened ,close it to run Juniper JWEB")
        ElseIf gblnnetdes = False And blnjwebexists = True And blnisfrunning = False Then
            MsgBox("Juniper GNC is already opened")
        ElseIf gblnnetdes = False And blnjwebexists = False And blnisfrunning = True Then
            MsgBox("Close any other open windows to run the simulator or Already opened")
        Else

            ' The designer flag is cleared before the launch. blnjwebexists is a local variable,
            ' so setting it has no effect outside this handler.
            gblnnetdes = False
            blnjwebexists = True
            checkforadobereader_toopenthemanual("labexgui")
        End If


    End Sub
    ''' <summary>
    ''' Creates the empty marker file if it is missing and leaves an existing one untouched.
    ''' </summary>
    Private Sub create_netsimguifile()
        Dim strnetsimgui As String = App_path() & "\labs\junipernetsimgui.txt"
        Dim fsfile As System.IO.FileStream = Nothing
        If Not File.Exists(strnetsimgui) Then
            fsfile = System.IO.File.Create(strnetsimgui)

        End If
        ' File.Create returns an open stream. Closing it releases the file, so a later File.Delete
        ' of the marker can succeed.
        If fsfile IsNot Nothing Then fsfile.Close()

    End Sub
    Private Sub mnunetsimgui_MouseHover(sender As Object, e As System.EventArgs) Handles mnunetsimgui.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Opens a Juniper Simulator with GUI, which may consist of a network of routers and switches. Several labs are also available."
    End Sub

    Private Sub butexit_Click(sender As System.Object, e As System.EventArgs) Handles butexit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same checks and order as the manual menu item.
    ''' </summary>
    Private Sub butnetworkess_Click(sender As System.Object, e As System.EventArgs) Handles butnetworkess.Click
        'this sub opens the manual
        Dim blnjwebexists As Boolean = check_jwebfileexists()

        If blnjwebexists Then
            MsgBox("Juniper GNC is opened , close it to open the manual")
        ElseIf gblnnetdes = True Then
            MsgBox("Network designer is opened , Close it to run the manual")
        ElseIf blnisfrunning = True Then
            MsgBox("Already opened or close any other open windows to run the manual")
        Else
            checkforadobereader_toopenthemanual("netess")
        End If
    End Sub

    ''' <summary>
    ''' The first two checks also require blnisfrunning to be False, unlike mnunetdes_Click. For
    ''' example, d False, m True and blnisfrunning True matches none of the three and opens the
    ''' designer.
    ''' </summary>
    Private Sub butnetworkdes_Click(sender As System.Object, e As System.EventArgs) Handles butnetworkdes.Click
        Dim blnjwebexists As Boolean = check_jwebfileexists()

        If gblnnetdes = False And blnjwebexists = True And blnisfrunning = False Then
            MsgBox("Juniper GNC is opened, close it to run network designer")
        ElseIf gblnnetdes = True And blnjwebexists = False And blnisfrunning = False Then
            MsgBox("Network designer is already opened")
        ElseIf gblnnetdes = False And blnjwebexists = False And blnisfrunning = True Then
            MsgBox("Close any other open windows to run network designer")
        Else

            Dim frm1 As New Dorribex.frmnetdes
            frm1.Show()
            gblnnetdes = True

        End If
    End Sub

    ''' <summary>
    ''' Same checks and order as mnunetsim_Click.
    ''' </summary>
    Private Sub butopennetsimconsole_Click(sender As System.Object, e As System.EventArgs) Handles butopennetsimconsole.Click
        Dim blnjwebexists As Boolean = check_jwebfileexists()

        If blnjwebexists = False And gblnnetdes = True Then
            MsgBox("Network designer is opened")
        ElseIf gblnnetdes = False And blnjwebexists = True Then
            MsgBox("Juniper GNC is opened")
        ElseIf blnisfrunning = True Then
            MsgBox("Close any other open windows to run the simulator or Already opened")
        Else

            checkforadobereader_toopenthemanual("labexconsole")
        End If
    End Sub

    ''' <summary>
    ''' Same checks as mnunetsimgui_Click.
    ''' </summary>
    Private Sub butopennetsimgui_Click(sender As System.Object, e As System.EventArgs) Handles butopennetsimgui.Click
        Dim blnjwebexists As Boolean = check_jwebfileexists()

        If gblnnetdes = True And blnjwebexists = False And blnisfrunning = False Then
            MsgBox("Network designer is opened ,close it to run Juniper JWEB")
        ElseIf gblnnetdes = False And blnjwebexists = True And blnisfrunning = False Then
            MsgBox("Juniper GNC is already opened")
        ElseIf gblnnetdes = False And blnjwebexists = False And blnisfrunning = True Then
            MsgBox("Close any other open windows to run the simulator or Already opened")
        Else

            gblnnetdes = False
            blnjwebexists = True
            checkforadobereader_toopenthemanual("labexgui")
        End If
    End Sub

    ''' <summary>
    ''' Appends one entry from each array per tick, for index 1 through 4, then disables itself once
    ''' inttxtcnt reaches 5. Index 4 of strmainfeatures is empty, so the fourth tick adds a line to
    ''' the recent updates label only. The timer stops on the fifth tick, about 30 seconds after
    ''' load.
    ''' </summary>
    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs) Handles Timer2.Tick
        If inttxtcnt < 5 Then
            If strmainfeatures(inttxtcnt) = "" Then
                ' Assigning the text to itself leaves the label unchanged for an empty entry.
                lblmainfeatures1.Text = lblmainfeatures1.Text
            Else
                lblmainfeatures1.Text = lblmainfeatures1.Text & vbNewLine & "---> " & strmainfeatures(inttxtcnt)
            End If
            lblrecentupdates1.Text = lblrecentupdates1.Text & vbNewLine & "---> " & strmainfeatures1(inttxtcnt)
            inttxtcnt = inttxtcnt + 1
        Else
            Timer2.Enabled = False
        End If
    End Sub

    Dim images As New List(Of Image)         'find the supported file in a folder and add it to list
    Dim imagenames As New List(Of String)    'find the files names in the folder and add it to list
    ''' <summary>
    ''' The index of the image the next Timer1 tick will show. It moves from 0 up to images.Count
    ''' and then wraps to 0.
    ''' </summary>
    Dim intind As Integer
    ''' <summary>
    ''' Shows images(intind) and its name, highlights the matching button, then advances the index.
    ''' With four images the ticks show 0, 1, 2, 3, 0 and so on. An empty list does nothing.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        If images.Count > 0 Then
            ' Wraps before indexing, so intind is never used past the end of the list.
            If intind >= images.Count Then
                intind = 0
            End If


            PictureBox2.Image = images(intind)
            lbltemptext.Text = imagenames(intind)

            ' Called before the increment, so the highlighted button matches the image just shown.
            checkfor_buttoncolor()
            intind += 1

        End If
    End Sub
    ''' <summary>
    ''' Colours the button for index intind green and the others white. Only indexes 0 to 3 are
    ''' handled, so any other value leaves the colours unchanged.
    ''' </summary>
    Private Sub checkfor_buttoncolor()
        If intind = 0 Then
            Btn1.BackColor = Color.Green
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White


        ElseIf intind = 1 Then
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.Green
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
        ElseIf intind = 2 Then
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.Green
            Btn4.BackColor = Color.White
        ElseIf intind = 3 Then
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.Green
        End If

    End Sub

    ''' <summary>
    ''' Toggles the slideshow. When it is running, it stops the timer and pins image 0. When it is
    ''' stopped, it restarts the timer and recolours the buttons from intind, which already points
    ''' to the next image. It needs images and imagenames to hold index 0.
    ''' </summary>
    Private Sub Btn1_Click(sender As Object, e As System.EventArgs) Handles Btn1.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            ' Indexing throws if procload_images failed before this image was loaded.
            PictureBox2.Image = images(0)
            lbltemptext.Text = imagenames(0)
            Btn1.BackColor = Color.Green
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White

        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn1.BackColor = Color.White
            ' intind has already moved past the pinned image. For example, after image 3 is shown
            ' it is 4, which checkfor_buttoncolor does not handle.
            checkfor_buttoncolor()
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as Btn1_Click, for image 1.
    ''' </summary>
    Private Sub Btn2_Click(sender As System.Object, e As System.EventArgs) Handles Btn2.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(1)
            lbltemptext.Text = imagenames(1)
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.Green
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.White
        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn2.BackColor = Color.White
            checkfor_buttoncolor()
        End If

    End Sub

    ''' <summary>
    ''' Same toggle as Btn1_Click, for image 2.
    ''' </summary>
    Private Sub Btn3_Click(sender As System.Object, e As System.EventArgs) Handles Btn3.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(2)
            lbltemptext.Text = imagenames(2)
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.Green
            Btn4.BackColor = Color.White

        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn3.BackColor = Color.White
            checkfor_buttoncolor()
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as Btn1_Click, for image 3.
    ''' </summary>
    Private Sub Btn4_Click(sender As System.Object, e As System.EventArgs) Handles Btn4.Click
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            PictureBox2.Image = images(3)
            lbltemptext.Text = imagenames(3)
            Btn1.BackColor = Color.White
            Btn2.BackColor = Color.White
            Btn3.BackColor = Color.White
            Btn4.BackColor = Color.Green
        ElseIf Timer1.Enabled = False Then
            Timer1.Enabled = True
            Btn4.BackColor = Color.White
            checkfor_buttoncolor()
        End If
    End Sub

    Private Sub buthelp_Click(sender As System.Object, e As System.EventArgs) Handles buthelp.Click
        ' Places the popup 150 pixels to the right of the help button's left edge and 10 pixels
        ' down. The point is given in the button's own coordinates.
        Dim lpoint As New System.Drawing.Point(buthelp.Left + 150, 10)
        popupmenu.Show(buthelp, lpoint)
    End Sub

    ''' <summary>
    ''' These three handlers open the same help file and topics as the menu items above.
    ''' </summary>
    Private Sub mnucontents_Click(sender As System.Object, e As System.EventArgs) Handles mnucontents.Click
        Dim strhelpfile As String = My.Application.Info.DirectoryPath & "\certsimhelp1.chm"
        Help.ShowHelp(Me.ParentForm, strhelpfile, HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnudisclaimer_Click(sender As System.Object, e As System.EventArgs) Handles mnudisclaimer.Click
        Dim strhelpfile As String = My.Application.Info.DirectoryPath & "\certsimhelp1.chm"
        Help.ShowHelp(Me.ParentForm, strhelpfile, HelpNavigator.Topic, "disclaimer.htm")
    End Sub

    Private Sub mnuregister_Click(sender As System.Object, e As System.EventArgs) Handles mnuregister.Click
        Dim strhelpfile As String = My.Application.Info.DirectoryPath & "\certsimhelp1.chm"
        Help.ShowHelp(Me.ParentForm, strhelpfile, HelpNavigator.Topic, "register.htm")
    End Sub


    Private Sub mnuabt_Click(sender As System.Object, e As System.EventArgs) Handles mnuabt.Click
        Dim frm1 As New Dorribex.frmabout
        frm1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Asks the user whether to update when CheckExamEngineUpdates reports a newer version. If the
    ''' download is confirmed and not cancelled, it starts the downloaded file and ends the program.
    ''' </summary>
    Private Sub mnucheckforupdates_Click(sender As System.Object, e As System.EventArgs)


        Dim exists As Boolean = False
        exists = CheckExamEngineUpdates()
        If exists = True Then
            Dim rs As MsgBoxResult
            rs = MsgBox("New version of CBT Juniper is available.Do you want to update now?", vbYesNo, "Updates Available")


            If rs = vbYes Then
                ' DwLink is filled by CheckExamEngineUpdates from the update feed just before this
                ' point.
                frmdownload.url = Trim(DwLink)
                frmdownload.ShowDialog()
                ' The main window is hidden only after the download dialog closes, and it is shown
                ' again only if the user cancelled.
                Me.Hide()
                If frmdownload.DwCancel = True Then
                    MsgBox("Download cancelled by user", MsgBoxStyle.Information, "Download Updates Cancelled")
                    Me.Show()
                Else


                    MsgBox("Closing the CBT Juniper for updation" + DownloadedFileLink, MsgBoxStyle.Information, Title:="Closing Application")
                    ' DownloadedFileLink is set by the download form. The End statement that
                    ' follows stops the program at once, and no closing logic in this form runs.
                    Process.Start(Trim(DownloadedFileLink))
                    End
                End If


            End If
        Else

            MsgBox("You have latest CBT Juniper", MsgBoxStyle.Information, Title:="Check For Updates")
        End If

    End Sub
    ''' <summary>
    ''' Starts the given program and then releases the Process object without waiting for it to
    ''' exit. A start failure shows a generic error box.
    ''' </summary>
    Private Sub ShellandWait(ByVal ProcessPath As String)
        Try

            Dim xproc As New Process
            xproc.StartInfo.FileName = ProcessPath
            xproc.Start()
            xproc.Close()
        Catch
            System.Windows.Forms.MessageBox.Show("Could not start process ", "Error")
        End Try

    End Sub
    ''' <summary>
    ''' Downloads the update feed to a temporary XML file, reads the latest version and download
    ''' link for one product entry, and compares them with the running assembly version. It returns
    ''' False when no network is available or when any step throws. Exceptions are shown in a
    ''' message box.
    ''' </summary>
    Private Function CheckExamEngineUpdates() As Boolean

        Dim outerproduct As String = ""

        Dim filename As String = App_path() & "\netsims.xml"

        ' Removes a leftover copy, so a failed download cannot leave an old feed to be parsed.
        If File.Exists(filename) = True Then
            File.Delete(filename)
        End If

        Dim url As String = "https://www.updates.example/CE-Updates/CE/netsims.xml"

        Dim latestengineversion As String = ""
        Dim latestengineappname As String = ""

        Dim currentengineversion As String = My.Application.Info.Version.ToString()
        Try
            If NetworkInterface.GetIsNetworkAvailable() Then

                If GetFile(url, filename) = True Then

                    Dim doc As New XmlDocument()
                    ' With no resolver, the document loads without fetching any external DTD or
                    ' entities.
                    doc.XmlResolver = Nothing
                    doc.Load(filename)

                    ' The XPath is evaluated from the document node, so it matches productinfo
                    ' elements under a root element named product.
                    Dim infoNodeList As XmlNodeList = doc.SelectNodes("product/productinfo")
                    For Each infoNode As XmlNode In infoNodeList

                        ' Fields are read by position: child 0 is the product name, 1 the version,
                        ' 3 the application name and 4 the download link. Reordering the feed's
                        ' children would change what is read.
                        outerproduct = infoNode.ChildNodes.Item(0).InnerText
                        If outerproduct = "JuniperCBT" Then
                            latestengineversion = infoNode.ChildNodes.Item(1).InnerText
                            latestengineappname = infoNode.ChildNodes.Item(3).InnerText
                            DwLink = infoNode.ChildNodes.Item(4).InnerText
                            ' The first matching product entry wins.
                            Exit For
                        End If
                    Next
                    If File.Exists(filename) = True Then
                        File.Delete(filename)
                    End If
                End If

                Dim newverlatest As String = ""
                Dim newvercurr As String = ""
                Dim latestengineversionarr As String()

                ' If the download failed or no entry matched, latestengineversion is empty and
                ' Split yields one element. Indexing element 1 then throws, and the Catch below
                ' returns False.
                latestengineversionarr = Split(Trim(latestengineversion), ".", , vbBinaryCompare)
                Dim currentengineversionarr As String()

                currentengineversionarr = Split(Trim(currentengineversion), ".", , vbBinaryCompare)


                newverlatest = Trim(latestengineversionarr(0)) & Trim(latestengineversionarr(1)) & Trim(latestengineversionarr(2))
                newvercurr = Trim(currentengineversionarr(0)) & Trim(currentengineversionarr(1)) & Trim(currentengineversionarr(2))


                If New Version(CInt(Trim(latestengineversionarr(0))), CInt(Trim(latestengineversionarr(1))), CInt(Trim(latestengineversionarr(2)))) > New Version(CInt(Trim(currentengineversionarr(0))), CInt(Trim(currentengineversionarr(1))), CInt(Trim(currentengineversionarr(2)))) Then
                    CheckExamEngineUpdates = True
                Else
                    CheckExamEngineUpdates = False
                End If

            Else
                CheckExamEngineUpdates = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            CheckExamEngineUpdates = False
        End Try

    End Function
    ''' <summary>
    ''' Downloads the URL in filename to the path in newFile, returning True on success and False on
    ''' any exception. The Finally block closes the streams and the response in every case.
    ''' </summary>
    Private Function GetFile(ByVal filename As String, ByVal newFile As String) As Boolean

        ' This changes ServicePointManager for the whole process, so every later web request also
        ' uses these protocol settings.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Ssl3

        Dim wr As HttpWebRequest = WebRequest.Create(filename)
        Dim ws As HttpWebResponse = Nothing
        Dim data As Stream = Nothing
        Dim files As FileStream = Nothing

        Try
            ws = wr.GetResponse()
            data = ws.GetResponseStream()

            ' New Byte(1000000) allocates 1,000,001 bytes, which is the most this method can
            ' receive.
            Dim bytebuffer As Byte() = New Byte(1000000) {}

            Dim dataread As Integer = bytebuffer.Length

            Dim i As Integer = 0
            While dataread > 0
                ' Each Read fills from offset i with at most the remaining capacity. For a
                ' 3,000-byte file read as 1,460 and 1,540 bytes, i ends at 3,000, and the next
                ' Read returns 0.
                Dim returned As Integer = data.Read(bytebuffer, i, dataread)

                ' Zero means the stream has ended.
                If returned = 0 Then
                    Exit While
                End If
                i += returned

                dataread -= returned

            End While
            ' Only the first i bytes of the buffer are written.
            files = New FileStream(newFile, FileMode.OpenOrCreate, FileAccess.Write)

            files.Write(bytebuffer, 0, i)


            data.Close()
            files.Close()



            ' The Finally block still runs after this return. Closing the already closed streams
            ' again has no effect.
            Return True

        Catch ex As Exception
            Return False
        Finally
            If files IsNot Nothing Then files.Close()
            If data IsNot Nothing Then data.Close()
            If ws IsNot Nothing Then ws.Close()
        End Try

    End Function


    Private Sub mnubackuplabconf_Click(sender As System.Object, e As System.EventArgs) Handles mnubackuplabconf.Click
        procto_backuplabconf()
    End Sub

    Private Sub mnurestorelabconf_Click(sender As System.Object, e As System.EventArgs) Handles mnurestorelabconf.Click
        procto_restorebackup()
    End Sub
    ''' <summary>
    ''' Copies the twelve lab progress tables into the shared DataSet, writes them to backup.xml in
    ''' the all-users application data folder, then copies the user configuration files there. The
    ''' table list here must match the one procto_restorebackup expects.
    ''' </summary>
    Private Sub procto_backuplabconf()
        Me.Cursor = Cursors.WaitCursor
        ' proctoadd_dataset uses cmdsel, so it must be bound to con before the first call.
        cmdsel.Connection = con

        proctoadd_dataset("Lab_Exercises")
        proctoadd_dataset("Lab_Answers")
        proctoadd_dataset("LabConsole_Answers")
        proctoadd_dataset("Lab_GUIExercises")
        proctoadd_dataset("Lab_GUIAnswers")
        proctoadd_dataset("LabGUI_CorAnswers")
        proctoadd_dataset("Lab_DemoExercises")
        proctoadd_dataset("Lab_DemoAnswers")
        proctoadd_dataset("LabDemoConsole_Answers")
        proctoadd_dataset("Lab_DemoGUIExercises")
        proctoadd_dataset("Lab_DemoGUIAnswers")
        proctoadd_dataset("LabDemoGUI_CorAnswers")


        ' Creates both folder levels first, because WriteXml does not create missing directories.
        If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\user_backup") Then
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\user_backup")
        End If

        If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\user_backup\se-cbtJuniperNetSim") Then
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\user_backup\se-cbtJuniperNetSim")
        End If

        ' WriteXml without a schema stores values as element text. When the file is read back, the
        ' columns are inferred as strings.
        ds.WriteXml(app_progdatapath() & "\backup.xml")
        ' ds is a field kept between backups. Removing its tables is required, because adding a
        ' table whose name already exists would throw on the next backup.
        ds.Tables.Clear()
        ds.Clear()
        ds.Dispose()
        copy_thefilesfrom_labconf_toprogdatapath()

        MsgBox("Backedup successfuly" & vbNewLine & "Backup files stored in the location: " & app_progdatapath())

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' These two fields are shared by procto_backuplabconf and proctoadd_dataset for the length of
    ''' one backup.
    ''' </summary>
    Dim cmdsel As New OleDbCommand()
    Dim ds As New DataSet


    ''' <summary>
    ''' Loads every row of strtblname into a new DataTable named after the table and adds it to ds.
    ''' The adapter opens and closes the connection itself if it is closed, and leaves an open
    ''' connection open.
    ''' </summary>
    Private Sub proctoadd_dataset(ByVal strtblname As String)
        ' The table name is placed in the SQL text directly, so only the fixed names passed by
        ' procto_backuplabconf reach this point.
        cmdsel.CommandText = "select * from " + strtblname
        Dim oleadptr As OleDbDataAdapter = New OleDbDataAdapter(cmdsel)
        Dim dt As New DataTable
        oleadptr.Fill(dt)
        dt.TableName = strtblname
        ds.Tables.Add(dt)
    End Sub



    ''' <summary>
    ''' The folder that holds backup.xml and the user_conf copy, under the all-users application
    ''' data path.
    ''' </summary>
    Private Function app_progdatapath()
        'To get all users applicationdata 
        app_progdatapath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\user_backup\se-cbtJuniperNetSim"
    End Function


    ''' <summary>
    ''' Copies each file directly inside the application's user_conf folder, except .xml files, into
    ''' user_conf under the backup folder. Existing copies are replaced.
    ''' </summary>
    Private Sub copy_thefilesfrom_labconf_toprogdatapath()
        Dim strextension As String = ""

        Dim strsourcedir As String = App_path() & "\user_conf\"  'Common ds.con files
        If Not Directory.Exists(app_progdatapath() & "\userconf") Then
            Directory.CreateDirectory(app_progdatapath() & "\user_conf")
        End If

        Dim strdestdir As String = app_progdatapath() & "\user_conf\"

        Dim strfilehlename As String
        For Each strfilehlename In Directory.GetFiles(strsourcedir)
            Dim filename As String = System.IO.Path.Combine(strdestdir, System.IO.Path.GetFileName(strfilehlename))
            strextension = System.IO.Path.GetExtension(strfilehlename)
            ' XML files are left out of the backup copy.
            If strextension <> ".xml" Then
                ' File.Copy with two arguments throws if the target exists, so an existing copy is
                ' deleted first and then copied again.
                If Not File.Exists(filename) Then  'COPY
                    File.Copy(strfilehlename, filename)
                ElseIf File.Exists(filename) Then
                    File.Delete(filename)
                    File.Copy(strfilehlename, filename)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads backup.xml back, writes each table's values over the matching database rows, then
    ''' copies the configuration files back. The rows are only updated, so backup rows with no
    ''' matching database row are ignored, and rows missing from the backup keep their current
    ''' values.
    ''' </summary>
    Private Sub procto_restorebackup()
        Me.Cursor = Cursors.WaitCursor
        Dim dsrestore As New DataSet
        Dim dt As New DataTable
        If File.Exists(app_progdatapath() & "\backup.xml") Then

            dsrestore.ReadXml(app_progdatapath() & "\backup.xml")
            ' A table that had no rows is not written to the XML, so it would be missing here. An
            ' empty table is added under that name, so Tables.Item does not return Nothing and the
            ' update loop below simply runs zero times.
            For Each strtblname As String In New String() {"Lab_Exercises", "Lab_Answers", "LabConsole_Answers", "Lab_GUIExercises", "Lab_GUIAnswers", "LabGUI_CorAnswers", "Lab_DemoExercises", "Lab_DemoAnswers", "LabDemoConsole_Answers", "Lab_DemoGUIExercises", "Lab_DemoGUIAnswers", "LabDemoGUI_CorAnswers"}
                If Not dsrestore.Tables.Contains(strtblname) Then dsrestore.Tables.Add(strtblname)
            Next


            dt = dsrestore.Tables.Item("Lab_Exercises")
            proctoupdate_Lab_Exercisestable(dt)
            ' The rows are cleared once the table has been applied. This only affects the copy in
            ' memory.
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("Lab_Answers")
            proctoupdate_Lab_Answerstable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("LabConsole_Answers")
            proctoupdate_LabConsole_Answerstable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("Lab_GUIExercises")
            proctoupdate_Lab_GUIExercisestable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("Lab_GUIAnswers")
            proctoupdate_Lab_GUIAnswerstable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("LabGUI_CorAnswers")
            proctoupdate_LabGUI_CorAnswerstable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("Lab_DemoExercises")
            proctoupdate_Lab_DemoExercisestable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("Lab_DemoAnswers")
            proctoupdate_Lab_DemoAnswerstable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("LabDemoConsole_Answers")
            proctoupdate_LabDemoConsole_Answerstable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("Lab_DemoGUIExercises")
            proctoupdate_Lab_DemoGUIExercisestable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("Lab_DemoGUIAnswers")
            proctoupdate_Lab_DemoGUIAnswerstable(dt)
            dt.Rows.Clear()

            dt = dsrestore.Tables.Item("LabDemoGUI_CorAnswers")
            proctoupdate_LabDemoGUI_CorAnswerstable(dt)


            ' The database is updated before the files are copied, so an error while copying files
            ' happens after all table updates have been written.
            procto_restore_configfiles()

            MsgBox("Lab configuration restored successfuly")

            Me.Cursor = Cursors.Default
        Else
            MsgBox("Could not restore ,backup files not exists")
            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' For each backup row, it updates the exercise row with the same labind, setting the last
    ''' attempted, completed and bookmarked flags and the configuration file name. Values read from
    ''' the XML are strings and are converted on assignment; for example, "True" becomes True and
    ''' "12" becomes 12.
    ''' </summary>
    Private Sub proctoupdate_Lab_Exercisestable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim blnlastattempted As Boolean
        Dim blnlabcompleted As Boolean
        Dim blnlabreset As Boolean
        Dim strconffilename As String
        Dim blnlabbookmarked As Boolean
        Dim updatecmd As OleDbCommand

        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            blnlastattempted = dr("last_attempted")
            blnlabcompleted = dr("lab_completed")
            blnlabreset = dr("lab_reset")
            strconffilename = dr("lab_conf_filename")
            blnlabbookmarked = dr("lab_bookmarked")
            updatecmd = New OleDbCommand("update Lab_Exercises set last_attempted=?,lab_completed = ?,lab_bookmarked=?,lab_conf_filename=? where labind=?", con)
            ' OLE DB binds the ? placeholders by position, not by name. These AddWithValue calls
            ' must stay in the same order as the ? marks in the SQL.
            updatecmd.Parameters.AddWithValue("@last_attempted", blnlastattempted)
            updatecmd.Parameters.AddWithValue("@lab_completed", blnlabcompleted)
            updatecmd.Parameters.AddWithValue("@lab_bookmarked", blnlabbookmarked)
            updatecmd.Parameters.AddWithValue("@lab_conf_filename", strconffilename)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' For each backup row, it sets labsuccess on the answer row that matches both labind and
    ''' devname.
    ''' </summary>
    Private Sub proctoupdate_Lab_Answerstable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand

        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            strdevname = dr("devname")
            blnlabans = dr("labsuccess")
            updatecmd = New OleDbCommand("update Lab_Answers set labsuccess=? where labind=? and devname=?", con)
            updatecmd.Parameters.AddWithValue("@labsuccess", blnlabans)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@devname", strdevname)
            updatecmd.ExecuteNonQuery()

        Next
    End Sub

    ''' <summary>
    ''' The backup column names are read as Command and DevName. The update matches on command,
    ''' labind and devname, in that parameter order.
    ''' </summary>
    Private Sub proctoupdate_LabConsole_Answerstable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand
        Dim strcommand As String
        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            strcommand = dr("Command")
            strdevname = dr("DevName")
            blnlabans = dr("userans")
            updatecmd = New OleDbCommand("update LabConsole_Answers set userans=? where command=? and labind=? and devname=?", con)
            updatecmd.Parameters.AddWithValue("@userans", blnlabans)
            updatecmd.Parameters.AddWithValue("@command", strcommand)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@devname", strdevname)
            updatecmd.ExecuteNonQuery()

        Next
    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Exercisestable, applied to the GUI exercise table.
    ''' </summary>
    Private Sub proctoupdate_Lab_GUIExercisestable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim blnlastattempted As Boolean
        Dim blnlabcompleted As Boolean
        Dim blnlabreset As Boolean
        Dim strconffilename As String
        Dim blnlabbookmarked As Boolean
        Dim updatecmd As OleDbCommand

        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            blnlastattempted = dr("last_attempted")
            blnlabcompleted = dr("lab_completed")
            blnlabreset = dr("lab_reset")
            strconffilename = dr("lab_conf_filename")
            blnlabbookmarked = dr("lab_bookmarked")
            updatecmd = New OleDbCommand("update Lab_GUIExercises set last_attempted=?,lab_completed = ?,lab_bookmarked=?,lab_conf_filename=? where labind=?", con)
            updatecmd.Parameters.AddWithValue("@last_attempted", blnlastattempted)
            updatecmd.Parameters.AddWithValue("@lab_completed", blnlabcompleted)
            updatecmd.Parameters.AddWithValue("@lab_bookmarked", blnlabbookmarked)
            updatecmd.Parameters.AddWithValue("@lab_conf_filename", strconffilename)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Answerstable, applied to the GUI answer table.
    ''' </summary>
    Private Sub proctoupdate_Lab_GUIAnswerstable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand

        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            strdevname = dr("devname")
            blnlabans = dr("labsuccess")
            updatecmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=? where labind=? and devname=?", con)
            updatecmd.Parameters.AddWithValue("@labsuccess", blnlabans)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@devname", strdevname)
            updatecmd.ExecuteNonQuery()

        Next
    End Sub

    ''' <summary>
    ''' For each row, it sets userans where labind, devname and corans all match. The corans value
    ''' is carried in strcommand, and the parameters follow the order of the ? marks.
    ''' </summary>
    Private Sub proctoupdate_LabGUI_CorAnswerstable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand
        Dim strcommand As String
        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            strcommand = dr("corans")
            strdevname = dr("devname")
            blnlabans = dr("userans")
            updatecmd = New OleDbCommand("update LabGUI_CorAnswers set userans=? where labind=? and devname=? and corans=?", con)
            updatecmd.Parameters.AddWithValue("@userans", blnlabans)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@devname", strdevname)
            updatecmd.Parameters.AddWithValue("@corans", strcommand)
            updatecmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Exercisestable, applied to the demo exercise table.
    ''' </summary>
    Private Sub proctoupdate_Lab_DemoExercisestable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim blnlastattempted As Boolean
        Dim blnlabcompleted As Boolean
        Dim blnlabreset As Boolean
        Dim strconffilename As String
        Dim blnlabbookmarked As Boolean
        Dim updatecmd As OleDbCommand

        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            blnlastattempted = dr("last_attempted")
            blnlabcompleted = dr("lab_completed")
            blnlabreset = dr("lab_reset")
            strconffilename = dr("lab_conf_filename")
            blnlabbookmarked = dr("lab_bookmarked")
            updatecmd = New OleDbCommand("update Lab_DemoExercises set last_attempted=?,lab_completed = ?,lab_bookmarked=?,lab_conf_filename=? where labind=?", con)
            updatecmd.Parameters.AddWithValue("@last_attempted", blnlastattempted)
            updatecmd.Parameters.AddWithValue("@lab_completed", blnlabcompleted)
            updatecmd.Parameters.AddWithValue("@lab_bookmarked", blnlabbookmarked)
            updatecmd.Parameters.AddWithValue("@lab_conf_filename", strconffilename)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Answerstable, applied to the demo answer table.
    ''' </summary>
    Private Sub proctoupdate_Lab_DemoAnswerstable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand

        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            strdevname = dr("devname")
            blnlabans = dr("labsuccess")
            updatecmd = New OleDbCommand("update Lab_DemoAnswers set labsuccess=? where labind=? and devname=?", con)
            updatecmd.Parameters.AddWithValue("@labsuccess", blnlabans)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@devname", strdevname)
            updatecmd.ExecuteNonQuery()

        Next
    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_LabConsole_Answerstable, applied to the demo console answers.
    ''' </summary>
    Private Sub proctoupdate_LabDemoConsole_Answerstable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand
        Dim strcommand As String
        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            strcommand = dr("Command")
            strdevname = dr("DevName")
            blnlabans = dr("userans")
            updatecmd = New OleDbCommand("update LabDemoConsole_Answers set userans=? where command=? and labind=? and devname=?", con)
            updatecmd.Parameters.AddWithValue("@userans", blnlabans)
            updatecmd.Parameters.AddWithValue("@command", strcommand)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@devname", strdevname)
            updatecmd.ExecuteNonQuery()

        Next
    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Exercisestable, applied to the demo GUI exercise table.
    ''' </summary>
    Private Sub proctoupdate_Lab_DemoGUIExercisestable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim blnlastattempted As Boolean
        Dim blnlabcompleted As Boolean
        Dim blnlabreset As Boolean
        Dim strconffilename As String
        Dim blnlabbookmarked As Boolean
        Dim updatecmd As OleDbCommand

        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            blnlastattempted = dr("last_attempted")
            blnlabcompleted = dr("lab_completed")
            blnlabreset = dr("lab_reset")
            strconffilename = dr("lab_conf_filename")
            blnlabbookmarked = dr("lab_bookmarked")
            updatecmd = New OleDbCommand("update Lab_DemoGUIExercises set last_attempted=?,lab_completed = ?,lab_bookmarked=?,lab_conf_filename=? where labind=?", con)
            updatecmd.Parameters.AddWithValue("@last_attempted", blnlastattempted)
            updatecmd.Parameters.AddWithValue("@lab_completed", blnlabcompleted)
            updatecmd.Parameters.AddWithValue("@lab_bookmarked", blnlabbookmarked)
            updatecmd.Parameters.AddWithValue("@lab_conf_filename", strconffilename)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_Lab_Answerstable, applied to the demo GUI answer table.
    ''' </summary>
    Private Sub proctoupdate_Lab_DemoGUIAnswerstable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand

        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            strdevname = dr("devname")
            blnlabans = dr("labsuccess")
            updatecmd = New OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=? where labind=? and devname=?", con)
            updatecmd.Parameters.AddWithValue("@labsuccess", blnlabans)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@devname", strdevname)
            updatecmd.ExecuteNonQuery()

        Next
    End Sub

    ''' <summary>
    ''' Same restore as proctoupdate_LabGUI_CorAnswerstable, applied to the demo GUI table.
    ''' </summary>
    Private Sub proctoupdate_LabDemoGUI_CorAnswerstable(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand
        Dim strcommand As String
        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            strcommand = dr("corans")
            strdevname = dr("devname")
            blnlabans = dr("userans")
            updatecmd = New OleDbCommand("update LabDemoGUI_CorAnswers set userans=? where labind=? and devname=? and corans=?", con)
            updatecmd.Parameters.AddWithValue("@userans", blnlabans)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@devname", strdevname)
            updatecmd.Parameters.AddWithValue("@corans", strcommand)
            updatecmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Restores both userans and useranstext, matched on labind and corans. The restore sequence
    ''' above does not include this table.
    ''' </summary>
    Private Sub proctoupdate_tbl_wirelesscontroller_corans(ByVal dttable As DataTable)
        Dim dblrowindex As Integer
        Dim strdevname As String
        Dim blnlabans As Boolean
        Dim updatecmd As OleDbCommand
        Dim strcommand As String
        For Each dr As DataRow In dttable.Rows
            dblrowindex = dr("labind")
            ' strdevname holds the useranstext value here, not a device name.
            strdevname = dr("useranstext")
            strcommand = dr("corans")

            blnlabans = dr("userans")
            updatecmd = New OleDbCommand("update tbl_wirelesscontroller_corans set userans=?,useranstext=? where labind=? and corans=?", con)
            updatecmd.Parameters.AddWithValue("@userans", blnlabans)
            updatecmd.Parameters.AddWithValue("@useranstext", strdevname)
            updatecmd.Parameters.AddWithValue("@labind", dblrowindex)
            updatecmd.Parameters.AddWithValue("@corans", strcommand)
            updatecmd.ExecuteNonQuery()
        Next
    End Sub
    ''' <summary>
    ''' Copies the backed-up non-XML configuration files back into the application's user_conf
    ''' folder, replacing existing files. Directory.GetFiles throws if the backup user_conf folder
    ''' does not exist, and this method is called only after backup.xml was found.
    ''' </summary>
    Private Sub procto_restore_configfiles()
        Dim strextension As String = ""

        Dim strsourcedir As String = app_progdatapath() & "\user_conf\"  'Common ds.con files

        Dim strdestdir As String = App_path() & "\user_conf\"

        Dim strfilehlename As String
        For Each strfilehlename In Directory.GetFiles(strsourcedir)
            Dim filename As String = System.IO.Path.Combine(strdestdir, System.IO.Path.GetFileName(strfilehlename))
            strextension = System.IO.Path.GetExtension(strfilehlename)
            If strextension <> ".xml" Then
                If Not File.Exists(filename) Then  'COPY
                    File.Copy(strfilehlename, filename)
                ElseIf File.Exists(filename) Then
                    File.Delete(filename)
                    File.Copy(strfilehlename, filename)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The toolbar buttons run the same backup and restore routines as the menu items.
    ''' </summary>
    Private Sub butbackuplabconf_Click(sender As System.Object, e As System.EventArgs) Handles butbackuplabconf.Click
        procto_backuplabconf()
    End Sub

    Private Sub butrestorelabconf_Click(sender As System.Object, e As System.EventArgs) Handles butrestorelabconf.Click
        procto_restorebackup()
    End Sub

    ''' <summary>
    ''' Hover hints for the backup and restore menu items, shown in the status bar like the other
    ''' hints.
    ''' </summary>
    Private Sub mnubackuplabconf_MouseHover(sender As Object, e As System.EventArgs) Handles mnubackuplabconf.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Allows to take full backup of Lab configuration."
    End Sub

    Private Sub mnurestorelabconf_MouseHover(sender As Object, e As System.EventArgs) Handles mnurestorelabconf.MouseHover
        statusBar1.Visible = True
        panel1.Text = "Allows to restore lab configuration from previous backup file."
    End Sub

End Class
