<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmhtmlflashcard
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtexpln = New System.Windows.Forms.TextBox()
        Me.butclose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtexpln
        '
        Me.txtexpln.BackColor = System.Drawing.Color.Snow
        Me.txtexpln.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtexpln.Multiline = True
        Me.txtexpln.Name = "txtexpln"
        Me.txtexpln.ReadOnly = True
        Me.txtexpln.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtexpln.TabIndex = 0
        '
        'butclose
        '
        Me.butclose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butclose.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(480, 27)
        Me.butclose.TabIndex = 1
        Me.butclose.Text = "&Close"
        '
        'frmhtmlflashcard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 240)
        Me.CancelButton = Me.butclose
        Me.Controls.Add(Me.txtexpln)
        Me.Controls.Add(Me.butclose)
        Me.Name = "frmhtmlflashcard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Flash Card"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtexpln As System.Windows.Forms.TextBox
    Friend WithEvents butclose As System.Windows.Forms.Button
End Class
