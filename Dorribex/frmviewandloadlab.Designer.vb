<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmviewandloadlab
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
        Me.lbllabname = New System.Windows.Forms.Label()
        Me.butviewlab = New System.Windows.Forms.Button()
        Me.butloadlab = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbllabname
        '
        Me.lbllabname.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllabname.Location = New System.Drawing.Point(12, 15)
        Me.lbllabname.Name = "lbllabname"
        Me.lbllabname.Size = New System.Drawing.Size(290, 40)
        Me.lbllabname.TabIndex = 2
        Me.lbllabname.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'butviewlab
        '
        Me.butviewlab.Location = New System.Drawing.Point(50, 68)
        Me.butviewlab.Name = "butviewlab"
        Me.butviewlab.Size = New System.Drawing.Size(100, 27)
        Me.butviewlab.TabIndex = 0
        Me.butviewlab.Text = "View Lab"
        Me.butviewlab.UseVisualStyleBackColor = True
        '
        'butloadlab
        '
        Me.butloadlab.Location = New System.Drawing.Point(165, 68)
        Me.butloadlab.Name = "butloadlab"
        Me.butloadlab.Size = New System.Drawing.Size(100, 27)
        Me.butloadlab.TabIndex = 1
        Me.butloadlab.Text = "Load Lab"
        Me.butloadlab.UseVisualStyleBackColor = True
        '
        'frmviewandloadlab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(314, 110)
        Me.Controls.Add(Me.butloadlab)
        Me.Controls.Add(Me.butviewlab)
        Me.Controls.Add(Me.lbllabname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmviewandloadlab"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lab"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbllabname As System.Windows.Forms.Label
    Friend WithEvents butviewlab As System.Windows.Forms.Button
    Friend WithEvents butloadlab As System.Windows.Forms.Button
End Class
