' Declares the controls and form-level state fields of the frmnetdes form, plus its constructor
' and disposal. The constructor builds the controls through InitializeComponent. Dispose releases
' the components container only on explicit disposal, then always lets the base Form finish its
' own cleanup.
Imports System
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.Devices
Imports System.Diagnostics
Imports System.Management
Imports System.Object
Imports System.Xml.XPath
Imports System.Data.SqlClient


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmnetdes
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind event handlers to these controls, and assigning a new
    ''' instance to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents treDevices As System.Windows.Forms.TreeView
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtnetdes As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents picnetwork As System.Windows.Forms.PictureBox
    Friend WithEvents popupmenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuconfdev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnudevprop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuremcon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuremdev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnunew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtnetlabel As System.Windows.Forms.TextBox
    Friend WithEvents panel_devicemodelinfo As System.Windows.Forms.Panel
    Friend WithEvents buthide As System.Windows.Forms.Button
    Friend WithEvents picdevmodel As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents lblnetworkdes As RichTextBox

    ''' <summary>
    ''' Until assigned, these form-level fields keep their defaults: Booleans start False, Integers
    ''' 0, and arrays and object references Nothing.
    ''' </summary>
    Dim nodeclick As Boolean
    Dim picedit As Boolean
    Dim blncancelclk As Boolean
    Dim mnusave_file As Boolean
    Dim init_txtclk As Boolean
    Dim init_txtclk1 As Boolean
    ''' <summary>
    ''' useddev is declared without bounds, so it stays Nothing until it is sized with ReDim or
    ''' assigned, and indexing it before then throws.
    ''' </summary>
    Dim useddev(,) As String
    Dim dv As Integer
    Dim r As Integer
    Dim s As Integer
    Dim p As Integer
    Dim linex As Integer
    Dim liney As Integer
    Dim dbclickx As Integer
    Dim dbclicky As Integer
    Dim conmove As Boolean
    Dim picdrag As Boolean
    Dim line_draw As Boolean
    Dim line_startx As Integer
    Dim line_starty As Integer
    Dim picmove As Boolean
    Dim seldev As String
    Dim strico As String = ""
    Dim pic_refresh As Boolean
    Dim rec As Integer
    Dim pre_dev_num As Integer
    Dim dragdevice As String
    Dim strint_text() As String
    ''' <summary>
    ''' Line1 and ShapeCon are Public, so code outside the form can read or replace them. A
    ''' LineShape only draws once it is parented to a ShapeContainer.
    ''' </summary>
    Public Line1() As LineShape
    Public ShapeCon As ShapeContainer
    Dim localmouseposition As Point
    Dim cntdev As Integer
    Dim cntline As Integer
    Dim host_name() As String
    Dim dev_modelname() As String
    Dim strdevmodelimgpath As String
    Dim strdevmodeldescription As String
    Private Const SC_RESTORE As Int32 = 0
    ''' <summary>
    ''' WM_SIZE is the Windows message sent after a window's size changes, and SIZE_MINIMIZED and
    ''' SIZE_MAXIMIZED are the values its wParam carries for those two cases.
    ''' </summary>
    Private Const WM_SIZE As Int32 = &H5
    Private Const SIZE_MINIMIZED As Int32 = 1
    Private Const SIZE_MAXIMIZED As Int32 = 2

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' disposing is False on the finalizer path, where managed objects must not be touched,
            ' and the Nothing check covers a form that has no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
