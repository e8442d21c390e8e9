' Stand-in for the toggle switch of the third-party NineRays.Win.Widgets library, written for this
' project from the way the project's code calls it.

''' <summary>An on/off switch with an LED bar; each click toggles Checked before Click is raised.</summary>
Public Class Switch
    Inherits Control

    Private ReadOnly frame As Bevel
    Private isOn As Boolean
    Private ledOn As Color = Color.Lime
    Private ledOff As Color = Color.DarkGreen
    Private raise As Integer = 4

    Public Sub New()
        frame = New Bevel(Me)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.StandardDoubleClick, False)
    End Sub

    Public ReadOnly Property Bevel() As Bevel
        Get
            Return frame
        End Get
    End Property

    Public Property Checked() As Boolean
        Get
            Return isOn
        End Get
        Set(ByVal value As Boolean)
            If isOn <> value Then
                isOn = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property ActiveLedColor() As Color
        Get
            Return ledOn
        End Get
        Set(ByVal value As Color)
            ledOn = value : Invalidate()
        End Set
    End Property

    Public Property InactiveLedColor() As Color
        Get
            Return ledOff
        End Get
        Set(ByVal value As Color)
            ledOff = value : Invalidate()
        End Set
    End Property

    ''' <summary>How far the face stands out, in pixels; a checked switch is pushed in by as much.</summary>
    Public Property Depth() As Integer
        Get
            Return raise
        End Get
        Set(ByVal value As Integer)
            raise = value : Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        Checked = Not Checked
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Draw(e.Graphics, ClientRectangle)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>Paints the frame, the face (raised when off, pushed in when on) and the LED bar.</summary>
    Protected Overridable Sub Draw(ByVal g As Graphics, ByVal r As Rectangle)
        Using b As New SolidBrush(BackColor)
            g.FillRectangle(b, r)
        End Using
        r = frame.Draw(g, r)
        Dim d As Integer = Math.Max(0, Math.Min(raise, r.Height \ 4))
        Using b As New SolidBrush(ControlPaint.Dark(BackColor))
            g.FillRectangle(b, r)
        End Using
        Dim face As New Rectangle(r.X, r.Y + If(isOn, d, 0), r.Width, r.Height - d)
        Using b As New SolidBrush(BackColor)
            g.FillRectangle(b, face)
        End Using
        ControlPaint.DrawBorder3D(g, face, If(isOn, Border3DStyle.SunkenOuter, Border3DStyle.RaisedInner))
        Using b As New SolidBrush(If(isOn, ledOn, ledOff))
            g.FillRectangle(b, face.X + 2, face.Y + 2, face.Width - 4, Math.Max(3, face.Height \ 8))
        End Using
    End Sub
End Class
