' Stand-in for the progress bar of the third-party NineRays.Win.Widgets library, written for this
' project from the way the project's code calls it.
Imports System.Drawing.Drawing2D

''' <summary>A bar filled from the left in proportion to Value between Minimum and Maximum,
''' shaded from the highlight colour to EndColor, whole or in blocks.</summary>
Public Class ProgressBar
    Inherits Control

    Private ReadOnly frame As Bevel
    Private level, low As Integer
    Private high As Integer = 100
    Private tail As Color = SystemColors.Highlight
    Private whole As Boolean

    Public Sub New()
        frame = New Bevel(Me)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public ReadOnly Property Bevel() As Bevel
        Get
            Return frame
        End Get
    End Property

    Public Property Value() As Integer
        Get
            Return level
        End Get
        Set(ByVal value As Integer)
            level = value : Invalidate()
        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Return low
        End Get
        Set(ByVal value As Integer)
            low = value : Invalidate()
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return high
        End Get
        Set(ByVal value As Integer)
            high = value : Invalidate()
        End Set
    End Property

    Public Property EndColor() As Color
        Get
            Return tail
        End Get
        Set(ByVal value As Color)
            tail = value : Invalidate()
        End Set
    End Property

    ''' <summary>True fills one continuous bar, False a row of blocks.</summary>
    Public Property Smooth() As Boolean
        Get
            Return whole
        End Get
        Set(ByVal value As Boolean)
            whole = value : Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Using b As New SolidBrush(BackColor)
            g.FillRectangle(b, ClientRectangle)
        End Using
        Dim r As Rectangle = frame.Draw(g, ClientRectangle)
        Dim part As Double = If(high > low, Math.Max(0, Math.Min(1, (level - low) / (high - low))), 0)
        Dim filled As Integer = CInt(r.Width * part)
        If filled > 0 AndAlso r.Height > 0 Then
            Using b As New LinearGradientBrush(r, SystemColors.Highlight, tail, LinearGradientMode.Horizontal)
                If whole Then
                    g.FillRectangle(b, r.X, r.Y, filled, r.Height)
                Else
                    Dim bw As Integer = Math.Max(4, r.Height * 2 \ 3)
                    For x As Integer = r.X To r.X + filled - 1 Step bw + 2
                        g.FillRectangle(b, x, r.Y, Math.Min(bw, r.X + filled - x), r.Height)
                    Next
                End If
            End Using
        End If
        MyBase.OnPaint(e)
    End Sub
End Class
