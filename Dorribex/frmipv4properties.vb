' A partial Windows Forms dialog that declares DNS server entry controls (preferred and
' alternate), an automatic-DNS radio button, a drawn rectangle, and OK/Cancel buttons. Its
' constructor builds the controls through InitializeComponent, and Dispose releases the designer's
' component container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmipv4properties
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers elsewhere in the partial class attach to these controls with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents txtprefdns4 As System.Windows.Forms.TextBox
    Friend WithEvents txtprefdns1 As System.Windows.Forms.TextBox
    Friend WithEvents lblprefdns3 As System.Windows.Forms.Label
    Friend WithEvents lblprefdns1 As System.Windows.Forms.Label
    Friend WithEvents txtprefdns3 As System.Windows.Forms.TextBox
    Friend WithEvents txtprefdns2 As System.Windows.Forms.TextBox
    Friend WithEvents lblprefdns2 As System.Windows.Forms.Label
    Friend WithEvents lblaltdnsserver As System.Windows.Forms.Label
    Friend WithEvents lblprefdnsserver As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents optdnsserveraddauto As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' PowerPacks shapes such as RectangleShape1 draw only inside a ShapeContainer.
    ''' </summary>
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents RectangleShape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents butok As System.Windows.Forms.Button

    Dim blncon As Boolean
    ''' <summary>
    ''' Starting at "" keeps these strings from being Nothing before they are assigned.
    ''' </summary>
    Dim strdns1 As String = ""
    Dim strdns2 As String = ""

    ''' <summary>
    ''' InitializeComponent must run before any control is touched, because it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit dispose, not from the finalizer,
            ' and only when the container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placing this in Finally means the base form is still disposed even if
            ' components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
