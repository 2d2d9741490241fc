' Windows form that lists lab exercises in a tree, shows the lab manual PDF beside it, and loads a
' chosen lab into the router simulator form. On load it restores the window placement, decrypts
' the manual to disk, builds the tree from a section/lab text file, and colours each lab node from
' flags in the Lab_DemoExercises table: completed labs are green, attempted labs orange, untouched
' labs black and bookmarked labs bold. Clicks and context-menu commands then update those flags
' through the shared OleDb connection con and repaint the affected nodes. Shared variables such as
' lab_name, strparentnode, gintlabind and gintprevlabind carry the current and previous lab
' between handlers, so most helpers read them instead of taking parameters. On a user close the
' working data folder is deleted unless from_exlabs or frm_load_labs is set.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports AxAcroPDFLib

Public Class frmlabs

    Dim strFileToEncrypt As String
    Dim strFileToDecrypt As String
    Dim strOutputEncrypt As String
    Dim strOutputDecrypt As String
    ''' <summary>
    ''' Input and output streams for EncryptOrDecryptFile; both are opened and closed within each
    ''' call to it.
    ''' </summary>
    Dim fsInput As FileStream
    Dim fsOutput As FileStream
    ''' <summary>
    ''' Viewer control created in procto_disp_labmanual during Load and disposed on close; every
    ''' setNamedDest call in this form depends on it having been created first.
    ''' </summary>
    Dim adobereader As AxAcroPDF

    ' Choose whether to encrypt or decrypt.
    Private Enum CryptoAction
        ActionEncrypt = 1
        ActionDecrypt = 2
    End Enum

    ''' <summary>
    ''' Each time the form regains focus, the node of the currently loaded lab (gintlabind) is
    ''' repainted so that status changes are shown.
    ''' </summary>
    Private Sub frmlabs_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated

        If trlabexercise.SelectedNode IsNot Nothing Then
            proctochange_forecolorof_particularnode()
        End If

    End Sub

    ''' <summary>
    ''' Runs for every close reason: it saves placement, clears the lab-manual flag, releases the
    ''' viewer and re-enables the simulator's lab-manual button. First() requires a frmroutsim to be
    ''' open and throws InvalidOperationException if none is.
    ''' </summary>
    Private Sub frmlabs_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        save_formsettingstoregistry()
        mnulabmanual = False
        adobereader.Dispose()
        Application.OpenForms.OfType(Of frmroutsim)().First().cmdlabmanual.Enabled = True
        ' Forget the previous lab so a later session does not repaint a stale node.
        gintprevlabind = 0
        gstrprevlabname = ""

        Select Case e.CloseReason

            Case CloseReason.UserClosing

                ' The working folder is removed only on a user close when neither flag is set;
                ' closes started by code or by the system leave it in place.
                If from_exlabs = False And frm_load_labs = False Then

                    procto_deleteafile()
                    e.Cancel = False

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Settings go through VB's SaveSetting store. A maximized window stores only Max=2 and keeps
    ''' the last normal bounds; a minimized window stores nothing, so the previous values stay.
    ''' </summary>
    Private Sub save_formsettingstoregistry()

        If Me.WindowState = FormWindowState.Maximized Then

            'Write the windows state to the registry as maximized
            SaveSetting("Juniper", "frmlabs", "Max", CStr(2))

        ElseIf Me.WindowState = FormWindowState.Normal Then

            SaveSetting("Juniper", "frmlabs", "Left", CStr(Me.Left))
            SaveSetting("Juniper", "frmlabs", "Top", CStr(Me.Top))
            SaveSetting("Juniper", "frmlabs", "Width", CStr(Me.Width))
            SaveSetting("Juniper", "frmlabs", "Height", CStr(Me.Height))

            'Write the windows state to the registry as normal
            SaveSetting("Juniper", "frmlabs", "Max", CStr(0))

        End If

    End Sub

    ''' <summary>
    ''' Reads back what save_formsettingstoregistry wrote and applies the stored state or bounds.
    ''' </summary>
    Private Sub restore_formsettings()

        Dim left, top, width, height, max As String

        'Reopen forms to the size and position that they where when the
        'user last closed the application
        left = GetSetting("Juniper", "frmlabs", "Left", "")
        top = GetSetting("Juniper", "frmlabs", "Top", "")
        width = GetSetting("Juniper", "frmlabs", "Width", "")
        height = GetSetting("Juniper", "frmlabs", "Height", "")
        ' GetSetting returns the empty default for a key that was never written, so max="" below
        ' means nothing was saved. A stored "2" is compared numerically and restores the maximized
        ' state, while "1" is accepted but changes nothing.
        max = GetSetting("Juniper", "frmlabs", "Max", "")

        'Exit the procedure if the form has never been opened before
        If max = "" Then Exit Sub

        'Check the windows state when the form was last closed
        If max = CLng(2) Then
            'Restore form to maximized state
            Me.WindowState = FormWindowState.Maximized
        ElseIf max = CInt(1) Then
            'Restore form to minimized state
        Else
            'Restore forms to normal state and position
            If left = "" And top = "" And width = "" And height = "" Then

                ' All four bounds being blank means no normal placement was ever saved, so the
                ' designer defaults stay.
                Exit Sub

            Else

                ' The stored strings are converted implicitly to integers on assignment.
                Me.Left = left
                Me.Top = top
                Me.Width = width
                Me.Height = height

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the tree from labs-sim-demo.txt in App_path(), reading each line as key=value. A
    ''' sectionname line starts a new root node, NumberOfLabs sets how many labname lines the
    ''' current section accepts, and labname adds a child under the most recent section. Example:
    ''' sectionname=A, then NumberOfLabs=2, then three labname lines gives A two children; the third
    ''' labname line is dropped.
    ''' </summary>
    Private Sub proctoadd_labnametotreeviewcontrol()

        Dim strlabsimfile As String = ""
        Dim intnooflabs As Integer = 0
        Dim cnt As Integer = 0
        Dim strlabsimdemo As String = "labs-sim-demo.txt"
        Dim strbuff As String = ""


        strlabsimfile = App_path() & "\" & strlabsimdemo
        Dim arrsplit() As String
        Dim indjlabsnode As Integer = 0
        Dim objsubnode As TreeNode

        ' A missing file leaves the tree empty, so later lookups find no nodes.
        If File.Exists(strlabsimfile) Then
            Dim objfstreamreader As New FileStream(strlabsimfile, FileMode.Open, FileAccess.Read)
            Dim objstreamreader As New StreamReader(objfstreamreader)


            Do While objstreamreader.Peek <> -1

                strbuff = objstreamreader.ReadLine
                strbuff = Trim(strbuff)

                ' Only the key is trimmed. A value keeps any space after "=", which is why other
                ' methods trim node text before comparing it with lab names.
                arrsplit = Split(strbuff, "=")
                arrsplit(0) = Trim(arrsplit(0))

                If arrsplit(0) = "sectionname" Then

                    ' cnt counts labs per section, so it restarts at every sectionname.
                    ' intnooflabs is not reset and carries over to a section that has no
                    ' NumberOfLabs line.
                    cnt = 0
                    indjlabsnode = indjlabsnode + 1

                    trlabexercise.Nodes.Add(arrsplit(1))

                ElseIf arrsplit(0) = "NumberOfLabs" Then

                    intnooflabs = arrsplit(1)

                ElseIf arrsplit(0) = "labname" And cnt < intnooflabs Then

                    ' indjlabsnode is one-based, so subtract one to reach the section just added.
                    objsubnode = trlabexercise.Nodes(indjlabsnode - 1)
                    objsubnode.Nodes.Add(arrsplit(1))

                    cnt = cnt + 1

                End If

            Loop

            objstreamreader.Close()

        End If

    End Sub

    ''' <summary>
    ''' Creates the viewer, docks it to fill Panel2 and opens the decrypted manual that
    ''' decrypt_pdffile wrote to app_path1(). COM errors are shown in a message box instead of
    ''' stopping Load.
    ''' </summary>
    Private Sub procto_disp_labmanual()

        Try
            adobereader = New AxAcroPDF
            Me.Panel2.Controls.Add(adobereader)
            adobereader.Visible = True
            adobereader.Dock = DockStyle.Fill

            ' CreateControl forces the underlying ActiveX control to be created now, so LoadFile
            ' has a live control to call.
            adobereader.CreateControl()

            adobereader.LoadFile(app_path1() & "\" & "Juniper-demo-lab-manual.pdf")
            adobereader.gotoFirstPage()

            adobereader.Refresh()
        Catch ex As COMException
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Maps a section title, given as trimmed tree text, to the named destination that marks that
    ''' section in the manual. Matching is exact, and a title not listed here returns Nothing.
    ''' </summary>
    Private Function functoretbookmarkname(ByVal labname As String) As String

        Dim strbookmarkname As String

        If labname = "Router Fundamental Labs" Then
            strbookmarkname = "RFMain"

        ElseIf labname = "Static Routing Labs" Then
            strbookmarkname = "SRMain"

        ElseIf labname = "Policies Configuration Labs" Then
            strbookmarkname = "PCMain"

        ElseIf labname = "RIP Configuration Labs" Then
            strbookmarkname = "RIPMain"

        ElseIf labname = "Dynamic Routing Labs" Then
            strbookmarkname = "DRMain"

        ElseIf labname = "Show Commands lab" Then
            strbookmarkname = "ShowMain"

        ElseIf labname = "OSPF Labs" Then
            strbookmarkname = "OSPFMain"

        ElseIf labname = "BGP Configuration Labs" Then
            strbookmarkname = "BGPMain"

        ElseIf labname = "Basic Switch Labs" Then
            strbookmarkname = "BasicMain"

        ElseIf labname = "Lab Exercises on VLAN" Then
            strbookmarkname = "VLANMain"

        ElseIf labname = "Lab Exercises on Spanning tree protocol and VSTP" Then
            strbookmarkname = "STPMain"

        ElseIf labname = "Lab Exercises on PoE" Then
            strbookmarkname = "POEMain"

        ElseIf labname = "MPLS Labs" Then
            strbookmarkname = "MPLSMain"

        ElseIf labname = "IPV6 Labs" Then
            strbookmarkname = "IPV6Main"

        ElseIf labname = "Firewall Filter(ACL) Labs" Then
            strbookmarkname = "FirewallMain"

        ElseIf labname = "Network Address Translation Labs" Then
            strbookmarkname = "NATMain"

        ElseIf labname = "Exercises on DHCP" Then
            strbookmarkname = "dhcpmain"

        ElseIf labname = "Exercises on VPN" Then
            strbookmarkname = "vpnmain"

        End If

        functoretbookmarkname = strbookmarkname

    End Function

    ''' <summary>
    ''' Handles both mouse buttons. A right-click prepares and shows the context menu for a lab or a
    ''' section. A left-click on a lab opens frmviewandloadlab modally and then moves the manual,
    ''' while a left-click on a section jumps the manual to that section. TopMost is raised for the
    ''' duration and lowered on every exit path.
    ''' </summary>
    Private Sub trlabexercise_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trlabexercise.NodeMouseClick

        Dim SelectedNodePoint As Point

        Dim strbookmarkname As String

        Me.TopMost = True
        trlabexercise.SelectedNode = e.Node
        trlabexercise.Select()

        ' Set to the clicked node's text first; the branches below replace it with the parent's
        ' text when a lab node was clicked.
        strparentnode = e.Node.Text

        If e.Button = Windows.Forms.MouseButtons.Right Then

            SelectedNodePoint = New Point(e.X, e.Y)

            If e.Node.Parent IsNot Nothing Then

                strparentnode = e.Node.Parent.Text
                lab_name = e.Node.Text
                lab_name = Trim(lab_name)


                Me.mnuviewlab.Enabled = True
                Me.mnuloadlab.Enabled = True
                mnuresetlabs.Enabled = True
                mnubookmarklab.Enabled = True

                ' Reset is offered only for labs whose colour shows they were attempted or
                ' completed. Both branches set the same caption, so mnuresetlabs_Click takes its
                ' single-lab path.
                If e.Node.ForeColor = Color.LightGreen Or e.Node.ForeColor = Color.Orange Then

                    mnuresetlabs.Enabled = True
                    mnuresetlabs.Text = "Reset the lab to default values"

                Else

                    mnuresetlabs.Enabled = False
                    mnuresetlabs.Text = "Reset the lab to default values"

                End If

                ' The caption decides what mnubookmarklab_Click does, so it must reflect the
                ' current flag for lab_name.
                If check_labisbookmarked() = True Then

                    mnubookmarklab.Text = "Clear bookmark"

                Else

                    mnubookmarklab.Text = "Bookmark lab"

                End If

                popupmenu.Show(trlabexercise, SelectedNodePoint)
                trlabexercise.SelectedNode = e.Node
                trlabexercise.Select()

            ElseIf e.Node.Parent Is Nothing Then

                ' Section nodes get section-wide captions; mnuresetlabs_Click and
                ' mnubookmarklab_Click branch on these exact strings.
                strparentnode = e.Node.Text

                Me.mnuviewlab.Enabled = False
                Me.mnuloadlab.Enabled = False

                mnuresetlabs.Text = "Reset all labs"
                mnubookmarklab.Text = "Bookmark all labs"


                ' "Clear all bookmarks" is offered when at least one lab in the section is
                ' bookmarked.
                If parentnode_checkforbookmark() = True Then
                    mnubookmarklab.Text = "Clear all bookmarks"
                Else
                    mnubookmarklab.Text = "Bookmark all labs"
                End If

                ' "Reset all labs" is enabled only if some lab in the section was attempted or
                ' completed.
                If parentnode_checkforreset() = True Then
                    mnuresetlabs.Enabled = True
                Else
                    mnuresetlabs.Enabled = False
                End If

                popupmenu.Show(trlabexercise, SelectedNodePoint)

            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then


            If e.Node.Parent IsNot Nothing Then

                ' Repaint the currently loaded lab's node before the dialog opens;
                ' proctochange_forecolorof_previousnode repaints the earlier ones after it closes.
                proctochange_forecolorof_particularnode()

                strparentnode = e.Node.Parent.Text
                lab_name = e.Node.Text
                lab_name = Trim(lab_name)

                Dim objlabload As New frmviewandloadlab
                ' ShowDialog blocks until the dialog closes, so View_LabManual and the repaint
                ' below see whatever state it left.
                objlabload.ShowDialog()

                Me.Cursor = Cursors.Default

                View_LabManual()
                proctochange_forecolorof_previousnode()


            ElseIf e.Node.Parent Is Nothing Then

                strparentnode = e.Node.Text
                strparentnode = Trim(strparentnode)

                strbookmarkname = functoretbookmarkname(strparentnode)

                ' A title missing from functoretbookmarkname gives Nothing, and that is passed
                ' straight to the viewer.
                adobereader.setNamedDest(strbookmarkname)

                Me.TopMost = False
                Exit Sub

            End If

        End If

        Me.TopMost = False

    End Sub

    ''' <summary>
    ''' Looks up lab_name in labs-sim-demo.txt and points the manual at its named destination. After
    ''' the matching labname line, the first labpath line is split on spaces, its second word is
    ''' taken, and that word's first character is dropped. Example: "labpath = x #L3" gives "#L3"
    ''' and then "L3". With no file or no match, an empty destination is passed.
    ''' </summary>
    Private Sub View_LabManual()


        Dim strfname As String = ""
        Dim strlabsim As String = "labs-sim-demo.txt"
        Dim strdatabuff As String = ""
        Dim arrsplit() As String
        Dim arrsplit1() As String
        Dim chkstat As Boolean = False
        Dim strlabname As String = ""
        Dim strlabpath As String = ""
        Dim strbuffer As String = ""
        Dim strmnuname As String = ""

        strfname = App_path() & "\" & strlabsim

        Dim intindex As Integer = 0

        If File.Exists(strfname) Then

            Dim fstreamsndp As New FileStream(strfname, FileMode.Open, FileAccess.Read)
            Dim streadersndp As New StreamReader(fstreamsndp)

            Do While streadersndp.Peek <> -1

                strdatabuff = streadersndp.ReadLine
                strdatabuff = Trim(strdatabuff)
                arrsplit = Split(strdatabuff, "=")
                arrsplit(0) = Trim(arrsplit(0))

                If arrsplit(0) = "labname" Then

                    strlabname = Trim(arrsplit(1))

                    ' chkstat stays True once set, so the first labpath after the match is used
                    ' even if other lines come between them.
                    If strlabname = lab_name Then
                        chkstat = True
                    End If

                ElseIf arrsplit(0) = "labpath" Then

                    If chkstat = True Then

                        strlabpath = Trim(arrsplit(1))
                        arrsplit1 = Split(strlabpath, " ")
                        strmnuname = Trim(arrsplit1(1))
                        strbuffer = Mid(strmnuname, 2)
                        Exit Do

                    End If
                End If
            Loop

            streadersndp.Close()

        End If

        adobereader.setNamedDest(strbuffer)

    End Sub

    ''' <summary>
    ''' Repaints the lab whose labind is one less than gintlabind, then hands over to
    ''' proctochange_forcolorof_previousnode (note the different spelling) to repaint
    ''' gintprevlabind. The guard needs intmynodeind above zero, so gintlabind must be at least 2.
    ''' Example: gintlabind=5 repaints labind 4.
    ''' </summary>
    Private Sub proctochange_forecolorof_previousnode()

        Dim cntjlevelnode, cntjsubnode As Integer
        Dim intmynodeind As Integer
        Dim strlabname As String = ""
        Dim tnsubnode As TreeNode
        Dim strsubnode, strtmpstat As String
        Dim strbuff As String = ""


        If gintlabind <> 0 Then

            If gintlabind > 0 Then

                intmynodeind = gintlabind - 1

                If intmynodeind > 0 And intmynodeind <> 0 Then

                    strlabname = fetchlabnameforlabind(intmynodeind)
                    strlabname = Trim(strlabname)

                    For cntjlevelnode = 0 To trlabexercise.Nodes.Count - 1

                        tnsubnode = trlabexercise.Nodes(cntjlevelnode)
                        For cntjsubnode = 0 To tnsubnode.Nodes.Count - 1

                            strsubnode = tnsubnode.Nodes(cntjsubnode).Text
                            strsubnode = Trim(strsubnode)
                            If strsubnode = strlabname Then

                                ' Status codes are lc for completed (green), la for attempted only
                                ' (orange) and lna for untouched (black); any other value leaves
                                ' the node as it was.
                                strtmpstat = check_lab_attempted(intmynodeind)

                                If strtmpstat = "lc" Then

                                    tnsubnode.Nodes(cntjsubnode).ForeColor = Color.LightGreen
                                    tnsubnode.Nodes(cntjsubnode).NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                                    tnsubnode.Nodes(cntjsubnode).ToolTipText = "Lab has been completed"

                                ElseIf strtmpstat = "la" Then

                                    tnsubnode.Nodes(cntjsubnode).ToolTipText = "Lab attempted but not completed"
                                    tnsubnode.Nodes(cntjsubnode).NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                                    tnsubnode.Nodes(cntjsubnode).ForeColor = Color.Orange

                                ElseIf strtmpstat = "lna" Then

                                    tnsubnode.Nodes(cntjsubnode).ForeColor = Color.Black
                                    tnsubnode.Nodes(cntjsubnode).NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                                    tnsubnode.Nodes(cntjsubnode).ToolTipText = "Lab not attempted"

                                End If

                                ' Bookmarking is applied after status, so its bold font and
                                ' tooltip override the ones just set while the status colour
                                ' stays.
                                If check_lab_bookmarked(intmynodeind) = True Then

                                    trlabexercise.BeginUpdate()
                                    tnsubnode.Nodes(cntjsubnode).NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    tnsubnode.Nodes(cntjsubnode).ToolTipText = "Lab bookmarked"
                                    trlabexercise.EndUpdate()

                                End If

                                ' Exit For leaves only the inner loop. The outer loop keeps
                                ' scanning other sections, so a lab name repeated in two sections
                                ' is painted in each.
                                Exit For

                            End If

                        Next

                    Next

                End If

            End If
        End If

        ' This runs whatever the guards above decided.
        proctochange_forcolorof_previousnode()

    End Sub

    ''' <summary>
    ''' Returns the labname of the row with this labind, or Nothing when no row matches. Callers
    ''' Trim the result, which turns Nothing into an empty string.
    ''' </summary>
    Private Function fetchlabnameforlabind(ByVal intlabind As Integer) As String

        Dim strlabname As String

        Dim cmdlabnm As New OleDbCommand("select labname from Lab_DemoExercises where labind=" & intlabind, con)
        Dim drlabnm As OleDbDataReader
        drlabnm = cmdlabnm.ExecuteReader()
        If drlabnm.HasRows Then

            drlabnm.Read()
            strlabname = drlabnm(0)

        End If

        ' con is shared by every helper here, and each opens its own reader on it, so readers are
        ' closed before returning.
        drlabnm.Close()

        Return strlabname

    End Function

    ''' <summary>
    ''' True when any lab under the section named strparentnode has status lc or la. Each child is
    ''' looked up by its trimmed text through fetch_labindexfor_labname. A name missing from the
    ''' table gives labind 0, and with no row for 0 the status is lna.
    ''' </summary>
    Private Function parentnode_checkforreset() As Boolean

        Dim objparentnode As TreeNode
        Dim strpnode As String = ""
        Dim strsubnode As String = ""
        Dim intsubind As Integer = 0
        Dim blnext As Boolean = False
        Dim strnod_att As String

        blnext = False

        For Each objparentnode In trlabexercise.Nodes

            If Trim(objparentnode.Text) = Trim(strparentnode) Then

                strpnode = objparentnode.Text
                strpnode = Trim(strpnode)

                For Each objsubnode As TreeNode In objparentnode.Nodes

                    strsubnode = objsubnode.Text
                    strsubnode = Trim(strsubnode)
                    intsubind = fetch_labindexfor_labname(strsubnode)
                    strnod_att = check_lab_attempted(intsubind)

                    If strnod_att = "lc" Or strnod_att = "la" Then

                        blnext = True

                        ' Leaves the inner loop at the first hit; blnext is never set back to
                        ' False.
                        Exit For

                    End If

                Next

            End If

        Next

        Return blnext

    End Function

    ''' <summary>
    ''' Same walk as parentnode_checkforreset, but true when any lab in the section is bookmarked.
    ''' </summary>
    Private Function parentnode_checkforbookmark() As Boolean

        Dim objparentnode As TreeNode
        Dim strpnode As String = ""
        Dim strsubnode As String = ""
        Dim intsubind As Integer = 0
        Dim blnext As Boolean

        blnext = False

        For Each objparentnode In trlabexercise.Nodes

            If Trim(objparentnode.Text) = Trim(strparentnode) Then

                strpnode = objparentnode.Text
                strpnode = Trim(strpnode)

                For Each objsubnode As TreeNode In objparentnode.Nodes

                    strsubnode = objsubnode.Text
                    strsubnode = Trim(strsubnode)
                    intsubind = fetch_labindexfor_labname(strsubnode)

                    If check_lab_bookmarked(intsubind) = True Then

                        blnext = True

                        Exit For

                    End If

                Next

            End If

        Next

        Return blnext

    End Function

    ''' <summary>
    ''' Bookmark flag for the lab named lab_name, the same as
    ''' check_lab_bookmarked(fetch_labindexfor_labname(lab_name)). No matching row gives False.
    ''' </summary>
    Private Function check_labisbookmarked() As Boolean

        Dim intlabind As Integer
        Dim blnbookstat As Boolean

        intlabind = fetch_labindexfor_labname(lab_name)

        Dim cmdlabind As New OleDbCommand("select * from Lab_DemoExercises where labind=" & intlabind, con)
        Dim drlabind As OleDbDataReader

        drlabind = cmdlabind.ExecuteReader()

        If drlabind.HasRows Then

            drlabind.Read()
            blnbookstat = drlabind(8)

        End If

        drlabind.Close()

        If blnbookstat = True Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub mnuexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuexit.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Order matters: the working folder and the decrypted manual must exist before the viewer
    ''' loads it, and the tree must be filled before its nodes are coloured. CollapseAll runs last
    ''' because colouring selects and expands nodes.
    ''' </summary>
    Private Sub frmlabs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        restore_formsettings()
        procto_create_directory()
        decrypt_pdffile()
        proctoadd_labnametotreeviewcontrol()
        procto_disp_labmanual()
        procto_changeforecolor_oftreenode()
        trlabexercise.CollapseAll()

    End Sub

    ''' <summary>
    ''' Deletes the working folder under CommonApplicationData recursively; any error is only
    ''' reported in a message box.
    ''' </summary>
    Private Sub procto_deleteafile()

        Try

            Dim strcmnapppath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & "netsimwdesforjuniper"

            If Directory.Exists(strcmnapppath) = True Then

                Directory.Delete(strcmnapppath, True)

            End If


        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Creates the same folder that procto_deleteafile removes on close.
    ''' </summary>
    Private Sub procto_create_directory()

        If Not (Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & "netsimwdesforjuniper")) Then

            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & "netsimwdesforjuniper")

        End If

    End Sub

    ''' <summary>
    ''' Decrypts the encrypted manual from App_path() into app_path1(), overwriting any earlier
    ''' copy. The key and IV are both derived from one password string by CreateKey and CreateIV, so
    ''' they must match what was used to encrypt the file.
    ''' </summary>
    Private Sub decrypt_pdffile()

        Dim key() As Byte
        Dim IV() As Byte
        Dim strdmpath As String

        strdmpath = app_path1() & "\" & "Juniper-demo-lab-manual.pdf"
        key = CreateKey("PDF_PASSWORD_PLACEHOLDER")
        IV = CreateIV("PDF_PASSWORD_PLACEHOLDER")
        strFileToDecrypt = App_path() & "\" & "Juniper-demo-lab-manual_pdf.encrypt"
        EncryptOrDecryptFile(strFileToDecrypt, strdmpath, key, IV, CryptoAction.ActionDecrypt)

    End Sub

    ''' <summary>
    ''' Derives a 16-byte IV, the block size RijndaelManaged uses by default, with
    ''' Rfc2898DeriveBytes over the password and a fixed 8-byte ASCII salt.
    ''' </summary>
    Private Function CreateIV(ByVal strPassword As String) As Byte()

        Dim bytKey() As Byte
        Dim bytIV() As Byte = System.Text.Encoding.ASCII.GetBytes("salt1234")
        Dim pdb As New Rfc2898DeriveBytes(strPassword, bytIV)

        bytKey = pdb.GetBytes(16)

        Return bytKey

    End Function

    ''' <summary>
    ''' Derives a 32-byte key, which fits a 256-bit Rijndael key, from the same password and salt
    ''' that CreateIV uses.
    ''' </summary>
    Private Function CreateKey(ByVal strPassword As String) As Byte()

        Dim bytKey() As Byte
        Dim bytIV() As Byte = System.Text.Encoding.ASCII.GetBytes("salt1234")   'Use an 8 byte salt and a 32 byte key
        Dim pdb As New Rfc2898DeriveBytes(strPassword, bytIV)

        bytKey = pdb.GetBytes(32) 'This is the secret key

        Return bytKey

    End Function

    ''' <summary>
    ''' Streams strInputFile through a Rijndael transform into strOutputFile in 4096-byte chunks.
    ''' The output is opened with OpenOrCreate and truncated to zero first, so no bytes from a
    ''' longer earlier file can remain after the new content.
    ''' </summary>
    Private Sub EncryptOrDecryptFile(ByVal strInputFile As String, _
                                     ByVal strOutputFile As String, _
                                     ByVal bytKey() As Byte, _
                                     ByVal bytIV() As Byte, _
                                     ByVal Direction As CryptoAction)

        Const ChunkSize As Integer = 4096
        ' VB array bounds are inclusive, so this buffer has 4097 elements; only the first
        ' ChunkSize of them are ever filled.
        Dim inBytes(ChunkSize) As Byte
        Dim Position As Long
        Dim FileLength As Long
        Dim BytesRead As Integer
        Dim cryptostream As CryptoStream = Nothing
        Dim rijn As RijndaelManaged = New RijndaelManaged()

        fsInput = New FileStream(strInputFile, FileMode.Open, FileAccess.Read)

        fsOutput = New FileStream(strOutputFile, FileMode.OpenOrCreate, FileAccess.Write)
        fsOutput.SetLength(0)

        Position = 0

        FileLength = fsInput.Length() 'Get the file's length

        Select Case Direction

            Case CryptoAction.ActionEncrypt

                cryptostream = New CryptoStream(fsOutput, rijn.CreateEncryptor(bytKey, bytIV), CryptoStreamMode.Write)

            Case CryptoAction.ActionDecrypt

                cryptostream = New CryptoStream(fsOutput, rijn.CreateDecryptor(bytKey, bytIV), CryptoStreamMode.Write)
        End Select

        ' Progress is counted in bytes actually read, so a short read just takes another pass.
        ' Example: a 10000-byte file is read as 4096, 4096 and 1808 bytes.
        Do While Position < FileLength
            BytesRead = fsInput.Read(inBytes, 0, ChunkSize)
            cryptostream.Write(inBytes, 0, BytesRead)
            Position = Position + BytesRead

        Loop

        ' Close writes the final padded block, or checks and strips the padding when decrypting,
        ' so it must come before the file streams close. A wrong key or IV usually surfaces here
        ' as a CryptographicException.
        cryptostream.Close()

        fsInput.Close()
        fsOutput.Close()

    End Sub

    ''' <summary>
    ''' Repaints every lab node from its database status and bookmark flag, then rebuilds expansion
    ''' around strparentnode and lab_name.
    ''' </summary>
    Public Sub procto_changeforecolor_oftreenode()

        Dim objjlevelnodes As TreeNodeCollection = Me.trlabexercise.Nodes
        Dim tnsubnode As TreeNode
        Dim strsubnode As String
        Dim intlabindex As Integer
        Dim stratt As String
        Dim strbuff As String = ""
        Dim objslntreenode As TreeNode

        For Each tnsubnode In objjlevelnodes
            For Each objsubnode As TreeNode In tnsubnode.Nodes

                strsubnode = objsubnode.Text
                strsubnode = Trim(strsubnode)

                ' Styling goes through SelectedNode, so the selection moves with every iteration
                ' and ends on the last lab unless the walk below moves it.
                trlabexercise.SelectedNode = objsubnode
                trlabexercise.ShowNodeToolTips = True

                intlabindex = fetch_labindexfor_labname(strsubnode)
                stratt = check_lab_attempted(intlabindex)

                If stratt = "lc" Then

                    trlabexercise.SelectedNode.ForeColor = Color.LightGreen
                    trlabexercise.SelectedNode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    trlabexercise.SelectedNode.ToolTipText = "Lab has been completed"

                ElseIf stratt = "la" Then

                    trlabexercise.SelectedNode.ToolTipText = "Lab attempted but not completed"
                    trlabexercise.SelectedNode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    trlabexercise.SelectedNode.ForeColor = Color.Orange

                ElseIf stratt = "lna" Then

                    trlabexercise.SelectedNode.ForeColor = Color.Black
                    trlabexercise.SelectedNode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    trlabexercise.SelectedNode.ToolTipText = "Lab not attempted"

                End If

                If check_lab_bookmarked(intlabindex) = True Then

                    trlabexercise.BeginUpdate()
                    trlabexercise.SelectedNode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    trlabexercise.SelectedNode.ToolTipText = "Lab bookmarked"
                    trlabexercise.EndUpdate()

                End If

            Next

        Next

        ' After collapsing, sections are visited in order. The section named strparentnode is
        ' selected and expanded, and the walk stops there. Each section before it collapses the
        ' current selection and searches its labs for lab_name, selecting the match.
        trlabexercise.CollapseAll()

        objslntreenode = New TreeNode

        For Each objslntreenode In trlabexercise.Nodes

            If (Trim(objslntreenode.Text) = Trim(strparentnode)) Then

                trlabexercise.SelectedNode = objslntreenode
                trlabexercise.SelectedNode.Expand()
                Exit For

            Else

                trlabexercise.SelectedNode.Collapse()

                For Each objslntreeind As TreeNode In objslntreenode.Nodes

                    strbuff = objslntreeind.Text
                    strbuff = Trim(strbuff)

                    If strbuff = lab_name Then

                        trlabexercise.SelectedNode = objslntreeind
                        trlabexercise.SelectedNode.Expand()
                        Exit For

                    End If

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' True when the row for intlabind has its ordinal-8 field set. No row gives False, because
    ''' blnbkstat starts False.
    ''' </summary>
    Private Function check_lab_bookmarked(ByVal intlabind As Integer) As Boolean

        Dim blnbkstat As Boolean

        Dim cmdchkbkstat As New OleDbCommand("select * from Lab_DemoExercises where labind=" & intlabind, con)
        Dim drchkbkstat As OleDbDataReader

        drchkbkstat = cmdchkbkstat.ExecuteReader

        If drchkbkstat.HasRows Then

            drchkbkstat.Read()

            blnbkstat = drchkbkstat(8)

        End If

        drchkbkstat.Close()

        If blnbkstat = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Looks up labind by exact lab name through a parameter, passing an empty string instead of
    ''' Nothing. Returns 0 when no row matches, and callers pass that 0 on to the other lookups.
    ''' </summary>
    Private Function fetch_labindexfor_labname(ByVal strsubnode As String) As Integer

        Dim intlabindex As Integer

        Dim cmdsubnode As New OleDbCommand("select labind from Lab_DemoExercises where labname=?", con)
        cmdsubnode.Parameters.AddWithValue("@labname", If(strsubnode, ""))
        Dim drsubnode As OleDbDataReader

        drsubnode = cmdsubnode.ExecuteReader

        If drsubnode.HasRows Then

            drsubnode.Read()

            intlabindex = drsubnode(0)

        End If

        drsubnode.Close()

        Return intlabindex

    End Function

    ''' <summary>
    ''' Turns the flags at ordinals 4 and 5 into a status code: both true gives lc, only ordinal 4
    ''' gives la, and neither gives lna. No row counts as neither, so it gives lna. Only ordinal 5
    ''' true matches no branch and returns Nothing, which the painters here treat as "leave the node
    ''' alone".
    ''' </summary>
    Private Function check_lab_attempted(ByVal intlabind As Integer) As String

        Dim blnlabattempted As Boolean
        Dim blnlabcompleted As Boolean
        Dim stratt As String

        Dim cmdlbatt As New OleDbCommand("select * from Lab_DemoExercises where labind=" & intlabind, con)
        Dim drlbatt As OleDbDataReader

        drlbatt = cmdlbatt.ExecuteReader

        If drlbatt.HasRows Then

            drlbatt.Read()
            blnlabattempted = drlbatt(4)
            blnlabcompleted = drlbatt(5)

        End If

        drlbatt.Close()

        If (blnlabattempted = True And blnlabcompleted = True) Then

            stratt = "lc"

        ElseIf (blnlabattempted = True And blnlabcompleted = False) Then

            stratt = "la"

        ElseIf (blnlabattempted = False And blnlabcompleted = False) Then

            stratt = "lna"

        End If

        Return stratt

    End Function

    ''' <summary>
    ''' Repaints the node of the lab loaded now (gintlabind). It then selects and expands the
    ''' section named strparentnode and collapses the selection while passing earlier sections.
    ''' </summary>
    Sub proctochange_forecolorof_particularnode()

        Dim objjlevelnodes As TreeNodeCollection = Me.trlabexercise.Nodes
        Dim tnsubnode As TreeNode
        Dim strsubnode As String = ""
        Dim stratt As String = ""
        Dim strbuffer As String
        Dim objslntreenode As TreeNode

        If gintlabind <> 0 Then

            For Each tnsubnode In objjlevelnodes
                strsubnode = tnsubnode.Text
                strsubnode = Trim(strsubnode)
                For Each objsubnode As TreeNode In tnsubnode.Nodes

                    strsubnode = objsubnode.Text
                    strsubnode = Trim(strsubnode)

                    ' Looked up again for each child, although the result depends only on
                    ' gintlabind.
                    strbuffer = fetchlabnameforlabind(gintlabind)
                    strbuffer = Trim(strbuffer)

                    If strsubnode = Trim(strbuffer) Then

                        stratt = check_lab_attempted(gintlabind)

                        If stratt = "lc" Then

                            objsubnode.ForeColor = Color.LightGreen
                            objsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            objsubnode.ToolTipText = "Lab has been completed"

                        ElseIf stratt = "la" Then

                            objsubnode.ToolTipText = "Lab attempted but not completed"
                            objsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            objsubnode.ForeColor = Color.Orange

                        ElseIf stratt = "lna" Then

                            objsubnode.ForeColor = Color.Black
                            objsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            objsubnode.ToolTipText = "Lab not attempted"

                        End If

                        If check_lab_bookmarked(gintlabind) Then

                            trlabexercise.BeginUpdate()
                            objsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                            objsubnode.ToolTipText = "Lab bookmarked"
                            trlabexercise.EndUpdate()

                        End If

                        objsubnode.Expand()

                        If objsubnode.IsSelected Then

                            trlabexercise.SelectedNode = Nothing

                        End If

                        Exit For

                    End If

                Next

            Next

        End If

        objslntreenode = New TreeNode

        For Each objslntreenode In trlabexercise.Nodes

            If (Trim(objslntreenode.Text) = Trim(strparentnode)) Then
                trlabexercise.SelectedNode = objslntreenode
                trlabexercise.SelectedNode.Expand()
                Exit For
            Else
                ' Guarded because the loop above may have set SelectedNode to Nothing.
                If trlabexercise.SelectedNode IsNot Nothing Then
                    trlabexercise.SelectedNode.Collapse()
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves progress for the loaded lab, then moves the manual to lab_name.
    ''' </summary>
    Private Sub mnuviewlab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuviewlab.Click

        save_labcompleted()
        View_LabManual()

    End Sub

    ''' <summary>
    ''' Loads lab_name into the simulator. The lab loaded before is saved and remembered as previous
    ''' first, unless it was just reset; in that case lab_reset is cleared for every row. A lab with
    ''' a last-attempted config opens that config. Otherwise the lab file listed in
    ''' loadlabs-demo.txt is copied and its tables are loaded, and an empty path means the demo
    ''' lacks the lab.
    ''' </summary>
    Private Sub mnuloadlab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuloadlab.Click

        Dim strlabpath As String = ""
        Dim tblname As String

        Me.TopMost = True

        If gintlabind <> 0 Then

            If Not checkfor_labreset() Then

                save_labcompleted()
                gintprevlabind = gintlabind

            Else

                gintprevlabind = 0
                gstrprevlabname = ""
                ' Resetting a lab sets lab_reset=yes; here the flag is cleared for all rows at
                ' once, so the next load saves progress normally.
                Dim cmdresetdef As New OleDbCommand("update Lab_DemoExercises set lab_reset=no", con)
                cmdresetdef.ExecuteNonQuery()

            End If


        End If

        gintlabcomplete = 0
        gblnlabsuccess = False

        intlabattemptedcnt = 0
        strtmpuserconsolecommands = ""

        strlabpath = ""
        frm_load_labs = True

        ' Both lookups are keyed on lab_name, so the tree click must have set it first.
        strlabpath = fetch_labpath_fromfile()

        gintlabind = functoret_labind_forlabname()

        Dim strattempted As String = functocheck_labattempted()

        If strattempted <> "" Then

            ' A new simulator form is created here but shown only when the flags allow it;
            ' lastattempted_configfile is called on it either way.
            Dim frmobjnew As New frmroutsim

            If mnulabmanual = True And from_exlabs = False Then

                from_exlabs = True

                frmobjnew.Show()

            End If

            View_LabManual()

            frmobjnew.lastattempted_configfile(strattempted)
            Me.TopMost = False

        Else

            If strlabpath = "" Then

                Me.TopMost = False
                MsgBox("Demo version doesn't support this lab")

                View_LabManual()

                gintlabind = 0

            Else

                If mnulabmanual = True And from_exlabs = False Then

                    from_exlabs = True

                    Dim frmobjnew As New frmroutsim
                    frmobjnew.Show()

                End If

                View_LabManual()

                proctochange_forecolorof_previousnode()

                net_des = ""

                ' No separator is added, so paths in loadlabs-demo.txt must begin with a
                ' backslash.
                strlabpath = App_path() & strlabpath
                ' The lab file is copied to the working config files, then its network diagram and
                ' table entries are read from the same file; load_tables1 needs the table name
                ' returned here.
                readfrom_exportedfile(strlabpath)
                fetch_netdgmpath_fromfile(strlabpath)
                tblname = fetch_tableentriesfrom_file(strlabpath)

                procto_delete_interface_holdtimetable()

                load_tables1(tblname)

                fetch_devicenames()
                fetch_deviceused_index()
                delete_tableentry()
                insert_deviceinfo_tostptable()
                add_interfaceinfo_ipv6table()
                add_interfaceinfo_dhcptable()

                ' Example: user_device "R1" gives cli_prompt "user@R1>" with mode "om".
                user_host = "user@" & user_device
                prompt = ">"
                cli_prompt = user_host & prompt
                mode = "om"
                cmd_banner = ""

                MsgBox("Lab has been loaded successfully to the simulator", MsgBoxStyle.Information)

                strlabpath = ""
                gblnopenexp = False

                frm_load_labs = True
                Me.TopMost = False

                ' Keep the earlier path when this lab did not set one, so the last non-empty value
                ' carries forward.
                If strjfilepath = "" Then

                    strjfilepath = prev_strjfilepath

                End If

                prev_strjfilepath = strjfilepath
                gstrprevlabname = lab_name

            End If

        End If

    End Sub

    ''' <summary>
    ''' True when the row for gintlabind has its ordinal-6 field set; mnuloadlab_Click uses this to
    ''' skip saving a lab that was just reset.
    ''' </summary>
    Private Function checkfor_labreset() As Boolean

        Dim blnresetdef As Boolean

        Dim cmdresetdefind As New OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, con)
        Dim drresetdefind As OleDbDataReader

        drresetdefind = cmdresetdefind.ExecuteReader

        If drresetdefind.HasRows Then

            drresetdefind.Read()
            blnresetdef = drresetdefind(6)

        End If

        drresetdefind.Close()

        If blnresetdef = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Empties interface_holdtime_pmt so rows left by the previous lab do not remain.
    ''' </summary>
    Private Sub procto_delete_interface_holdtimetable()

        Dim cmddtinfmnt As New OleDbCommand("delete * from interface_holdtime_pmt", con)
        cmddtinfmnt.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Copies the lab file line by line into four working config files in App_path(), overwriting
    ''' each of them. Each FreeFile call comes after the previous FileOpen, because FreeFile returns
    ''' the lowest unused number and would otherwise hand out the same number twice.
    ''' </summary>
    Private Sub readfrom_exportedfile(ByVal strfname As String)

        Dim objphdle As Integer
        Dim objphdle1 As Integer
        Dim objphdle2 As Integer
        Dim objphdle3 As Integer
        Dim objphdle4 As Integer
        Dim strbuff As String = ""

        objphdle = FreeFile()
        FileOpen(objphdle, strfname, OpenMode.Input)

        objphdle1 = FreeFile()
        FileOpen(objphdle1, App_path() & "\" & "jconfig_pmt.jcf", OpenMode.Output)

        objphdle2 = FreeFile()
        FileOpen(objphdle2, App_path() & "\" & "jconfig_tmp.jcf", OpenMode.Output)

        objphdle3 = FreeFile()
        FileOpen(objphdle3, App_path() & "\" & "jconfig_tmp1.jcf", OpenMode.Output)

        objphdle4 = FreeFile()
        FileOpen(objphdle4, App_path() & "\" & "jconfig_def.jcf", OpenMode.Output)

        Do While Not EOF(objphdle)

            strbuff = LineInput(objphdle)

            PrintLine(objphdle1, strbuff)
            PrintLine(objphdle2, strbuff)
            PrintLine(objphdle3, strbuff)
            PrintLine(objphdle4, strbuff)

        Loop

        FileClose(objphdle)
        FileClose(objphdle1)
        FileClose(objphdle2)
        FileClose(objphdle3)
        FileClose(objphdle4)

    End Sub

    ''' <summary>
    ''' Builds a fresh frmroutsim and writes the start banner into its console by clearing the text
    ''' and inserting at the selection; the form itself is not shown here.
    ''' </summary>
    Private Sub proctoset_txtcontents()

        Dim strsample As String
        Dim objfrmterm As New frmroutsim


        objfrmterm.txtconsole.Text = ""
        objfrmterm.txtconsole.SelectionStart = 0
        objfrmterm.txtconsole.SelectionLength = Len(frmroutsim.txtconsole.Text)
        strsample = "          The router simulator is a software-based tool provided for learning purpose." & vbCrLf & _
        "                                  Press " & Chr(34) & "Enter" & Chr(34) & " to start"
        objfrmterm.txtconsole.SelectedText = strsample
        objfrmterm.txtconsole.TabIndex = 1
        objfrmterm.txtconsole.Focus()

        objfrmterm.BringToFront()

    End Sub

    ''' <summary>
    ''' Searches loadlabs-demo.txt for a labname line equal to lab_name and returns the trimmed
    ''' value of the line right after it, whatever that line's key is. A blank line ends the search
    ''' with an empty result, so every entry must come before the first blank line.
    ''' </summary>
    Private Function fetch_labpath_fromfile() As String

        Dim strdatafname As String
        Dim intdatafind As Integer
        Dim strlabpath As String = ""
        Dim intindex As Integer = 0
        Dim intfind As Single = 0
        Dim strgetmnuname As String

        intdatafind = FreeFile()
        FileOpen(intdatafind, App_path() & "\" & "loadlabs-demo.txt", OpenMode.Input)

        Do While Not EOF(intdatafind)

            strdatafname = LineInput(intdatafind)

            If Trim(strdatafname) = "" Then

                strlabpath = ""

                FileClose(intdatafind)

                Return strlabpath

            Else

                Dim arraydata() As String

                ' Each non-blank line needs an "=", because both halves are read.
                arraydata = Split(strdatafname, "=")

                arraydata(0) = Trim(arraydata(0))
                arraydata(1) = Trim(arraydata(1))

                If arraydata(0) = "labname" Then

                    If arraydata(1) = lab_name Then

                        strdatafname = LineInput(intdatafind)
                        arraydata = Split(strdatafname, "=")
                        strlabpath = Trim(arraydata(1))

                        Exit Do

                    End If

                End If

            End If

        Loop

        FileClose(intdatafind)
        Return strlabpath

    End Function

    ''' <summary>
    ''' Same query as fetch_labindexfor_labname, but always for lab_name; it returns 0 when no row
    ''' matches.
    ''' </summary>
    Private Function functoret_labind_forlabname() As Integer

        Dim intlabind As Integer

        Dim cmdlabdemoexechk As New OleDbCommand("select labind from Lab_DemoExercises where labname=?", con)
        cmdlabdemoexechk.Parameters.AddWithValue("@labname", If(lab_name, ""))
        Dim drlabdemoexechk As OleDbDataReader

        drlabdemoexechk = cmdlabdemoexechk.ExecuteReader
        If drlabdemoexechk.HasRows Then

            drlabdemoexechk.Read()
            intlabind = drlabdemoexechk(0)

        End If

        drlabdemoexechk.Close()

        Return intlabind

    End Function

    ''' <summary>
    ''' Asks first, then deletes every saved config file before the update below overwrites the file
    ''' names with 'NA'. Swapping these steps would lose the names needed to find the files.
    ''' </summary>
    Private Sub mnuresetalllabs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuresetalllabs.Click

        If MsgBox("Do you want to reset all the labs?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then

            Me.TopMost = False
            Exit Sub

        End If

        proctodelete_configfiles()

        Dim cmdresetall As New OleDbCommand("update Lab_DemoExercises set last_attempted=No,lab_completed=No,lab_conf_filename='NA'", con)
        cmdresetall.ExecuteNonQuery()

        gintlabcomplete = 0
        gintlabind = 0
        gblnlabsuccess = False

        ' Clears the success flags in both answer tables, then repaints the whole tree.
        update_labanswers_todef()

        procto_changeforecolor_oftreenode()
        Me.TopMost = False


    End Sub

    ''' <summary>
    ''' Sets labsuccess and userans to no for every row of the two answer tables.
    ''' </summary>
    Public Sub update_labanswers_todef()

        Dim cmdansfiledef As New OleDbCommand("update Lab_DemoAnswers set labsuccess=no ", con)
        cmdansfiledef.ExecuteNonQuery()


        Dim cmdconsanscols As New OleDbCommand("update LabDemoConsole_Answers set userans=no", con)
        cmdconsanscols.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' For each row, deletes user_conf\&lt;name&gt; and the .tbl file that shares the part of the
    ''' name before the first dot. Example: "r1.jcf" removes user_conf\r1.jcf and user_conf\r1.tbl.
    ''' A NULL name is treated as "NA".
    ''' </summary>
    Private Sub proctodelete_configfiles()

        Dim objcmdconffname As OleDbCommand
        Dim objdrconffname As OleDbDataReader
        Dim strfname As String
        Dim strfname1 As String
        Dim stroname As String = ""
        Dim arraydev_conf() As String


        objcmdconffname = New OleDbCommand("select * from Lab_DemoExercises", con)
        objdrconffname = objcmdconffname.ExecuteReader

        Do While objdrconffname.Read

            strfname = IIf(IsDBNull(objdrconffname(7)) = True, "NA", objdrconffname(7))


            If strfname <> "" And strfname <> "NA" Then

                arraydev_conf = Split(strfname, ".")
                stroname = arraydev_conf(0)
                stroname = App_path() & "\" & "user_conf\" & stroname & ".tbl"

            End If

            strfname1 = App_path() & "\" & "user_conf\" & strfname

            If File.Exists(strfname1) Then
                File.Delete(strfname1)
            End If

            If File.Exists(stroname) Then
                File.Delete(stroname)
            End If

        Loop

        objdrconffname.Close()


    End Sub

    ''' <summary>
    ''' Branches on the menu caption set by trlabexercise_NodeMouseClick: either one lab or every
    ''' lab in the section strparentnode is reset. The wait cursor and TopMost are restored on every
    ''' path, including the cancelled ones.
    ''' </summary>
    Private Sub mnuresetlabs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuresetlabs.Click

        Dim intlabindex As Integer

        Me.Cursor = Cursors.WaitCursor

        If mnuresetlabs.Text = "Reset the lab to default values" Then

            intlabindex = fetch_labindexfor_labname(lab_name)

            If (MsgBox("Do you want to reset this lab?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then

                Me.Cursor = Cursors.Default
                Me.TopMost = False
                Exit Sub

            End If

            ' Delete the files before the row's lab_conf_filename is set to 'NA'.
            fetchconfig_filename_delete(intlabindex)

            ' lab_reset=yes tells mnuloadlab_Click not to save this lab's progress when another
            ' lab is loaded next.
            Dim cmdresetlab As New OleDbCommand("update Lab_DemoExercises set last_attempted=No,lab_completed=No,lab_reset=yes,lab_conf_filename='NA' where labind=" & intlabindex, con)
            cmdresetlab.ExecuteNonQuery()

            Dim cmdansfiledef As New OleDbCommand("update Lab_DemoAnswers set labsuccess=no where labind=" & intlabindex, con)
            cmdansfiledef.ExecuteNonQuery()

            Dim cmdconsanscols As New OleDbCommand("update LabDemoConsole_Answers set userans=no where labind=" & intlabindex, con)
            cmdconsanscols.ExecuteNonQuery()

            procto_changeforecolor_oftreenode()

            ' When the reset lab is the one loaded, the open simulator console is reset too;
            ' First() needs a frmroutsim to be open.
            If intlabindex = gintlabind Then

                If mnulabmanual = True And from_exlabs = False Then
                    Dim frmobj As New frmroutsim
                End If

                ' Resetting the loaded lab also resets the open console.
                Application.OpenForms.OfType(Of frmroutsim)().First().proctoreset_defvalues()
                View_LabManual()

                MsgBox("Lab has been reset to default values", MsgBoxStyle.OkOnly, "Reset Lab")

            Else

                MsgBox("Lab has been reset to default values", MsgBoxStyle.OkOnly, "Reset Lab")

            End If

            Me.TopMost = False
            Me.Cursor = Cursors.Default

        ElseIf mnuresetlabs.Text = "Reset all labs" Then

            If MsgBox("Do you want to reset all labs in this section ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Me.Cursor = Cursors.Default
                Me.TopMost = False
                Exit Sub
            End If

            proctoreset_labsinsection()
            procto_changeforecolor_oftreenode()
            Me.Cursor = Cursors.Default
            Me.TopMost = False

        End If


    End Sub

    ''' <summary>
    ''' Applies the single-lab reset of mnuresetlabs_Click to every child of the section named
    ''' strparentnode; each lab's files are deleted before its row is updated.
    ''' </summary>
    Private Sub proctoreset_labsinsection()

        Dim objjlevelnodes As TreeNode
        Dim tnsubnode As TreeNode
        Dim strsubnode As String = ""
        Dim strpnode As String = ""
        Dim intlabind As Integer = 0

        For Each objjlevelnodes In trlabexercise.Nodes

            If Trim(objjlevelnodes.Text) = Trim(strparentnode) Then

                strpnode = objjlevelnodes.Text
                strpnode = Trim(strpnode)

                For Each tnsubnode In objjlevelnodes.Nodes

                    strsubnode = tnsubnode.Text
                    strsubnode = Trim(strsubnode)
                    intlabind = fetch_labindexfor_labname(strsubnode)
                    fetchconfig_filename_delete(intlabind)

                    Dim cmdresetlab As New OleDbCommand("update Lab_DemoExercises set last_attempted=No,lab_completed=No,lab_reset=yes,lab_conf_filename='NA' where labind=" & intlabind, con)
                    cmdresetlab.ExecuteNonQuery()

                    Dim cmdansfiledef As New OleDbCommand("update Lab_DemoAnswers set labsuccess=no where labind=" & intlabind, con)
                    cmdansfiledef.ExecuteNonQuery()

                    Dim cmdconsanscols As New OleDbCommand("update LabDemoConsole_Answers set userans=no where labind=" & intlabind, con)
                    cmdconsanscols.ExecuteNonQuery()

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Deletes the saved config for one lab and its .tbl sibling. The row is read and the reader
    ''' closed before any file is touched. With no row, or a NULL or 'NA' name, no .tbl path is
    ''' built and only user_conf plus the name is checked.
    ''' </summary>
    Private Sub fetchconfig_filename_delete(ByVal intlabind As Integer)

        Dim objcmdconffname As OleDbCommand
        Dim objdrconffname As OleDbDataReader
        Dim strfname As String = ""
        Dim strfname1 As String
        Dim stroname As String = ""
        Dim arraydev_conf() As String

        objcmdconffname = New OleDbCommand("select * from Lab_DemoExercises where labind=" & intlabind, con)
        objdrconffname = objcmdconffname.ExecuteReader

        If objdrconffname.HasRows Then

            objdrconffname.Read()
            strfname = IIf(IsDBNull(objdrconffname(7)) = True, "NA", objdrconffname(7))

        End If

        objdrconffname.Close()

        If strfname <> "" And strfname <> "NA" Then

            arraydev_conf = Split(strfname, ".")
            stroname = arraydev_conf(0)
            stroname = App_path() & "\" & "user_conf\" & stroname & ".tbl"

        End If

        strfname1 = App_path() & "\" & "user_conf\" & strfname

        If File.Exists(strfname1) Then
            File.Delete(strfname1)
        End If

        If File.Exists(stroname) Then
            File.Delete(stroname)
        End If

    End Sub

    ''' <summary>
    ''' Branches on the caption set when the menu opened. The single-lab branches update the row for
    ''' lab_name and restyle its node; the section branches go through the two section helpers.
    ''' </summary>
    Private Sub mnubookmarklab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnubookmarklab.Click

        Dim intlabind As Integer
        Dim cmddemobookmark As OleDbCommand

        intlabind = fetch_labindexfor_labname(lab_name)

        If mnubookmarklab.Text = "Clear bookmark" Then

            If MsgBox("Do you want to clear the bookmark ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Me.TopMost = False
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            cmddemobookmark = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=no where labind=" & intlabind, con)
            cmddemobookmark.ExecuteNonQuery()

            update_nodefont_afterbookmark("cl")

            Me.TopMost = False

        ElseIf mnubookmarklab.Text = "Bookmark lab" Then

            cmddemobookmark = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=yes where labind=" & intlabind, con)
            cmddemobookmark.ExecuteNonQuery()

            update_nodefont_afterbookmark("bk")

            Me.TopMost = False

        ElseIf mnubookmarklab.Text = "Bookmark all labs" Then

            update_tablefor_bookmarked_section()

            Me.TopMost = False

        ElseIf mnubookmarklab.Text = "Clear all bookmarks" Then

            update_tablefor_clearedbookmarked_section()

            Me.TopMost = False

        End If

    End Sub

    ''' <summary>
    ''' Clears the bookmarks of every lab in section strparentnode and sets each node back to a
    ''' regular font; colours and tooltips are left as they were.
    ''' </summary>
    Private Sub update_tablefor_clearedbookmarked_section()

        Dim objjlevelnodes As TreeNode
        Dim tnsubnode As TreeNode
        Dim strsubnode As String = ""
        Dim strpnode As String = ""
        Dim intlabkndex As Integer = 0
        Dim cmdchckbookmark As OleDbCommand

        For Each objjlevelnodes In trlabexercise.Nodes

            If Trim(objjlevelnodes.Text) = Trim(strparentnode) Then

                strpnode = objjlevelnodes.Text
                strpnode = Trim(strpnode)

                For Each tnsubnode In objjlevelnodes.Nodes

                    strsubnode = tnsubnode.Text
                    strsubnode = Trim(strsubnode)

                    intlabkndex = fetch_labindexfor_labname(strsubnode)

                    cmdchckbookmark = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=no where labind=" & intlabkndex, con)
                    cmdchckbookmark.ExecuteNonQuery()

                    tnsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    objjlevelnodes.Expand()

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Bookmarks every lab in section strparentnode and makes each node bold; tooltips are not
    ''' changed.
    ''' </summary>
    Private Sub update_tablefor_bookmarked_section()

        Dim objjlevelnodes As TreeNode
        Dim tnsubnode As TreeNode
        Dim strsubnode As String = ""
        Dim strpnode As String = ""
        Dim intlabkndex As Integer = 0
        Dim cmdchckbookmark As OleDbCommand

        For Each objjlevelnodes In trlabexercise.Nodes

            If Trim(objjlevelnodes.Text) = Trim(strparentnode) Then

                strpnode = objjlevelnodes.Text
                strpnode = Trim(strpnode)

                For Each tnsubnode In objjlevelnodes.Nodes

                    strsubnode = tnsubnode.Text
                    strsubnode = Trim(strsubnode)

                    intlabkndex = fetch_labindexfor_labname(strsubnode)

                    cmdchckbookmark = New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=yes where labind=" & intlabkndex, con)
                    cmdchckbookmark.ExecuteNonQuery()

                    trlabexercise.BeginUpdate()
                    tnsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    trlabexercise.EndUpdate()

                    objjlevelnodes.Expand()

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Restyles the node named lab_name: "cl" gives a regular font and "bk" a bold one, while any
    ''' other value changes only expansion and selection. Exit For leaves only the inner loop, so
    ''' the same name in another section is also restyled.
    ''' </summary>
    Private Sub update_nodefont_afterbookmark(ByVal strtmpstat As String)

        Dim objjlevelnodes As TreeNode
        Dim tnsubnode As TreeNode
        Dim strsubnode As String = ""
        Dim strpnode As String = ""
        Dim intlabind As Integer = 0


        For Each objjlevelnodes In trlabexercise.Nodes


            For Each tnsubnode In objjlevelnodes.Nodes

                strsubnode = tnsubnode.Text
                strsubnode = Trim(strsubnode)
                If strsubnode = lab_name Then

                    If strtmpstat = "cl" Then

                        tnsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)

                    ElseIf strtmpstat = "bk" Then

                        trlabexercise.BeginUpdate()
                        tnsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        trlabexercise.EndUpdate()

                    End If

                    tnsubnode.Expand()

                    If tnsubnode.IsSelected Then
                        trlabexercise.SelectedNode = Nothing
                    End If

                    Exit For

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Clears every bookmark in the table and repaints the whole tree from it.
    ''' </summary>
    Private Sub mnuclearbookmarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuclearbookmarks.Click

        Dim cmdclbooksections As New OleDbCommand("update Lab_DemoExercises set lab_bookmarked=no", con)
        cmdclbooksections.ExecuteNonQuery()

        procto_changeforecolor_oftreenode()

        Me.TopMost = False

    End Sub

    ''' <summary>
    ''' Gives every lab node a bold or regular version of the tree's font according to its bookmark
    ''' flag, then expands only the sections that hold a bold lab. The first pass sets NodeFont on
    ''' every child, so the second pass never reads a missing font.
    ''' </summary>
    Private Sub mnuviewbookmarklabs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuviewbookmarklabs.Click

        Dim objjlevelnodes As TreeNodeCollection = Me.trlabexercise.Nodes
        Dim tnsubnode As TreeNode
        Dim strsubnode As String
        Dim intbkindex As Integer

        trlabexercise.CollapseAll()

        For Each tnsubnode In objjlevelnodes
            For Each objsubnode1 As TreeNode In tnsubnode.Nodes

                strsubnode = objsubnode1.Text
                strsubnode = Trim(strsubnode)
                trlabexercise.SelectedNode = objsubnode1
                trlabexercise.ShowNodeToolTips = True
                intbkindex = fetch_labindexfor_labname(strsubnode)
                If check_lab_bookmarked(intbkindex) = True Then
                    trlabexercise.SelectedNode.NodeFont = _
                                   New Font(Me.trlabexercise.Font, _
                                            FontStyle.Bold)
                Else
                    trlabexercise.SelectedNode.NodeFont = _
                                      New Font(Me.trlabexercise.Font, _
                                                FontStyle.Regular)
                End If

            Next

        Next

        trlabexercise.CollapseAll()

        For Each tnsubnode In objjlevelnodes
            For Each objsubnode1 As TreeNode In tnsubnode.Nodes

                If objsubnode1.NodeFont.Style = FontStyle.Bold Then

                    tnsubnode.Expand()
                    Exit For

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Runs when the File menu is clicked and enables its items from the table. Reset-all is
    ''' enabled when any row has ordinal 4 set, and the two bookmark items when any row has ordinal
    ''' 8 set. Each scan stops at the first true row, so the flag left after the loop is true only
    ''' if such a row was found; an empty table disables all three items.
    ''' </summary>
    Private Sub mnufile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnufile.Click

        Dim cmdreset As New OleDbCommand("select * from Lab_DemoExercises", con)
        Dim drreset As OleDbDataReader
        Dim blnrestattmpt As Boolean

        drreset = cmdreset.ExecuteReader

        Do While drreset.Read

            blnrestattmpt = drreset(4)

            If blnrestattmpt = True Then
                Exit Do
            End If

        Loop

        drreset.Close()

        Dim cmddemobook As New OleDbCommand("select * from Lab_DemoExercises", con)
        Dim drdemobook As OleDbDataReader
        Dim blnchkmarks As Boolean

        drdemobook = cmddemobook.ExecuteReader

        Do While drdemobook.Read

            blnchkmarks = drdemobook(8)

            If blnchkmarks = True Then
                Exit Do
            End If

        Loop

        drdemobook.Close()

        If blnrestattmpt = True Then

            mnuresetalllabs.Enabled = True

        Else

            mnuresetalllabs.Enabled = False

        End If

        If blnchkmarks = True Then

            mnuviewbookmarklabs.Enabled = True
            mnuclearbookmarks.Enabled = True

        Else

            mnuviewbookmarklabs.Enabled = False
            mnuclearbookmarks.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Repaints the node of gintprevlabind the same way proctochange_forecolorof_particularnode
    ''' paints the current lab, refreshing gstrprevlabname from the table on the way.
    ''' </summary>
    Private Sub proctochange_forcolorof_previousnode()

        Dim objjlevelnodes As TreeNodeCollection = Me.trlabexercise.Nodes
        Dim tnsubnode As TreeNode
        Dim strsubnode As String = ""
        Dim stratt As String = ""

        If gintprevlabind <> 0 Then

            For Each tnsubnode In objjlevelnodes
                strsubnode = tnsubnode.Text
                strsubnode = Trim(strsubnode)
                For Each objsubnode As TreeNode In tnsubnode.Nodes

                    strsubnode = objsubnode.Text
                    strsubnode = Trim(strsubnode)

                    gstrprevlabname = fetchlabnameforlabind(gintprevlabind)

                    If strsubnode = Trim(gstrprevlabname) Then

                        stratt = check_lab_attempted(gintprevlabind)

                        If stratt = "lc" Then

                            objsubnode.ForeColor = Color.LightGreen
                            objsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            objsubnode.ToolTipText = "Lab has been completed"

                        ElseIf stratt = "la" Then

                            objsubnode.ToolTipText = "Lab attempted but not completed"
                            objsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            objsubnode.ForeColor = Color.Orange

                        ElseIf stratt = "lna" Then

                            objsubnode.ForeColor = Color.Black
                            objsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                            objsubnode.ToolTipText = "Lab not attempted"

                        End If

                        If check_lab_bookmarked(gintprevlabind) Then

                            trlabexercise.BeginUpdate()
                            objsubnode.NodeFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                            objsubnode.ToolTipText = "Lab bookmarked"
                            trlabexercise.EndUpdate()

                        End If

                        objsubnode.Expand()

                        If objsubnode.IsSelected Then

                            trlabexercise.SelectedNode = Nothing

                        End If

                        Exit For

                    End If

                Next

            Next
        End If

        ' With no lab loaded now, the previous-lab pair is cleared so it is not repainted again.
        If gintlabind = 0 Then
            gintprevlabind = 0
            gstrprevlabname = ""
        End If

    End Sub

End Class
