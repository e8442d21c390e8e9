' Stand-in for the shaped push button of the third-party NineRays.Win.Widgets library, written for
' this project from the way the project's code calls it.
Imports System.Drawing.Drawing2D

''' <summary>A push button of a given shape that sinks by PushDepth while pressed; Checked lights its LED.</summary>
Public Class MultimediaButton
    Inherits Control

    Private ReadOnly frame As Bevel
    Private face As Color = SystemColors.Control
    Private hilite As Color = SystemColors.ControlLightLight
    Private led As Color = Color.Lime
    Private depthPx As Integer = 2
    Private form, ledForm As ShapeKinds
    Private isOn, hot, pressed As Boolean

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

    Public Property FaceColor() As Color
        Get
            Return face
        End Get
        Set(ByVal value As Color)
            face = value : Invalidate()
        End Set
    End Property

    ''' <summary>The face colour while the mouse is over the button.</summary>
    Public Property HighlightColor() As Color
        Get
            Return hilite
        End Get
        Set(ByVal value As Color)
            hilite = value : Invalidate()
        End Set
    End Property

    Public Property PushDepth() As Integer
        Get
            Return depthPx
        End Get
        Set(ByVal value As Integer)
            depthPx = value : Invalidate()
        End Set
    End Property

    Public Property Shape() As ShapeKinds
        Get
            Return form
        End Get
        Set(ByVal value As ShapeKinds)
            form = value : Invalidate()
        End Set
    End Property

    Public Property LedShape() As ShapeKinds
        Get
            Return ledForm
        End Get
        Set(ByVal value As ShapeKinds)
            ledForm = value : Invalidate()
        End Set
    End Property

    Public Property ActiveLedColor() As Color
        Get
            Return led
        End Get
        Set(ByVal value As Color)
            led = value : Invalidate()
        End Set
    End Property

    ''' <summary>Lights the LED on the face; a click does not change it.</summary>
    Public Property Checked() As Boolean
        Get
            Return isOn
        End Get
        Set(ByVal value As Boolean)
            isOn = value : Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        hot = True : Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        hot = False : pressed = False : Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then pressed = True : Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        pressed = False : Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>Space clicks the focused button, as on a push button; the form's KeyPreview sees the key first.</summary>
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        If e.KeyCode = Keys.Space Then OnClick(EventArgs.Empty)
    End Sub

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
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' Released, the face stands up-left of its shadow; pressed, it covers the shadow.
        Dim d As Integer = Math.Max(0, Math.Min(depthPx, Math.Min(r.Width, r.Height) \ 4))
        Dim faceR As New Rectangle(r.X, r.Y, r.Width - d - 1, r.Height - d - 1)
        If pressed Then faceR.Offset(d, d)
        If Not pressed AndAlso d > 0 Then
            Using p As GraphicsPath = Bevel.ShapePath(form, New Rectangle(r.X + d, r.Y + d, faceR.Width, faceR.Height)), b As New SolidBrush(ControlPaint.Dark(face))
                g.FillPath(b, p)
            End Using
        End If
        Using p As GraphicsPath = Bevel.ShapePath(form, faceR), b As New SolidBrush(If(hot AndAlso Enabled, hilite, face))
            g.FillPath(b, p)
            g.DrawPath(SystemPens.ControlDark, p)
        End Using
        If isOn Then
            Dim s As Integer = Math.Max(6, Math.Min(faceR.Width, faceR.Height) \ 5)
            Using p As GraphicsPath = Bevel.ShapePath(ledForm, New Rectangle(faceR.X + faceR.Width \ 8, faceR.Y + (faceR.Height - s) \ 2, s, s)), b As New SolidBrush(led)
                g.FillPath(b, p)
            End Using
        End If
        Using b As New SolidBrush(ForeColor), sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            g.DrawString(Text, Font, b, faceR, sf)
        End Using
        MyBase.OnPaint(e)
    End Sub
End Class
