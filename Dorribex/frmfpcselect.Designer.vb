<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmfpcselect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmfpcselect))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblpicslotsel = New System.Windows.Forms.Label()
        Me.grpfpc2 = New System.Windows.Forms.GroupBox()
        Me.grpfpc1 = New System.Windows.Forms.GroupBox()
        Me.butselandclose = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.GhostWhite
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblpicslotsel)
        Me.Panel1.Controls.Add(Me.grpfpc2)
        Me.Panel1.Controls.Add(Me.grpfpc1)
        Me.Panel1.Location = New System.Drawing.Point(31, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(563, 411)
        Me.Panel1.TabIndex = 0
        '
        'lblpicslotsel
        '
        Me.lblpicslotsel.AutoSize = True
        Me.lblpicslotsel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpicslotsel.Location = New System.Drawing.Point(14, 13)
        Me.lblpicslotsel.Name = "lblpicslotsel"
        Me.lblpicslotsel.Size = New System.Drawing.Size(0, 16)
        Me.lblpicslotsel.TabIndex = 2
        '
        'grpfpc2
        '
        Me.grpfpc2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpfpc2.Location = New System.Drawing.Point(292, 94)
        Me.grpfpc2.Name = "grpfpc2"
        Me.grpfpc2.Size = New System.Drawing.Size(253, 278)
        Me.grpfpc2.TabIndex = 1
        Me.grpfpc2.TabStop = False
        Me.grpfpc2.Text = "PIC Slot selection for FPC1"
        '
        'grpfpc1
        '
        Me.grpfpc1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpfpc1.Location = New System.Drawing.Point(33, 95)
        Me.grpfpc1.Name = "grpfpc1"
        Me.grpfpc1.Size = New System.Drawing.Size(253, 278)
        Me.grpfpc1.TabIndex = 0
        Me.grpfpc1.TabStop = False
        Me.grpfpc1.Text = "PIC Slot selection for FPC0"
        '
        'butselandclose
        '
        Me.butselandclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butselandclose.Location = New System.Drawing.Point(479, 429)
        Me.butselandclose.Name = "butselandclose"
        Me.butselandclose.Size = New System.Drawing.Size(115, 27)
        Me.butselandclose.TabIndex = 1
        Me.butselandclose.Text = "Select && Close"
        Me.butselandclose.UseVisualStyleBackColor = True
        '
        'frmfpcselect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(615, 468)
        Me.Controls.Add(Me.butselandclose)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmfpcselect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FPC selection"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents butselandclose As System.Windows.Forms.Button
    Friend WithEvents grpfpc2 As System.Windows.Forms.GroupBox
    Friend WithEvents grpfpc1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblpicslotsel As System.Windows.Forms.Label
End Class
