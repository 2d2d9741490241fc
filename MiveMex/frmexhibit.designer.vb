<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmexhibit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmexhibit))
        Me.grpqid = New System.Windows.Forms.GroupBox()
        Me.lbltime = New System.Windows.Forms.Label()
        Me.lblqid = New System.Windows.Forms.Label()
        Me.lblquestid = New System.Windows.Forms.Label()
        Me.grpclose = New System.Windows.Forms.GroupBox()
        Me.butclose = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.picexhibit = New System.Windows.Forms.PictureBox()
        Me.grpqid.SuspendLayout()
        Me.grpclose.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.picexhibit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpqid
        '
        Me.grpqid.BackColor = System.Drawing.Color.GhostWhite
        Me.grpqid.Controls.Add(Me.lbltime)
        Me.grpqid.Controls.Add(Me.lblqid)
        Me.grpqid.Controls.Add(Me.lblquestid)
        Me.grpqid.Location = New System.Drawing.Point(3, 5)
        Me.grpqid.Name = "grpqid"
        Me.grpqid.Size = New System.Drawing.Size(763, 46)
        Me.grpqid.TabIndex = 0
        Me.grpqid.TabStop = False
        '
        'lbltime
        '
        Me.lbltime.AutoSize = True
        Me.lbltime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltime.Location = New System.Drawing.Point(674, 16)
        Me.lbltime.Name = "lbltime"
        Me.lbltime.Size = New System.Drawing.Size(39, 16)
        Me.lbltime.TabIndex = 2
        Me.lbltime.Text = "Time"
        '
        'lblqid
        '
        Me.lblqid.AutoSize = True
        Me.lblqid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblqid.Location = New System.Drawing.Point(101, 16)
        Me.lblqid.Name = "lblqid"
        Me.lblqid.Size = New System.Drawing.Size(31, 16)
        Me.lblqid.TabIndex = 1
        Me.lblqid.Text = "QID"
        '
        'lblquestid
        '
        Me.lblquestid.AutoSize = True
        Me.lblquestid.BackColor = System.Drawing.Color.GhostWhite
        Me.lblquestid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblquestid.Location = New System.Drawing.Point(14, 16)
        Me.lblquestid.Name = "lblquestid"
        Me.lblquestid.Size = New System.Drawing.Size(81, 16)
        Me.lblquestid.TabIndex = 0
        Me.lblquestid.Text = "Question Id :"
        '
        'grpclose
        '
        Me.grpclose.BackColor = System.Drawing.Color.GhostWhite
        Me.grpclose.Controls.Add(Me.butclose)
        Me.grpclose.Location = New System.Drawing.Point(8, 472)
        Me.grpclose.Name = "grpclose"
        Me.grpclose.Size = New System.Drawing.Size(758, 45)
        Me.grpclose.TabIndex = 1
        Me.grpclose.TabStop = False
        '
        'butclose
        '
        Me.butclose.AutoSize = True
        Me.butclose.BackColor = System.Drawing.SystemColors.Control
        Me.butclose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butclose.Location = New System.Drawing.Point(666, 10)
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(86, 29)
        Me.butclose.TabIndex = 0
        Me.butclose.Text = "&Close"
        Me.butclose.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.picexhibit)
        Me.Panel1.Location = New System.Drawing.Point(8, 57)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(758, 409)
        Me.Panel1.TabIndex = 4
        '
        'picexhibit
        '
        Me.picexhibit.Location = New System.Drawing.Point(13, 16)
        Me.picexhibit.Name = "picexhibit"
        Me.picexhibit.Size = New System.Drawing.Size(447, 325)
        Me.picexhibit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picexhibit.TabIndex = 0
        Me.picexhibit.TabStop = False
        '
        'frmexhibit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(784, 526)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.grpclose)
        Me.Controls.Add(Me.grpqid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmexhibit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exhibit"
        Me.grpqid.ResumeLayout(False)
        Me.grpqid.PerformLayout()
        Me.grpclose.ResumeLayout(False)
        Me.grpclose.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picexhibit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpqid As System.Windows.Forms.GroupBox
    Friend WithEvents grpclose As System.Windows.Forms.GroupBox
    Friend WithEvents lbltime As System.Windows.Forms.Label
    Friend WithEvents lblqid As System.Windows.Forms.Label
    Friend WithEvents lblquestid As System.Windows.Forms.Label
    Friend WithEvents butclose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents picexhibit As System.Windows.Forms.PictureBox
End Class
