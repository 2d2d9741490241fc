<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' command_complete resets this to an empty string at the start of every call.
    ''' </summary>
    Dim cmd_response As String
    ''' <summary>
    ''' Holds the second-level outcome: an empty string once a level 2 row matches, otherwise
    ''' "Command Not Found" or "Ambigiuos Command". On the ambiguous path command_complete returns
    ''' Nothing, so this field is the only record of the result.
    ''' </summary>
    Dim cmd_status As String
    ''' <summary>
    ''' VB array bounds are inclusive: 26 slots, indices 0 to 25. cmdindex, cmd_smae_hier and
    ''' blnLeafStmt share the same bound.
    ''' </summary>
    Dim commands(25) As String
    ''' <summary>
    ''' Slot 0 gets the cmd_index of the matched commands1 row and slot 1 that of the commands2 row.
    ''' The deeper queries paste these values into their SQL text as the parent filter. If slot 0
    ''' holds 7, commands2 is searched only under the row whose cmd_index is 7.
    ''' </summary>
    Dim cmdindex(25) As Integer
    ''' <summary>
    ''' Stays Nothing until assigned, so check it before reading its length.
    ''' </summary>
    Dim cmd_typed_split() As String
    ''' <summary>
    ''' command_complete sets this only when the typed text contains a space. When it has none, the
    ''' value from the previous call is left in place.
    ''' </summary>
    Dim cmd_typed_words As Integer
    ''' <summary>
    ''' When this equals "edit", rows with leaf_stmt set give "Command Not Found" instead of the
    ''' completed word. In om mode it becomes "omcmd".
    ''' </summary>
    Dim cmd_edit As String
    Dim ping_host As Boolean
    Dim cmd_smae_hier(25) As Boolean
    Dim blnLeafStmt(25) As Boolean
    ''' <summary>
    ''' Four slots, indices 0 to 3.
    ''' </summary>
    Dim routvbles(3) As String
    Dim intHierMinInd As Integer
    Dim statementpathcheck As Boolean
    Dim ping_res_display As Boolean
    Dim telnet_res_display As Boolean
    Dim des_ip As String
    Dim tel_dot_num As Integer
    Dim tel_dot_max As Integer
    Dim configured As Boolean
    Dim cmds_show() As String
    Dim Hlp_CmdMid As Boolean
    Dim cmd_help As String
    Dim cmdhis_time() As String
    Dim cmdhis() As String
    Dim blnCommited As Boolean
    Dim config_load As Boolean
    Dim up_config As Boolean
    Dim cmd_banner_backup As String
    Dim from_up As Boolean
    Dim from_down As Boolean
    Dim del_response As Boolean
    Dim src_dev As String
    Dim ip_next As String
    Dim ip_prev As String
    Dim ip_current As String
    Dim currentip_index As Integer
    Dim path_intiindex As Integer
    Dim all_paths() As String
    Dim all_paths_ind() As String
    Dim src_ipaddress() As String
    Dim path() As String
    Dim used_ip() As String
    Dim temp_path() As String
    Dim path_exists As Boolean
    Dim IpAddress() As String
    Dim leaset_path_end As Integer
    ''' <summary>
    ''' Five slots, indices 0 to 4.
    ''' </summary>
    Dim top_levelcmds(4) As String
    Dim stripaddarr() As String
    Dim deviceinfoarr() As String
    Dim stripvaddr As String
    Dim strentaddr As String
    Dim prflen As Integer
    Dim ipv6ping As Boolean
    Dim in_check As Boolean
    Dim source_ip As String
    Friend strconsoleres1 As String

    ''' <summary>
    ''' It is not docked, so it keeps its fixed 131 by 7 size inside its 15 px row.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    Friend WithEvents lbltime As System.Windows.Forms.Label
    Friend WithEvents lbldate As System.Windows.Forms.Label
    Friend WithEvents lblconsole As System.Windows.Forms.Label
    Friend WithEvents cmdexpfile As System.Windows.Forms.Button
    Friend WithEvents cmdsaveconf As System.Windows.Forms.Button
    Friend WithEvents cmdloadconfig As System.Windows.Forms.Button
    Friend WithEvents cmdnetwdgm As System.Windows.Forms.Button
    Friend WithEvents cmdlabmanual As System.Windows.Forms.Button
    Friend WithEvents cmdexit As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Unlike tmrPingDisplay, no Interval is set, so it keeps the Timer default of 100 ms and
    ''' starts disabled.
    ''' </summary>
    Friend WithEvents tmrTimeDisplay As System.Windows.Forms.Timer
    ''' <summary>
    ''' Not enabled in the designer; once started it ticks every 1000 ms.
    ''' </summary>
    Friend WithEvents tmrPingDisplay As System.Windows.Forms.Timer
    ''' <summary>
    ''' It fills row 3, the only percent row, so it takes the height the six fixed rows leave over.
    ''' That is 617 minus 292, or 325, and less the 3 px top and bottom margins gives 319.
    ''' AcceptsTab keeps the Tab key in the box instead of moving focus.
    ''' </summary>
    Friend WithEvents txtconsole As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbllabsteps As System.Windows.Forms.Label
    Friend WithEvents lblnote As System.Windows.Forms.Label
    ''' <summary>
    ''' Declared without WithEvents, so these cannot use Handles clauses; their events need
    ''' AddHandler. They stay Nothing until sized with ReDim.
    ''' </summary>
    Dim txtlabsteps() As System.Windows.Forms.Label
    Dim txtincsteps() As System.Windows.Forms.TextBox
    Dim lblincsteps() As System.Windows.Forms.Label

    ''' <summary>
    ''' Every control field is Nothing until InitializeComponent returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base form dispose even if releasing the components throws.
        Try
            ' components owns ToolTip1 and both timers, so disposing it stops them. It is Nothing
            ' only if InitializeComponent never ran.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmroutsim))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblnote = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbllabsteps = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.panelnavbut = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdexpfile = New System.Windows.Forms.Button()
        Me.cmdsaveconf = New System.Windows.Forms.Button()
        Me.cmdloadconfig = New System.Windows.Forms.Button()
        Me.cmdnetwdgm = New System.Windows.Forms.Button()
        Me.cmdlabmanual = New System.Windows.Forms.Button()
        Me.cmdexit = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbltime = New System.Windows.Forms.Label()
        Me.lbldate = New System.Windows.Forms.Label()
        Me.lblconsole = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.txtconsole = New System.Windows.Forms.RichTextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrTimeDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPingDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelnavbut.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblnote, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.panelnavbut, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressBar1, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtconsole, 0, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(733, 617)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lblnote
        '
        Me.lblnote.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblnote.AutoSize = True
        Me.lblnote.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.Location = New System.Drawing.Point(3, 600)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.Size = New System.Drawing.Size(490, 14)
        Me.lblnote.TabIndex = 9
        Me.lblnote.Text = "Note: Commands like Configure,commit and exit may or may not be considered in the" & _
    " progressbar"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.lbllabsteps)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 535)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(727, 59)
        Me.Panel2.TabIndex = 7
        '
        'lbllabsteps
        '
        Me.lbllabsteps.AutoSize = True
        Me.lbllabsteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllabsteps.Location = New System.Drawing.Point(3, 9)
        Me.lbllabsteps.Name = "lbllabsteps"
        Me.lbllabsteps.Size = New System.Drawing.Size(119, 16)
        Me.lbllabsteps.TabIndex = 7
        Me.lbllabsteps.Text = "Lab Progress Bar :"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 4)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(727, 102)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'panelnavbut
        '
        Me.panelnavbut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelnavbut.Controls.Add(Me.TableLayoutPanel2)
        Me.panelnavbut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelnavbut.Location = New System.Drawing.Point(3, 114)
        Me.panelnavbut.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.panelnavbut.Name = "panelnavbut"
        Me.panelnavbut.Size = New System.Drawing.Size(727, 39)
        Me.panelnavbut.TabIndex = 2
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 6
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 146.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 126.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 108.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 119.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdexpfile, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdsaveconf, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdloadconfig, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdnetwdgm, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdlabmanual, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdexit, 5, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(725, 37)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'cmdexpfile
        '
        Me.cmdexpfile.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdexpfile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdexpfile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdexpfile.Location = New System.Drawing.Point(3, 4)
        Me.cmdexpfile.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdexpfile.Name = "cmdexpfile"
        Me.cmdexpfile.Size = New System.Drawing.Size(139, 28)
        Me.cmdexpfile.TabIndex = 2
        Me.cmdexpfile.Text = "&Open Exported file"
        Me.ToolTip1.SetToolTip(Me.cmdexpfile, "Use this option to open a file" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "that has been exported " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "previously us" & _
                "ing Network" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Designer.")
        Me.cmdexpfile.UseVisualStyleBackColor = False
        '
        'cmdsaveconf
        '
        Me.cmdsaveconf.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdsaveconf.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdsaveconf.Location = New System.Drawing.Point(150, 4)
        Me.cmdsaveconf.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdsaveconf.Name = "cmdsaveconf"
        Me.cmdsaveconf.Size = New System.Drawing.Size(104, 28)
        Me.cmdsaveconf.TabIndex = 3
        Me.cmdsaveconf.Text = "&Save Config"
        Me.ToolTip1.SetToolTip(Me.cmdsaveconf, "Use this option to save the configuration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for use at a later stag" & _
                "e.")
        Me.cmdsaveconf.UseVisualStyleBackColor = True
        '
        'cmdloadconfig
        '
        Me.cmdloadconfig.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdloadconfig.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdloadconfig.Location = New System.Drawing.Point(262, 4)
        Me.cmdloadconfig.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdloadconfig.Name = "cmdloadconfig"
        Me.cmdloadconfig.Size = New System.Drawing.Size(107, 28)
        Me.cmdloadconfig.TabIndex = 4
        Me.cmdloadconfig.Text = "&Load Config"
        Me.ToolTip1.SetToolTip(Me.cmdloadconfig, "Use this option for loading a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "previously saved configuration.")
        Me.cmdloadconfig.UseVisualStyleBackColor = True
        '
        'cmdnetwdgm
        '
        Me.cmdnetwdgm.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdnetwdgm.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdnetwdgm.Location = New System.Drawing.Point(375, 4)
        Me.cmdnetwdgm.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdnetwdgm.Name = "cmdnetwdgm"
        Me.cmdnetwdgm.Size = New System.Drawing.Size(120, 28)
        Me.cmdnetwdgm.TabIndex = 5
        Me.cmdnetwdgm.Text = "N/W &Diagram"
        Me.ToolTip1.SetToolTip(Me.cmdnetwdgm, "Displays the network diagram " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "being used.")
        Me.cmdnetwdgm.UseVisualStyleBackColor = True
        '
        'cmdlabmanual
        '
        Me.cmdlabmanual.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdlabmanual.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdlabmanual.Location = New System.Drawing.Point(501, 4)
        Me.cmdlabmanual.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdlabmanual.Name = "cmdlabmanual"
        Me.cmdlabmanual.Size = New System.Drawing.Size(102, 28)
        Me.cmdlabmanual.TabIndex = 6
        Me.cmdlabmanual.Text = "Lab &Manual"
        Me.ToolTip1.SetToolTip(Me.cmdlabmanual, "Use this option to load a lab exercise. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note that any unsaved configuration" & _
                " will be lost.")
        Me.cmdlabmanual.UseVisualStyleBackColor = True
        '
        'cmdexit
        '
        Me.cmdexit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmdexit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdexit.Location = New System.Drawing.Point(609, 4)
        Me.cmdexit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdexit.Name = "cmdexit"
        Me.cmdexit.Size = New System.Drawing.Size(111, 28)
        Me.cmdexit.TabIndex = 7
        Me.cmdexit.Text = "E&xit"
        Me.ToolTip1.SetToolTip(Me.cmdexit, "This will exit JUNOS simulator and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "return to the parent window.")
        Me.cmdexit.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lbltime)
        Me.Panel1.Controls.Add(Me.lbldate)
        Me.Panel1.Controls.Add(Me.lblconsole)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 161)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(727, 27)
        Me.Panel1.TabIndex = 3
        '
        'lbltime
        '
        Me.lbltime.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbltime.AutoSize = True
        Me.lbltime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltime.Location = New System.Drawing.Point(627, 6)
        Me.lbltime.Name = "lbltime"
        Me.lbltime.Size = New System.Drawing.Size(33, 16)
        Me.lbltime.TabIndex = 0
        Me.lbltime.Text = "time"
        '
        'lbldate
        '
        Me.lbldate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbldate.AutoSize = True
        Me.lbldate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldate.Location = New System.Drawing.Point(385, 6)
        Me.lbldate.Name = "lbldate"
        Me.lbldate.Size = New System.Drawing.Size(35, 16)
        Me.lbldate.TabIndex = 0
        Me.lbldate.Text = "date"
        '
        'lblconsole
        '
        Me.lblconsole.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblconsole.AutoSize = True
        Me.lblconsole.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblconsole.Location = New System.Drawing.Point(61, 6)
        Me.lblconsole.Name = "lblconsole"
        Me.lblconsole.Size = New System.Drawing.Size(55, 16)
        Me.lblconsole.TabIndex = 0
        Me.lblconsole.Text = "Console"
        Me.ToolTip1.SetToolTip(Me.lblconsole, " ")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(3, 521)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(131, 7)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 3
        '
        'txtconsole
        '
        Me.txtconsole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtconsole.AcceptsTab = True
        Me.txtconsole.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtconsole.Location = New System.Drawing.Point(3, 195)
        Me.txtconsole.Name = "txtconsole"
        Me.txtconsole.Size = New System.Drawing.Size(727, 319)
        Me.txtconsole.TabIndex = 4
        Me.txtconsole.Text = ""
        Me.txtconsole.WordWrap = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 1000
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.OwnerDraw = True
        Me.ToolTip1.ReshowDelay = 100
        '
        'tmrPingDisplay
        '
        Me.tmrPingDisplay.Interval = 1000
        '
        'frmroutsim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(733, 617)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmroutsim"
        Me.Text = "Network Simulator"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelnavbut.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Its seven rows run top to bottom: picture, buttons, date and time bar, console, progress
    ''' bar, lab steps panel and note.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents panelnavbut As System.Windows.Forms.Panel
    ''' <summary>
    ''' Its six fixed columns add up to 725 px, exactly its own width, so widening any button column
    ''' pushes the last one out of view.
    ''' </summary>
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
