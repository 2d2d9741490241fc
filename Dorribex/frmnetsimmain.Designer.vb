<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmnetsimmain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmnetsimmain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnusim = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunetsim = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunetsimgui = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnubackuplabconf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurestorelabconf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunetdesmain = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunetdes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumanuals = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunetess = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnucont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnudiscl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnureg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuabout = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.butrestorelabconf = New System.Windows.Forms.Button()
        Me.butbackuplabconf = New System.Windows.Forms.Button()
        Me.butopennetsimconsole = New System.Windows.Forms.Button()
        Me.butnetworkdes = New System.Windows.Forms.Button()
        Me.butnetworkess = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.butopennetsimgui = New System.Windows.Forms.Button()
        Me.butexit = New System.Windows.Forms.Button()
        Me.buthelp = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Btn4 = New System.Windows.Forms.Button()
        Me.Btn3 = New System.Windows.Forms.Button()
        Me.Btn2 = New System.Windows.Forms.Button()
        Me.Btn1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lbltemptext = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblmainfeatures = New System.Windows.Forms.Label()
        Me.lblrecentupdates = New System.Windows.Forms.Label()
        Me.lblrecentupdates1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblmainfeatures1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.popupmenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnucontents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnudisclaimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuregister = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuabt = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.popupmenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnusim, Me.mnunetdesmain, Me.mnumanuals, Me.mnuhelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(767, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnusim
        '
        Me.mnusim.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnunetsim, Me.mnunetsimgui, Me.mnubackuplabconf, Me.mnurestorelabconf, Me.mnuexit})
        Me.mnusim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnusim.Name = "mnusim"
        Me.mnusim.Size = New System.Drawing.Size(128, 20)
        Me.mnusim.Text = "&Network Simulator"
        '
        'mnunetsim
        '
        Me.mnunetsim.Name = "mnunetsim"
        Me.mnunetsim.Size = New System.Drawing.Size(323, 22)
        Me.mnunetsim.Text = "Open Network Simulator (Console based)"
        '
        'mnunetsimgui
        '
        Me.mnunetsimgui.Name = "mnunetsimgui"
        Me.mnunetsimgui.Size = New System.Drawing.Size(323, 22)
        Me.mnunetsimgui.Text = "Open Network Simulator (GUI based)"
        '
        'mnubackuplabconf
        '
        Me.mnubackuplabconf.Name = "mnubackuplabconf"
        Me.mnubackuplabconf.Size = New System.Drawing.Size(323, 22)
        Me.mnubackuplabconf.Text = "Backup Labconfiguration"
        '
        'mnurestorelabconf
        '
        Me.mnurestorelabconf.Name = "mnurestorelabconf"
        Me.mnurestorelabconf.Size = New System.Drawing.Size(323, 22)
        Me.mnurestorelabconf.Text = "Restore Labconfiguration"
        '
        'mnuexit
        '
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.Size = New System.Drawing.Size(323, 22)
        Me.mnuexit.Text = "Exit"
        '
        'mnunetdesmain
        '
        Me.mnunetdesmain.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnunetdes})
        Me.mnunetdesmain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnunetdesmain.Name = "mnunetdesmain"
        Me.mnunetdesmain.Size = New System.Drawing.Size(127, 20)
        Me.mnunetdesmain.Text = "&Network Designer"
        '
        'mnunetdes
        '
        Me.mnunetdes.Name = "mnunetdes"
        Me.mnunetdes.Size = New System.Drawing.Size(219, 22)
        Me.mnunetdes.Text = "Open Network Designer"
        '
        'mnumanuals
        '
        Me.mnumanuals.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnunetess})
        Me.mnumanuals.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnumanuals.Name = "mnumanuals"
        Me.mnumanuals.Size = New System.Drawing.Size(152, 20)
        Me.mnumanuals.Text = "Networking Essentials"
        '
        'mnunetess
        '
        Me.mnunetess.Name = "mnunetess"
        Me.mnunetess.Size = New System.Drawing.Size(291, 22)
        Me.mnunetess.Text = "Open Networking Essentials (Notes)"
        '
        'mnuhelp
        '
        Me.mnuhelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnucont, Me.mnudiscl, Me.mnureg, Me.mnuabout})
        Me.mnuhelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuhelp.Name = "mnuhelp"
        Me.mnuhelp.Size = New System.Drawing.Size(49, 20)
        Me.mnuhelp.Text = "Help"
        '
        'mnucont
        '
        Me.mnucont.Name = "mnucont"
        Me.mnucont.Size = New System.Drawing.Size(140, 22)
        Me.mnucont.Text = "Contents"
        '
        'mnudiscl
        '
        Me.mnudiscl.Name = "mnudiscl"
        Me.mnudiscl.Size = New System.Drawing.Size(140, 22)
        Me.mnudiscl.Text = "Disclaimer"
        '
        'mnureg
        '
        Me.mnureg.Name = "mnureg"
        Me.mnureg.Size = New System.Drawing.Size(140, 22)
        Me.mnureg.Text = "Register"
        '
        'mnuabout
        '
        Me.mnuabout.Name = "mnuabout"
        Me.mnuabout.Size = New System.Drawing.Size(140, 22)
        Me.mnuabout.Text = "About"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 290.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 235.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 2, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 24)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(767, 585)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel1.SetColumnSpan(Me.PictureBox1, 3)
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(761, 104)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.TableLayoutPanel4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 113)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(284, 469)
        Me.Panel3.TabIndex = 4
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.butrestorelabconf, 0, 6)
        Me.TableLayoutPanel4.Controls.Add(Me.butbackuplabconf, 0, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.butopennetsimconsole, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.butnetworkdes, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.butnetworkess, 0, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.butopennetsimgui, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.butexit, 0, 8)
        Me.TableLayoutPanel4.Controls.Add(Me.buthelp, 0, 7)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 9
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 42.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(284, 559)
        Me.TableLayoutPanel4.TabIndex = 1
        '
        'butrestorelabconf
        '
        Me.butrestorelabconf.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butrestorelabconf.Location = New System.Drawing.Point(3, 240)
        Me.butrestorelabconf.Name = "butrestorelabconf"
        Me.butrestorelabconf.Size = New System.Drawing.Size(275, 33)
        Me.butrestorelabconf.TabIndex = 14
        Me.butrestorelabconf.Text = "Restore Labconfiguration"
        Me.ToolTip1.SetToolTip(Me.butrestorelabconf, "Allows to restore lab configuration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from previous backup file.")
        Me.butrestorelabconf.UseVisualStyleBackColor = True
        '
        'butbackuplabconf
        '
        Me.butbackuplabconf.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butbackuplabconf.Location = New System.Drawing.Point(3, 201)
        Me.butbackuplabconf.Name = "butbackuplabconf"
        Me.butbackuplabconf.Size = New System.Drawing.Size(275, 33)
        Me.butbackuplabconf.TabIndex = 11
        Me.butbackuplabconf.Text = "Backup Labconfiguration"
        Me.ToolTip1.SetToolTip(Me.butbackuplabconf, "Allows to take full backup" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of Lab configuration.")
        Me.butbackuplabconf.UseVisualStyleBackColor = True
        '
        'butopennetsimconsole
        '
        Me.butopennetsimconsole.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butopennetsimconsole.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butopennetsimconsole.Location = New System.Drawing.Point(4, 45)
        Me.butopennetsimconsole.Name = "butopennetsimconsole"
        Me.butopennetsimconsole.Size = New System.Drawing.Size(275, 33)
        Me.butopennetsimconsole.TabIndex = 0
        Me.butopennetsimconsole.Text = "Open Network Simulator (Console based)"
        Me.ToolTip1.SetToolTip(Me.butopennetsimconsole, "Opens a Lab Simulator console window," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "which may consist of a network" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of routers , switches and workstations" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Several labs are also available" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butopennetsimconsole.UseVisualStyleBackColor = True
        '
        'butnetworkdes
        '
        Me.butnetworkdes.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butnetworkdes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butnetworkdes.Location = New System.Drawing.Point(4, 123)
        Me.butnetworkdes.Name = "butnetworkdes"
        Me.butnetworkdes.Size = New System.Drawing.Size(275, 33)
        Me.butnetworkdes.TabIndex = 2
        Me.butnetworkdes.Text = "Open Network Designer"
        Me.ToolTip1.SetToolTip(Me.butnetworkdes, "Opens Network Designer window" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "wherein you can design your own network" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "consisting of J-series and M-series routers" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and EX-series switches." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butnetworkdes.UseVisualStyleBackColor = True
        '
        'butnetworkess
        '
        Me.butnetworkess.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butnetworkess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butnetworkess.Location = New System.Drawing.Point(4, 162)
        Me.butnetworkess.Name = "butnetworkess"
        Me.butnetworkess.Size = New System.Drawing.Size(275, 33)
        Me.butnetworkess.TabIndex = 3
        Me.butnetworkess.Text = "Open Networking Ess (Notes)"
        Me.ToolTip1.SetToolTip(Me.butnetworkess, "Opens networking essentials manual." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "It consists of important information" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "useful for beginners" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butnetworkess.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Green
        Me.Label3.Location = New System.Drawing.Point(3, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(129, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Starts Here -->"
        '
        'butopennetsimgui
        '
        Me.butopennetsimgui.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butopennetsimgui.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butopennetsimgui.Location = New System.Drawing.Point(4, 84)
        Me.butopennetsimgui.Name = "butopennetsimgui"
        Me.butopennetsimgui.Size = New System.Drawing.Size(275, 33)
        Me.butopennetsimgui.TabIndex = 1
        Me.butopennetsimgui.Text = "Open Network Simulator (GUI based)"
        Me.ToolTip1.SetToolTip(Me.butopennetsimgui, "Opens a Lab Simulator GUI window," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "which may consist of a network" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of routers , switches and workstations" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Several labs are also available" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butopennetsimgui.UseVisualStyleBackColor = True
        '
        'butexit
        '
        Me.butexit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butexit.Location = New System.Drawing.Point(3, 318)
        Me.butexit.Name = "butexit"
        Me.butexit.Size = New System.Drawing.Size(275, 33)
        Me.butexit.TabIndex = 4
        Me.butexit.Text = "Exit"
        Me.ToolTip1.SetToolTip(Me.butexit, "Exits the application")
        Me.butexit.UseVisualStyleBackColor = True
        '
        'buthelp
        '
        Me.buthelp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.buthelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buthelp.Location = New System.Drawing.Point(4, 279)
        Me.buthelp.Name = "buthelp"
        Me.buthelp.Size = New System.Drawing.Size(275, 33)
        Me.buthelp.TabIndex = 7
        Me.buthelp.Text = "Help"
        Me.buthelp.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.TableLayoutPanel3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(293, 113)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(236, 469)
        Me.Panel4.TabIndex = 5
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Label5, 0, 5)
        Me.TableLayoutPanel3.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel6, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Label2, 0, 4)
        Me.TableLayoutPanel3.Controls.Add(Me.PictureBox2, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lbltemptext, 0, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 6
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 113.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(234, 467)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.Label5, 3)
        Me.Label5.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 354)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(226, 105)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.Label4, 3)
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 40)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Important features at a glance"
        '
        'Panel6
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.Panel6, 3)
        Me.Panel6.Controls.Add(Me.Btn4)
        Me.Panel6.Controls.Add(Me.Btn3)
        Me.Panel6.Controls.Add(Me.Btn2)
        Me.Panel6.Controls.Add(Me.Btn1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(3, 291)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(228, 25)
        Me.Panel6.TabIndex = 6
        '
        'Btn4
        '
        Me.Btn4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn4.BackColor = System.Drawing.Color.White
        Me.Btn4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn4.Location = New System.Drawing.Point(79, 3)
        Me.Btn4.Name = "Btn4"
        Me.Btn4.Size = New System.Drawing.Size(19, 13)
        Me.Btn4.TabIndex = 9
        Me.Btn4.UseVisualStyleBackColor = False
        '
        'Btn3
        '
        Me.Btn3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn3.BackColor = System.Drawing.Color.White
        Me.Btn3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn3.Location = New System.Drawing.Point(54, 3)
        Me.Btn3.Name = "Btn3"
        Me.Btn3.Size = New System.Drawing.Size(19, 13)
        Me.Btn3.TabIndex = 8
        Me.Btn3.UseVisualStyleBackColor = False
        '
        'Btn2
        '
        Me.Btn2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn2.BackColor = System.Drawing.Color.White
        Me.Btn2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn2.Location = New System.Drawing.Point(29, 3)
        Me.Btn2.Name = "Btn2"
        Me.Btn2.Size = New System.Drawing.Size(19, 13)
        Me.Btn2.TabIndex = 7
        Me.Btn2.UseVisualStyleBackColor = False
        '
        'Btn1
        '
        Me.Btn1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn1.BackColor = System.Drawing.Color.Green
        Me.Btn1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn1.Location = New System.Drawing.Point(4, 3)
        Me.Btn1.Name = "Btn1"
        Me.Btn1.Size = New System.Drawing.Size(19, 13)
        Me.Btn1.TabIndex = 6
        Me.Btn1.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label2.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.Label2, 3)
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 320)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(228, 32)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Copyright © 2023 CalsaTo.com. All rights reserved         Version 4.7.0"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Snow
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(48, 94)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(148, 191)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'lbltemptext
        '
        Me.lbltemptext.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbltemptext.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.lbltemptext, 3)
        Me.lbltemptext.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltemptext.Location = New System.Drawing.Point(4, 59)
        Me.lbltemptext.Name = "lbltemptext"
        Me.lbltemptext.Size = New System.Drawing.Size(225, 32)
        Me.lbltemptext.TabIndex = 5
        Me.lbltemptext.Text = "Network Simulator Console based"
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(535, 113)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(229, 469)
        Me.Panel5.TabIndex = 6
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblmainfeatures, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblrecentupdates, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblrecentupdates1, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lblmainfeatures1, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 221.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 275.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(227, 467)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'lblmainfeatures
        '
        Me.lblmainfeatures.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblmainfeatures.AutoSize = True
        Me.lblmainfeatures.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmainfeatures.Location = New System.Drawing.Point(3, 9)
        Me.lblmainfeatures.Name = "lblmainfeatures"
        Me.lblmainfeatures.Size = New System.Drawing.Size(106, 16)
        Me.lblmainfeatures.TabIndex = 0
        Me.lblmainfeatures.Text = "Main Features"
        '
        'lblrecentupdates
        '
        Me.lblrecentupdates.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblrecentupdates.AutoSize = True
        Me.lblrecentupdates.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblrecentupdates.Location = New System.Drawing.Point(3, 265)
        Me.lblrecentupdates.Name = "lblrecentupdates"
        Me.lblrecentupdates.Size = New System.Drawing.Size(120, 16)
        Me.lblrecentupdates.TabIndex = 3
        Me.lblrecentupdates.Text = "Recent Updates"
        '
        'lblrecentupdates1
        '
        Me.lblrecentupdates1.AutoSize = True
        Me.lblrecentupdates1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblrecentupdates1.Location = New System.Drawing.Point(3, 291)
        Me.lblrecentupdates1.Name = "lblrecentupdates1"
        Me.lblrecentupdates1.Size = New System.Drawing.Size(221, 176)
        Me.lblrecentupdates1.TabIndex = 5
        Me.lblrecentupdates1.Text = resources.GetString("lblrecentupdates1.Text")
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 568)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Version 2.1.0"
        Me.Label1.Visible = False
        '
        'lblmainfeatures1
        '
        Me.lblmainfeatures1.AutoSize = True
        Me.lblmainfeatures1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmainfeatures1.Location = New System.Drawing.Point(3, 35)
        Me.lblmainfeatures1.Name = "lblmainfeatures1"
        Me.lblmainfeatures1.Size = New System.Drawing.Size(220, 176)
        Me.lblmainfeatures1.TabIndex = 4
        Me.lblmainfeatures1.Text = resources.GetString("lblmainfeatures1.Text")
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'Timer1
        '
        '
        'Timer2
        '
        '
        'popupmenu
        '
        Me.popupmenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnucontents, Me.mnudisclaimer, Me.mnuregister, Me.mnuabt})
        Me.popupmenu.Name = "popupmenu"
        Me.popupmenu.Size = New System.Drawing.Size(130, 92)
        '
        'mnucontents
        '
        Me.mnucontents.Name = "mnucontents"
        Me.mnucontents.Size = New System.Drawing.Size(129, 22)
        Me.mnucontents.Text = "Contents"
        '
        'mnudisclaimer
        '
        Me.mnudisclaimer.Name = "mnudisclaimer"
        Me.mnudisclaimer.Size = New System.Drawing.Size(129, 22)
        Me.mnudisclaimer.Text = "Disclaimer"
        '
        'mnuregister
        '
        Me.mnuregister.Name = "mnuregister"
        Me.mnuregister.Size = New System.Drawing.Size(129, 22)
        Me.mnuregister.Text = "Register"
        '
        'mnuabt
        '
        Me.mnuabt.Name = "mnuabt"
        Me.mnuabt.Size = New System.Drawing.Size(129, 22)
        Me.mnuabt.Text = "About"
        '
        'frmnetsimmain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(767, 609)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(783, 647)
        Me.Name = "frmnetsimmain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Network Simulator"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.popupmenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnusim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnunetsim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuexit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnunetdesmain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnunetdes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnumanuals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnunetess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuhelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnucont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnudiscl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnureg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuabout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnunetsimgui As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butopennetsimconsole As System.Windows.Forms.Button
    Friend WithEvents butnetworkdes As System.Windows.Forms.Button
    Friend WithEvents butnetworkess As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents butopennetsimgui As System.Windows.Forms.Button
    Friend WithEvents butexit As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblmainfeatures As System.Windows.Forms.Label
    Friend WithEvents lblrecentupdates As System.Windows.Forms.Label
    Friend WithEvents lblrecentupdates1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblmainfeatures1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lbltemptext As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Btn4 As System.Windows.Forms.Button
    Friend WithEvents Btn3 As System.Windows.Forms.Button
    Friend WithEvents Btn2 As System.Windows.Forms.Button
    Friend WithEvents Btn1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents buthelp As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents popupmenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnucontents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnudisclaimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuregister As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuabt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnubackuplabconf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnurestorelabconf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents butbackuplabconf As System.Windows.Forms.Button
    Friend WithEvents butrestorelabconf As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
