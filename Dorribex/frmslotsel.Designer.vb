<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmslotsel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmslotsel))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblpimslotsel1 = New System.Windows.Forms.Label()
        Me.cmdok = New System.Windows.Forms.Button()
        Me.lblnote = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.GhostWhite
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblpimslotsel1)
        Me.Panel1.Location = New System.Drawing.Point(27, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(420, 417)
        Me.Panel1.TabIndex = 0
        '
        'lblpimslotsel1
        '
        Me.lblpimslotsel1.AutoSize = True
        Me.lblpimslotsel1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpimslotsel1.Location = New System.Drawing.Point(31, 10)
        Me.lblpimslotsel1.Name = "lblpimslotsel1"
        Me.lblpimslotsel1.Size = New System.Drawing.Size(46, 16)
        Me.lblpimslotsel1.TabIndex = 0
        Me.lblpimslotsel1.Text = "Label1"
        '
        'cmdok
        '
        Me.cmdok.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.Location = New System.Drawing.Point(355, 461)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.Size = New System.Drawing.Size(105, 27)
        Me.cmdok.TabIndex = 2
        Me.cmdok.Text = "OK"
        Me.cmdok.UseVisualStyleBackColor = True
        '
        'lblnote
        '
        Me.lblnote.AutoSize = True
        Me.lblnote.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.Location = New System.Drawing.Point(24, 461)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.Size = New System.Drawing.Size(33, 15)
        Me.lblnote.TabIndex = 3
        Me.lblnote.Text = "Note"
        '
        'frmslotsel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(488, 500)
        Me.Controls.Add(Me.lblnote)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmslotsel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Slot Selection"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdok As System.Windows.Forms.Button
    Friend WithEvents lblnote As System.Windows.Forms.Label
    Friend WithEvents lblpimslotsel1 As System.Windows.Forms.Label
End Class
