<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmexnetsim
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmexnetsim))
        Me.butexit = New System.Windows.Forms.Button()
        Me.butnext = New System.Windows.Forms.Button()
        Me.butback = New System.Windows.Forms.Button()
        Me.panelexnetsim = New System.Windows.Forms.Panel()
        Me.rdoexsim = New System.Windows.Forms.RadioButton()
        Me.rdonetsim = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.panelexnetsim.SuspendLayout()
        Me.SuspendLayout()
        '
        'butexit
        '
        Me.butexit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butexit.AutoSize = True
        Me.butexit.BackColor = System.Drawing.SystemColors.Control
        Me.butexit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butexit.Location = New System.Drawing.Point(262, 197)
        Me.butexit.MinimumSize = New System.Drawing.Size(97, 29)
        Me.butexit.Name = "butexit"
        Me.butexit.Size = New System.Drawing.Size(97, 30)
        Me.butexit.TabIndex = 25
        Me.butexit.Text = "E&xit"
        Me.butexit.UseVisualStyleBackColor = False
        '
        'butnext
        '
        Me.butnext.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butnext.AutoSize = True
        Me.butnext.BackColor = System.Drawing.SystemColors.Control
        Me.butnext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butnext.Location = New System.Drawing.Point(365, 197)
        Me.butnext.MinimumSize = New System.Drawing.Size(97, 29)
        Me.butnext.Name = "butnext"
        Me.butnext.Size = New System.Drawing.Size(97, 30)
        Me.butnext.TabIndex = 24
        Me.butnext.Text = "&Next"
        Me.butnext.UseVisualStyleBackColor = False
        '
        'butback
        '
        Me.butback.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butback.AutoSize = True
        Me.butback.BackColor = System.Drawing.SystemColors.Control
        Me.butback.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butback.Location = New System.Drawing.Point(155, 197)
        Me.butback.MinimumSize = New System.Drawing.Size(97, 29)
        Me.butback.Name = "butback"
        Me.butback.Size = New System.Drawing.Size(97, 30)
        Me.butback.TabIndex = 23
        Me.butback.Text = "&Back"
        Me.butback.UseVisualStyleBackColor = False
        '
        'panelexnetsim
        '
        Me.panelexnetsim.BackColor = System.Drawing.Color.GhostWhite
        Me.panelexnetsim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelexnetsim.Controls.Add(Me.rdoexsim)
        Me.panelexnetsim.Controls.Add(Me.rdonetsim)
        Me.panelexnetsim.Location = New System.Drawing.Point(63, 72)
        Me.panelexnetsim.Name = "panelexnetsim"
        Me.panelexnetsim.Size = New System.Drawing.Size(399, 109)
        Me.panelexnetsim.TabIndex = 22
        '
        'rdoexsim
        '
        Me.rdoexsim.AutoSize = True
        Me.rdoexsim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoexsim.Location = New System.Drawing.Point(91, 70)
        Me.rdoexsim.Name = "rdoexsim"
        Me.rdoexsim.Size = New System.Drawing.Size(200, 20)
        Me.rdoexsim.TabIndex = 1
        Me.rdoexsim.TabStop = True
        Me.rdoexsim.Text = "ZenreMex™ Exam Sim for JNCIA"
        Me.rdoexsim.UseVisualStyleBackColor = True
        '
        'rdonetsim
        '
        Me.rdonetsim.AutoSize = True
        Me.rdonetsim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdonetsim.Location = New System.Drawing.Point(91, 29)
        Me.rdonetsim.Name = "rdonetsim"
        Me.rdonetsim.Size = New System.Drawing.Size(184, 20)
        Me.rdonetsim.TabIndex = 0
        Me.rdonetsim.TabStop = True
        Me.rdonetsim.Text = "ZenreMex™ NetSim for JNCIA"
        Me.rdonetsim.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(477, 32)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Do you want to launch Network Simulator or Exam Simulator. Please choose the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "requ" & _
            "ired option and  click Next"
        '
        'frmexnetsim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(521, 264)
        Me.Controls.Add(Me.butexit)
        Me.Controls.Add(Me.butnext)
        Me.Controls.Add(Me.butback)
        Me.Controls.Add(Me.panelexnetsim)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmexnetsim"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exam Simulator/Network simulator"
        Me.panelexnetsim.ResumeLayout(False)
        Me.panelexnetsim.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butexit As System.Windows.Forms.Button
    Friend WithEvents butnext As System.Windows.Forms.Button
    Friend WithEvents butback As System.Windows.Forms.Button
    Friend WithEvents panelexnetsim As System.Windows.Forms.Panel
    Friend WithEvents rdoexsim As System.Windows.Forms.RadioButton
    Friend WithEvents rdonetsim As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
