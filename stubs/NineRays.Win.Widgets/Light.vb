' Stand-in for the indicator lamp of the third-party NineRays.Win.Widgets library, written for this
' project from the way the project's code calls it.

''' <summary>A lamp in BackColor, full at Value = Maximum and dimmed below it, captioned with Text in ForeColor.</summary>
Public Class Light
    Inherits Control

    Private ReadOnly frame As Bevel
    Private level As Integer
    Private full As Integer = 100
    Private [step] As Integer = 10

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

    Public Property Maximum() As Integer
        Get
            Return full
        End Get
        Set(ByVal value As Integer)
            full = value : Invalidate()
        End Set
    End Property

    Public Property Increment() As Integer
        Get
            Return [step]
        End Get
        Set(ByVal value As Integer)
            [step] = value
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnTextChanged(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        ' Off the lamp keeps 40 % of BackColor, on it shows all of it.
        Dim lit As Double = If(full > 0, Math.Max(0, Math.Min(1, level / full)), 0)
        Dim k As Double = 0.4 + 0.6 * lit
        Dim lamp As Color = Color.FromArgb(CInt(BackColor.R * k), CInt(BackColor.G * k), CInt(BackColor.B * k))
        Using b As New SolidBrush(lamp)
            g.FillRectangle(b, ClientRectangle)
        End Using
        Dim r As Rectangle = frame.Draw(g, ClientRectangle)
        Using b As New SolidBrush(ForeColor), sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            g.DrawString(Text, Font, b, r, sf)
        End Using
        MyBase.OnPaint(e)
    End Sub
End Class
