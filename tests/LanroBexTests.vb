Imports Xunit

''' <summary>
''' 001_LanroBex: the switch paints its caption over two bars in the on or off LED colour.
''' </summary>
Public Class LanroBexTests

    Private Shared Function Paint(ByVal checked As Boolean) As Bitmap
        Dim sw As New LanroBex.LanroBex()
        sw.Size = New Size(80, 50)
        sw.ActiveLedColor = Color.Red
        sw.InactiveLedColor = Color.Green
        sw.Text = "ON"
        sw.Text_Off = "OFF"
        sw.Checked = checked
        Dim bmp As New Bitmap(sw.Width, sw.Height)
        sw.DrawToBitmap(bmp, New Rectangle(0, 0, sw.Width, sw.Height))
        Return bmp
    End Function

    <Fact>
    Public Sub Checked_and_unchecked_switch_draw_their_bars_in_the_led_colour()
        ' The two 10-pixel bars cover rows 0 to 20 of a 50-pixel switch.
        Dim onBmp As Bitmap = Paint(True)
        Dim offBmp As Bitmap = Paint(False)
        Assert.Equal(Color.Red.ToArgb(), onBmp.GetPixel(40, 8).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), onBmp.GetPixel(40, 16).ToArgb())
        Assert.Equal(Color.Green.ToArgb(), offBmp.GetPixel(40, 8).ToArgb())
        Assert.Equal(Color.Green.ToArgb(), offBmp.GetPixel(40, 16).ToArgb())
    End Sub

End Class
