' Stand-in for the oscilloscope of the third-party NineRays.Win.Widgets library, written for this
' project from the way the project's code calls it.

''' <summary>A real-time trace of one or two rays over a grid, the newest sample at the right edge.
''' Samples run from 0 (bottom edge) to Maximum (top edge); ray 1 is drawn in ForeColor.</summary>
Public Class Oscilloscope
    Inherits Control

    Private ReadOnly frame As Bevel
    Private stepX As Single = 40, stepY As Single = 40, full As Single = 100
    Private second As Boolean
    Private color2 As Color = Color.Yellow
    Private ReadOnly ray1 As New List(Of Double), ray2 As New List(Of Double)

    Public Sub New()
        frame = New Bevel(Me)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public ReadOnly Property Bevel() As Bevel
        Get
            Return frame
        End Get
    End Property

    ''' <summary>Pixels between vertical grid lines, counted from the right edge.</summary>
    Public Property GridStepX() As Single
        Get
            Return stepX
        End Get
        Set(ByVal value As Single)
            stepX = value : Invalidate()
        End Set
    End Property

    ''' <summary>Pixels between horizontal grid lines, counted from the bottom edge.</summary>
    Public Property GridStepY() As Single
        Get
            Return stepY
        End Get
        Set(ByVal value As Single)
            stepY = value : Invalidate()
        End Set
    End Property

    ''' <summary>The sample value drawn at the top edge.</summary>
    Public Property Maximum() As Single
        Get
            Return full
        End Get
        Set(ByVal value As Single)
            full = value : Invalidate()
        End Set
    End Property

    Public Property EnableSecondRay() As Boolean
        Get
            Return second
        End Get
        Set(ByVal value As Boolean)
            second = value : Invalidate()
        End Set
    End Property

    Public Property RayColor2() As Color
        Get
            Return color2
        End Get
        Set(ByVal value As Color)
            color2 = value : Invalidate()
        End Set
    End Property

    ''' <summary>Adds one sample to each ray (NaN leaves a gap) and drops the oldest beyond the control's width.</summary>
    Public Sub AddValue(ByVal value1 As Double, Optional ByVal value2 As Double = Double.NaN)
        ray1.Add(value1)
        ray2.Add(value2)
        Dim extra As Integer = ray1.Count - Math.Max(1, ClientSize.Width)
        If extra > 0 Then
            ray1.RemoveRange(0, extra)
            ray2.RemoveRange(0, extra)
        End If
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Using b As New SolidBrush(BackColor)
            g.FillRectangle(b, ClientRectangle)
        End Using
        Dim r As Rectangle = frame.Draw(g, ClientRectangle)
        g.SetClip(r)
        Using grid As New Pen(Color.FromArgb(90, ForeColor))
            If stepX >= 2 Then
                For x As Single = r.Right - stepX To r.Left Step -stepX
                    g.DrawLine(grid, x, r.Top, x, r.Bottom)
                Next
            End If
            If stepY >= 2 Then
                For y As Single = r.Bottom - stepY To r.Top Step -stepY
                    g.DrawLine(grid, r.Left, y, r.Right, y)
                Next
            End If
        End Using
        DrawRay(g, r, ray1, ForeColor)
        If second Then DrawRay(g, r, ray2, color2)
        MyBase.OnPaint(e)
    End Sub

    Private Sub DrawRay(ByVal g As Graphics, ByVal r As Rectangle, ByVal ray As List(Of Double), ByVal c As Color)
        Dim scale As Double = r.Height / full
        Using p As New Pen(c)
            For i As Integer = 1 To ray.Count - 1
                If Not (Double.IsNaN(ray(i - 1)) OrElse Double.IsNaN(ray(i))) Then
                    Dim x As Single = r.Right - (ray.Count - i)
                    g.DrawLine(p, x - 1, CSng(r.Bottom - ray(i - 1) * scale), x, CSng(r.Bottom - ray(i) * scale))
                End If
            Next
        End Using
    End Sub
End Class
