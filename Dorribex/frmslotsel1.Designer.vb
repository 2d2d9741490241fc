<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmslotsel1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmslotsel1))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.grpxpim = New System.Windows.Forms.GroupBox()
        Me.grpgpim = New System.Windows.Forms.GroupBox()
        Me.lblpimslotsel1 = New System.Windows.Forms.Label()
        Me.grppim = New System.Windows.Forms.GroupBox()
        Me.lblnote = New System.Windows.Forms.Label()
        Me.butselandclose = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.GhostWhite
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.grpxpim)
        Me.Panel1.Controls.Add(Me.grpgpim)
        Me.Panel1.Controls.Add(Me.lblpimslotsel1)
        Me.Panel1.Controls.Add(Me.grppim)
        Me.Panel1.Location = New System.Drawing.Point(19, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(739, 294)
        Me.Panel1.TabIndex = 2
        '
        'grpxpim
        '
        Me.grpxpim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpxpim.Location = New System.Drawing.Point(490, 49)
        Me.grpxpim.Name = "grpxpim"
        Me.grpxpim.Size = New System.Drawing.Size(231, 217)
        Me.grpxpim.TabIndex = 5
        Me.grpxpim.TabStop = False
        Me.grpxpim.Text = "XPIM Slot Selection"
        '
        'grpgpim
        '
        Me.grpgpim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpgpim.Location = New System.Drawing.Point(250, 49)
        Me.grpgpim.Name = "grpgpim"
        Me.grpgpim.Size = New System.Drawing.Size(234, 217)
        Me.grpgpim.TabIndex = 3
        Me.grpgpim.TabStop = False
        Me.grpgpim.Text = "GPIM SlotSelection"
        '
        'lblpimslotsel1
        '
        Me.lblpimslotsel1.AutoSize = True
        Me.lblpimslotsel1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpimslotsel1.Location = New System.Drawing.Point(21, 14)
        Me.lblpimslotsel1.Name = "lblpimslotsel1"
        Me.lblpimslotsel1.Size = New System.Drawing.Size(46, 16)
        Me.lblpimslotsel1.TabIndex = 4
        Me.lblpimslotsel1.Text = "Label1"
        '
        'grppim
        '
        Me.grppim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grppim.Location = New System.Drawing.Point(14, 49)
        Me.grppim.Name = "grppim"
        Me.grppim.Size = New System.Drawing.Size(230, 217)
        Me.grppim.TabIndex = 2
        Me.grppim.TabStop = False
        Me.grppim.Text = "PIMSlot selection "
        '
        'lblnote
        '
        Me.lblnote.AutoSize = True
        Me.lblnote.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.Location = New System.Drawing.Point(18, 319)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.Size = New System.Drawing.Size(33, 15)
        Me.lblnote.TabIndex = 5
        Me.lblnote.Text = "Note"
        '
        'butselandclose
        '
        Me.butselandclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butselandclose.Location = New System.Drawing.Point(643, 316)
        Me.butselandclose.Name = "butselandclose"
        Me.butselandclose.Size = New System.Drawing.Size(115, 27)
        Me.butselandclose.TabIndex = 6
        Me.butselandclose.Text = "Select && Close"
        Me.butselandclose.UseVisualStyleBackColor = True
        '
        'frmslotsel1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(770, 424)
        Me.Controls.Add(Me.butselandclose)
        Me.Controls.Add(Me.lblnote)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmslotsel1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Slot Selection"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grpxpim As System.Windows.Forms.GroupBox
    Friend WithEvents grpgpim As System.Windows.Forms.GroupBox
    Friend WithEvents lblpimslotsel1 As System.Windows.Forms.Label
    Friend WithEvents grppim As System.Windows.Forms.GroupBox
    Friend WithEvents lblnote As System.Windows.Forms.Label
    Friend WithEvents butselandclose As System.Windows.Forms.Button
End Class
