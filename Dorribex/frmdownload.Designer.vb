<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmdownload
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
        Me.lblurl = New System.Windows.Forms.Label()
        Me.pbdownload = New System.Windows.Forms.ProgressBar()
        Me.cmdcancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblurl
        '
        Me.lblurl.Location = New System.Drawing.Point(12, 12)
        Me.lblurl.Name = "lblurl"
        Me.lblurl.Size = New System.Drawing.Size(360, 36)
        Me.lblurl.TabIndex = 0
        '
        'pbdownload
        '
        Me.pbdownload.Location = New System.Drawing.Point(12, 54)
        Me.pbdownload.Name = "pbdownload"
        Me.pbdownload.Size = New System.Drawing.Size(360, 23)
        Me.pbdownload.TabIndex = 1
        '
        'cmdcancel
        '
        Me.cmdcancel.Location = New System.Drawing.Point(259, 88)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.Size = New System.Drawing.Size(113, 24)
        Me.cmdcancel.TabIndex = 2
        Me.cmdcancel.Text = "&Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = True
        '
        'frmdownload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(384, 124)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.pbdownload)
        Me.Controls.Add(Me.lblurl)
        Me.Name = "frmdownload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Downloading Updates"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblurl As System.Windows.Forms.Label
    Friend WithEvents pbdownload As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdcancel As System.Windows.Forms.Button
End Class
