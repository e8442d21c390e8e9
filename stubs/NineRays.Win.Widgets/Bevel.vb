' Stand-in for the third-party NineRays.Win.Widgets library, written for this project from the
' way the project's code calls it: the frame every widget draws round itself, and the shapes.
Imports System.Drawing.Drawing2D

' The code also sets the plain numbers 3 (on a run-time switch) and 6 (on a run-time light); they
' are Plain and Sunken, the frames of the designer-made switch and light that these copy.
Public Enum BevelStyle As Integer
    None = 0
    Rectangle = 1
    Lowered = 2
    Plain = 3
    Etched = 4
    Ice = 5
    Sunken = 6
    Hardware = 7
End Enum

Public Enum ShapeKinds As Integer
    Rectangle = 0
    Oval = 1
    Diamond = 2
    Flag = 3
End Enum

''' <summary>The frame of a widget; its members are set in place and the widget repaints.</summary>
Public Class Bevel
    Private ReadOnly owner As Control
    Private inner, outter As Boolean
    Private kind As BevelStyle

    Friend Sub New(ByVal owner As Control)
        Me.owner = owner
    End Sub

    Public Property InnerBorder() As Boolean
        Get
            Return inner
        End Get
        Set(ByVal value As Boolean)
            inner = value : owner.Invalidate()
        End Set
    End Property

    Public Property OutterBorder() As Boolean
        Get
            Return outter
        End Get
        Set(ByVal value As Boolean)
            outter = value : owner.Invalidate()
        End Set
    End Property

    Public Property Style() As BevelStyle
        Get
            Return kind
        End Get
        Set(ByVal value As BevelStyle)
            kind = value : owner.Invalidate()
        End Set
    End Property

    ' Draws the outer line, the styled frame and the inner line inside r, and returns the room left.
    Friend Function Draw(ByVal g As Graphics, ByVal r As Rectangle) As Rectangle
        If outter Then r = Frame(g, r, SystemColors.ControlDarkDark)
        Select Case kind
            Case BevelStyle.Rectangle : r = Frame(g, r, Color.Black)
            Case BevelStyle.Plain : r = Frame(g, r, SystemColors.ControlDark)
            Case BevelStyle.Ice : r = Frame(g, Frame(g, r, Color.LightSteelBlue), Color.White)
            Case BevelStyle.Lowered
                ControlPaint.DrawBorder3D(g, r, Border3DStyle.SunkenOuter) : r.Inflate(-1, -1)
            Case BevelStyle.Sunken, BevelStyle.Etched, BevelStyle.Hardware
                ControlPaint.DrawBorder3D(g, r, If(kind = BevelStyle.Sunken, Border3DStyle.Sunken,
                    If(kind = BevelStyle.Etched, Border3DStyle.Etched, Border3DStyle.Raised)))
                r.Inflate(-2, -2)
        End Select
        If inner Then r = Frame(g, r, SystemColors.ControlDark)
        Return r
    End Function

    Private Shared Function Frame(ByVal g As Graphics, ByVal r As Rectangle, ByVal c As Color) As Rectangle
        Using p As New Pen(c)
            g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1)
        End Using
        r.Inflate(-1, -1)
        Return r
    End Function

    ' The outline of a button face or LED of the given kind within r.
    Friend Shared Function ShapePath(ByVal kind As ShapeKinds, ByVal r As Rectangle) As GraphicsPath
        Dim p As New GraphicsPath
        Dim cx As Integer = r.X + r.Width \ 2, cy As Integer = r.Y + r.Height \ 2
        Select Case kind
            Case ShapeKinds.Oval : p.AddEllipse(r)
            Case ShapeKinds.Diamond
                p.AddPolygon(New Point() {New Point(cx, r.Top), New Point(r.Right, cy), New Point(cx, r.Bottom), New Point(r.Left, cy)})
            Case ShapeKinds.Flag
                p.AddPolygon(New Point() {New Point(r.Left, r.Top), New Point(r.Right, r.Top),
                    New Point(r.Right - r.Width \ 4, cy), New Point(r.Right, r.Bottom), New Point(r.Left, r.Bottom)})
            Case Else : p.AddRectangle(r)
        End Select
        Return p
    End Function
End Class
