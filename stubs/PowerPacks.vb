' Stand-in for Microsoft.VisualBasic.PowerPacks (the Visual Basic Power Packs shapes, not on this
' machine): Shape, LineShape, RectangleShape and ShapeContainer with the members the program calls.
' A ShapeContainer draws its shapes onto the control it is placed in, after that control's own
' painting, so the designer's links show as lines over the canvas.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Global.Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Private container As ShapeContainer
        Private blnvisible As Boolean = True
        Private clrborder As Color = Color.Black
        Private intwidth As Integer = 1

        Public Property Name As String

        Public Property BorderColor As Color
            Get
                Return clrborder
            End Get
            Set(ByVal value As Color)
                clrborder = value
                Invalidate()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return intwidth
            End Get
            Set(ByVal value As Integer)
                intwidth = value
                Invalidate()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return blnvisible
            End Get
            Set(ByVal value As Boolean)
                blnvisible = value
                Invalidate()
            End Set
        End Property

        Public Property Parent As ShapeContainer
            Get
                Return container
            End Get
            Set(ByVal value As ShapeContainer)
                If container IsNot Nothing Then container.Shapes.Remove(Me)
                If value IsNot Nothing Then value.Shapes.Add(Me)
            End Set
        End Property

        Friend Sub SetContainer(ByVal value As ShapeContainer)
            container = value
            Invalidate()
        End Sub

        ''' <summary>Draws this shape last among its container's shapes.</summary>
        Public Sub BringToFront()
            If container Is Nothing Then Return
            Dim c As ShapeContainer = container
            c.Shapes.Remove(Me)
            c.Shapes.Add(Me)
        End Sub

        Protected Sub Invalidate()
            If container IsNot Nothing Then container.InvalidateHost()
        End Sub

        Friend MustOverride Sub Draw(ByVal g As Graphics)
    End Class

    Public Class LineShape
        Inherits Shape
        Private intx1, inty1, intx2, inty2 As Integer

        Public Property X1 As Integer
            Get
                Return intx1
            End Get
            Set(ByVal value As Integer)
                intx1 = value
                Invalidate()
            End Set
        End Property

        Public Property Y1 As Integer
            Get
                Return inty1
            End Get
            Set(ByVal value As Integer)
                inty1 = value
                Invalidate()
            End Set
        End Property

        Public Property X2 As Integer
            Get
                Return intx2
            End Get
            Set(ByVal value As Integer)
                intx2 = value
                Invalidate()
            End Set
        End Property

        Public Property Y2 As Integer
            Get
                Return inty2
            End Get
            Set(ByVal value As Integer)
                inty2 = value
                Invalidate()
            End Set
        End Property

        Friend Overrides Sub Draw(ByVal g As Graphics)
            Using p As New Pen(BorderColor, BorderWidth)
                g.DrawLine(p, X1, Y1, X2, Y2)
            End Using
        End Sub
    End Class

    Public Class RectangleShape
        Inherits Shape
        ''' <summary>
        ''' Plain auto-properties: setting Location or Size does not invalidate the host, unlike the
        ''' other properties here and unlike the real RectangleShape, which redraws when it is moved
        ''' or resized.
        ''' </summary>
        Public Property Location As Point
        Public Property Size As Size

        Friend Overrides Sub Draw(ByVal g As Graphics)
            Using p As New Pen(BorderColor, BorderWidth)
                g.DrawRectangle(p, New Rectangle(Location, Size))
            End Using
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Shape)
        Private ReadOnly owner As ShapeContainer

        Friend Sub New(ByVal owner As ShapeContainer)
            Me.owner = owner
        End Sub

        Public Sub AddRange(ByVal shapes As Shape())
            For Each s As Shape In shapes
                Add(s)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Shape)
            MyBase.InsertItem(index, item)
            item.SetContainer(owner)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim item As Shape = Me(index)
            MyBase.RemoveItem(index)
            item.SetContainer(Nothing)
            owner.InvalidateHost()
        End Sub
    End Class

    ''' <summary>
    ''' Holds shapes and draws them on its parent control. The container itself takes no room and
    ''' no mouse input.
    ''' </summary>
    Public Class ShapeContainer
        Inherits Control
        Private host As Control

        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            Shapes = New ShapeCollection(Me)
            ' Hidden, so the shapes are painted onto the host through HostPaint; the real
            ' ShapeContainer is instead a visible control filling its parent and painting the
            ' shapes on itself.
            MyBase.Visible = False
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
            MyBase.OnParentChanged(e)
            If host IsNot Nothing Then
                RemoveHandler host.Paint, AddressOf HostPaint
                host.Invalidate()
            End If
            host = Parent
            If host IsNot Nothing Then
                AddHandler host.Paint, AddressOf HostPaint
                host.Invalidate()
            End If
        End Sub

        Friend Sub InvalidateHost()
            If host IsNot Nothing Then host.Invalidate()
        End Sub

        Private Sub HostPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            For Each s As Shape In Shapes
                If s.Visible Then s.Draw(e.Graphics)
            Next
        End Sub
    End Class
End Namespace
