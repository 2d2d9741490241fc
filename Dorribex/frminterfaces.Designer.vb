<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frminterfaces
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
        Me.cmdclose = New System.Windows.Forms.Button()
        Me.cmdselect = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstFreeInterfaces = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'cmdclose
        '
        Me.cmdclose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdclose.Location = New System.Drawing.Point(199, 242)
        Me.cmdclose.Name = "cmdclose"
        Me.cmdclose.Size = New System.Drawing.Size(113, 34)
        Me.cmdclose.TabIndex = 15
        Me.cmdclose.Text = "&Cancel"
        Me.cmdclose.UseVisualStyleBackColor = True
        '
        'cmdselect
        '
        Me.cmdselect.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdselect.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdselect.Location = New System.Drawing.Point(318, 241)
        Me.cmdselect.Name = "cmdselect"
        Me.cmdselect.Size = New System.Drawing.Size(113, 34)
        Me.cmdselect.TabIndex = 16
        Me.cmdselect.Text = "Select && Close"
        Me.cmdselect.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial Narrow", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(33, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(374, 20)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Select the interface for which the Connection has to be established"
        '
        'lstFreeInterfaces
        '
        Me.lstFreeInterfaces.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFreeInterfaces.FormattingEnabled = True
        Me.lstFreeInterfaces.ItemHeight = 16
        Me.lstFreeInterfaces.Location = New System.Drawing.Point(37, 51)
        Me.lstFreeInterfaces.Name = "lstFreeInterfaces"
        Me.lstFreeInterfaces.Size = New System.Drawing.Size(382, 180)
        Me.lstFreeInterfaces.TabIndex = 18
        '
        'frminterfaces
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(463, 302)
        Me.ControlBox = False
        Me.Controls.Add(Me.lstFreeInterfaces)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdselect)
        Me.Controls.Add(Me.cmdclose)
        Me.Name = "frminterfaces"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Interfaces"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdclose As System.Windows.Forms.Button
    Friend WithEvents cmdselect As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstFreeInterfaces As System.Windows.Forms.ListBox
End Class
