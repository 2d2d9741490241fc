<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmmode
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
        Me.rdopractice = New System.Windows.Forms.RadioButton()
        Me.rdoexam = New System.Windows.Forms.RadioButton()
        Me.rdoreview = New System.Windows.Forms.RadioButton()
        Me.rdoprevreport = New System.Windows.Forms.RadioButton()
        Me.lblqid = New System.Windows.Forms.Label()
        Me.cboqid = New System.Windows.Forms.ComboBox()
        Me.butopen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rdopractice
        '
        Me.rdopractice.AutoSize = True
        Me.rdopractice.Checked = True
        Me.rdopractice.Location = New System.Drawing.Point(24, 20)
        Me.rdopractice.Name = "rdopractice"
        Me.rdopractice.TabIndex = 0
        Me.rdopractice.TabStop = True
        Me.rdopractice.Text = "&Practice mode"
        '
        'rdoexam
        '
        Me.rdoexam.AutoSize = True
        Me.rdoexam.Location = New System.Drawing.Point(24, 46)
        Me.rdoexam.Name = "rdoexam"
        Me.rdoexam.TabIndex = 1
        Me.rdoexam.Text = "&Exam mode"
        '
        'rdoreview
        '
        Me.rdoreview.AutoSize = True
        Me.rdoreview.Location = New System.Drawing.Point(24, 72)
        Me.rdoreview.Name = "rdoreview"
        Me.rdoreview.TabIndex = 2
        Me.rdoreview.Text = "&Review answers"
        '
        'rdoprevreport
        '
        Me.rdoprevreport.AutoSize = True
        Me.rdoprevreport.Location = New System.Drawing.Point(24, 98)
        Me.rdoprevreport.Name = "rdoprevreport"
        Me.rdoprevreport.TabIndex = 3
        Me.rdoprevreport.Text = "Previous re&port"
        Me.rdoprevreport.Visible = False
        '
        'lblqid
        '
        Me.lblqid.AutoSize = True
        Me.lblqid.Location = New System.Drawing.Point(24, 136)
        Me.lblqid.Name = "lblqid"
        Me.lblqid.Text = "Question Id :"
        '
        'cboqid
        '
        Me.cboqid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboqid.Location = New System.Drawing.Point(110, 132)
        Me.cboqid.Name = "cboqid"
        Me.cboqid.Size = New System.Drawing.Size(80, 21)
        Me.cboqid.TabIndex = 4
        '
        'butopen
        '
        Me.butopen.Location = New System.Drawing.Point(210, 130)
        Me.butopen.Name = "butopen"
        Me.butopen.Size = New System.Drawing.Size(75, 25)
        Me.butopen.TabIndex = 5
        Me.butopen.Text = "&Open"
        '
        'frmmode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(310, 176)
        Me.Controls.Add(Me.rdopractice)
        Me.Controls.Add(Me.rdoexam)
        Me.Controls.Add(Me.rdoreview)
        Me.Controls.Add(Me.rdoprevreport)
        Me.Controls.Add(Me.lblqid)
        Me.Controls.Add(Me.cboqid)
        Me.Controls.Add(Me.butopen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmmode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exam Simulator Mode"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rdopractice As System.Windows.Forms.RadioButton
    Friend WithEvents rdoexam As System.Windows.Forms.RadioButton
    Friend WithEvents rdoreview As System.Windows.Forms.RadioButton
    Friend WithEvents rdoprevreport As System.Windows.Forms.RadioButton
    Friend WithEvents lblqid As System.Windows.Forms.Label
    Friend WithEvents cboqid As System.Windows.Forms.ComboBox
    Friend WithEvents butopen As System.Windows.Forms.Button
End Class
