' Draws a switch control as a centred caption with a band of two thick horizontal bars, both
' colored by whether it is checked. Draw lets the base class paint first, then overlays Text when
' checked or Text_Off when unchecked. Setting Text_Off repaints the control only when the value
' actually changes.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports NineRays.Win.Widgets

Public Class LanroBex
    Inherits Switch

#Region "Private variables"
    Private textOff As String = String.Empty
#End Region

#Region "Properties"
    <CategoryAttribute("Appearance"), DefaultValueAttribute("")> _
        Public Property Text_Off() As String
        Get
            Return Me.textOff
        End Get
        Set(ByVal value As String)
            ' Equal values skip Invalidate, so assigning the same caption causes no repaint.
            If textOff <> value Then
                textOff = value
                Invalidate()
            End If
        End Set
    End Property
#End Region

#Region "Methods"

    Protected Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle)
        MyBase.Draw(g, r)

        Dim activeColor As Brush = New SolidBrush(ActiveLedColor)
        Dim inactiveColor As Brush = New SolidBrush(InactiveLedColor)
        Dim disabledColor As Brush = New SolidBrush(ForeColor)
        Dim activePen As New Pen(ActiveLedColor, 10.0F)
        Dim inactivePen As New Pen(InactiveLedColor, 10.0F)
        Dim de As System.Drawing.RectangleF
        Dim sf As New System.Drawing.StringFormat

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        ' initialize rectangle position
        ' more space on image because line under text
        r.Y = CInt(0.2 * Height)
        ' With Height 50, space is 5 and the bars sit at y 5 and 15; each pen is 10 wide, so
        ' together they cover about y 0 to 20.
        Dim space As Int16 = CShort(0.1 * Height)

        ' r.Y now starts at 20% of the height, while r keeps its width and height.
        Dim temp As New System.Drawing.RectangleF(r.X, r.Y, r.Width, r.Height)
        de = temp

        If Me.Checked Then
            ' Disabled state changes only the text color to ForeColor; the bars keep the
            ' checked-state color.
            If Me.Enabled Then
                g.DrawString(Me.Text, Me.Font, activeColor, de, sf)
            Else
                g.DrawString(Me.Text, Me.Font, disabledColor, de, sf)
            End If
            g.DrawLine(activePen, 0, CType(space, Integer), Me.Width, CType(space, Integer))
            g.DrawLine(activePen, 0, CType((space + 10), Integer), Me.Width, CType((space + 10), Integer))
        Else
            If Me.Enabled Then
                g.DrawString(textOff, Me.Font, inactiveColor, de, sf)
            Else
                g.DrawString(textOff, Me.Font, disabledColor, de, sf)
            End If
            g.DrawLine(inactivePen, 0, CType(space, Integer), Me.Width, CType(space, Integer))
            g.DrawLine(inactivePen, 0, CType((space + 10), Integer), Me.Width, CType((space + 10), Integer))
        End If

        ' Every brush, pen and format is created anew on each paint, so each is released here.
        activeColor.Dispose()
        inactiveColor.Dispose()
        disabledColor.Dispose()
        activePen.Dispose()
        inactivePen.Dispose()
        sf.Dispose()

    End Sub

#End Region

End Class
