' Stand-in for the seven-segment display of the third-party NineRays.Win.Widgets library, written
' for this project from the way the project's code calls it.
Imports System.Drawing.Drawing2D

''' <summary>Shows its Text as seven-segment digits: 0-9, "-", "." and blanks, right-aligned.</summary>
Public Class DigitalLED
    Inherits Control

    ' Segments lit for "0" to "9": bit 0 top, 1 upper right, 2 lower right, 3 bottom, 4 lower left,
    ' 5 upper left, 6 middle.
    Private Shared ReadOnly Patterns() As Integer = {&H3F, &H6, &H5B, &H4F, &H66, &H6D, &H7D, &H7, &H7F, &H6F}
    Private ReadOnly frame As Bevel
    Private ReadOnly cells As Digits

    Public Sub New()
        frame = New Bevel(Me)
        cells = New Digits(Me)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public ReadOnly Property Bevel() As Bevel
        Get
            Return frame
        End Get
    End Property

    Public ReadOnly Property Digits() As Digits
        Get
            Return cells
        End Get
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnTextChanged(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Using b As New SolidBrush(BackColor)
            g.FillRectangle(b, ClientRectangle)
        End Using
        Dim r As Rectangle = frame.Draw(g, ClientRectangle)
        g.SetClip(r)
        g.SmoothingMode = If(cells.AntiAlias, SmoothingMode.AntiAlias, SmoothingMode.None)
        ' Every character but "." takes a cell; a "." lights the point after the cell before it.
        Dim chars As New List(Of Char), points As New List(Of Boolean)
        For Each c As Char In Text
            If c = "."c Then
                If chars.Count = 0 OrElse points(points.Count - 1) Then chars.Add(" "c) : points.Add(False)
                points(points.Count - 1) = True
            Else
                chars.Add(c) : points.Add(False)
            End If
        Next
        ' Cells left free on the left show as unlit digits.
        Dim pitch As Integer = Math.Max(1, cells.DigitWidth + cells.DigitSpace)
        Dim total As Integer = Math.Max(chars.Count, (r.Width - cells.DigitSpace) \ pitch)
        Dim pad As Integer = total - chars.Count
        Dim y As Integer = r.Y + (r.Height - cells.DigitHeight) \ 2
        Using onB As New SolidBrush(cells.ActiveColor), offB As New SolidBrush(cells.InactiveColor)
            For i As Integer = 0 To total - 1
                Dim x As Integer = r.Right - (total - i) * pitch
                Dim bits As Integer = 0, point As Boolean = False
                If i >= pad Then
                    Dim c As Char = chars(i - pad)
                    point = points(i - pad)
                    If c >= "0"c AndAlso c <= "9"c Then
                        bits = Patterns(AscW(c) - 48)
                    ElseIf c = "-"c Then
                        bits = &H40
                    End If
                End If
                For s As Integer = 0 To 6
                    g.FillPolygon(If((bits >> s And 1) = 1, onB, offB), Segment(s, x, y))
                Next
                Dim t As Integer = cells.SegmentThickness
                g.FillRectangle(If(point, onB, offB), x + cells.DigitWidth + (cells.DigitSpace - t) \ 2, y + cells.DigitHeight - t, t, t)
            Next
        End Using
        MyBase.OnPaint(e)
    End Sub

    ' Segment s of the digit whose cell starts at (x, y).
    Private Function Segment(ByVal s As Integer, ByVal x As Integer, ByVal y As Integer) As PointF()
        Dim ht As Single = cells.SegmentThickness / 2.0F
        Dim xl As Single = x + ht, xr As Single = x + cells.DigitWidth - ht
        Dim yt As Single = y + ht, ym As Single = y + cells.DigitHeight / 2.0F, yb As Single = y + cells.DigitHeight - ht
        Select Case s
            Case 0 : Return Bar(xl, yt, xr, yt, ht)
            Case 1 : Return Bar(xr, yt, xr, ym, ht)
            Case 2 : Return Bar(xr, ym, xr, yb, ht)
            Case 3 : Return Bar(xl, yb, xr, yb, ht)
            Case 4 : Return Bar(xl, ym, xl, yb, ht)
            Case 5 : Return Bar(xl, yt, xl, ym, ht)
            Case Else : Return Bar(xl, ym, xr, ym, ht)
        End Select
    End Function

    ' A pointed bar of half-thickness ht along the line from (x1, y1) to (x2, y2), shortened at
    ' both ends by the segment space.
    Private Function Bar(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal ht As Single) As PointF()
        Dim gap As Single = cells.SegmentSpace
        If y1 = y2 Then
            x1 += gap : x2 -= gap
            Return New PointF() {New PointF(x1, y1), New PointF(x1 + ht, y1 - ht), New PointF(x2 - ht, y1 - ht),
                New PointF(x2, y1), New PointF(x2 - ht, y1 + ht), New PointF(x1 + ht, y1 + ht)}
        End If
        y1 += gap : y2 -= gap
        Return New PointF() {New PointF(x1, y1), New PointF(x1 + ht, y1 + ht), New PointF(x1 + ht, y2 - ht),
            New PointF(x1, y2), New PointF(x1 - ht, y2 - ht), New PointF(x1 - ht, y1 + ht)}
    End Function
End Class

''' <summary>The look of the digits of a DigitalLED; its members are set in place.</summary>
Public Class Digits
    Private ReadOnly owner As Control
    Private lit As Color = Color.Lime, unlit As Color = Color.FromArgb(0, 48, 0)
    Private smooth As Boolean
    Private h As Integer = 28, w As Integer = 16, space As Integer = 4, gap As Integer = 1, thick As Integer = 3

    Friend Sub New(ByVal owner As Control)
        Me.owner = owner
    End Sub

    Public Property ActiveColor() As Color
        Get
            Return lit
        End Get
        Set(ByVal value As Color)
            lit = value : owner.Invalidate()
        End Set
    End Property

    Public Property InactiveColor() As Color
        Get
            Return unlit
        End Get
        Set(ByVal value As Color)
            unlit = value : owner.Invalidate()
        End Set
    End Property

    Public Property AntiAlias() As Boolean
        Get
            Return smooth
        End Get
        Set(ByVal value As Boolean)
            smooth = value : owner.Invalidate()
        End Set
    End Property

    Public Property DigitHeight() As Integer
        Get
            Return h
        End Get
        Set(ByVal value As Integer)
            h = value : owner.Invalidate()
        End Set
    End Property

    Public Property DigitWidth() As Integer
        Get
            Return w
        End Get
        Set(ByVal value As Integer)
            w = value : owner.Invalidate()
        End Set
    End Property

    ''' <summary>Pixels between two digits; the decimal point sits in this space.</summary>
    Public Property DigitSpace() As Integer
        Get
            Return space
        End Get
        Set(ByVal value As Integer)
            space = value : owner.Invalidate()
        End Set
    End Property

    ''' <summary>Pixels taken off each end of a segment.</summary>
    Public Property SegmentSpace() As Integer
        Get
            Return gap
        End Get
        Set(ByVal value As Integer)
            gap = value : owner.Invalidate()
        End Set
    End Property

    Public Property SegmentThickness() As Integer
        Get
            Return thick
        End Get
        Set(ByVal value As Integer)
            thick = value : owner.Invalidate()
        End Set
    End Property
End Class
