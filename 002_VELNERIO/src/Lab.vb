' Plots a calibration table of real against card weights, with a light-green diagonal where card
' equals real, a blue polyline through the table points, grid lines, axis ticks and numbered
' yellow marker labels. On load, Init_Graph_Interface sizes the graph, the scale strips and the
' button from the width of a measured label, then fills the weight arrays and builds the markers.
' Drawing happens only on a timer tick, and only after Flag_XXXX is set by moving the form or by
' pressing the show-graph button. GetPicWWgt and GetPicHWgt turn weights into pixels for every
' drawing step. The form can also test whether a weight is a whole multiple of the typed
' resolution.
Option Strict Off
Option Explicit On
Imports NineRays.Win.Widgets

Public Class Lab

    ''' <summary>
    ''' Real weights of the table points, index 0 to 10, with point 0 as the origin; the table size
    ''' typed by the user must stay at or below 10 or the arrays and marker labels are indexed out
    ''' of range.
    ''' </summary>
    Friend txtWGTreal_(10) As Single
    ''' <summary>
    ''' Card weights paired by index with txtWGTreal_; they are plotted on the Y axis.
    ''' </summary>
    Friend txtWGTcard_(10) As Single

    ''' <summary>
    ''' Index 0 is created with the others but is never moved or shown by Create____Graph.
    ''' </summary>
    Private LbLWgtPoints(10) As Label

    Private m_Brush As Brush
    Private m_BrushGen As Brush
    Private m_BrushY As Brush
    Private m_BrushX As Brush

    Private m_BrushYgrid As Brush
    Private m_BrushXgrid As Brush

    Private m_Color1 As Color = Color.Blue
    Private m_ColorLG As Color = Color.LightGreen

    Private m_Color2 As Color = Color.White
    Private m_ColorX As Color = Color.Black
    Private m_ColorY As Color = Color.Black
    Private m_ColorXgrid As Color = Color.LightBlue
    Private m_ColorYgrid As Color = Color.LightBlue

    Private m_Pen As Pen
    Private m_PenY As Pen
    Private m_PenX As Pen
    Private m_PenYgrid, m_PenXgrid As Pen

    Private m_BrushSize2 As Rectangle
    Dim myGraphics As System.Drawing.Graphics
    Dim myYGraphics As System.Drawing.Graphics
    Dim myXGraphics As System.Drawing.Graphics


    Friend Flag_XXXX As Boolean = False
    Friend sWgtUnit As String = "kg"
    ''' <summary>
    ''' Init_Graph_Interface copies this into txtMaxCap, so the pixel scale (read from the text box)
    ''' matches the grid steps in Create____Graph (read from this field).
    ''' </summary>
    Friend txtMaxCap_Text As String = "1000"
    ''' <summary>
    ''' Side in pixels of each marker label, also used as the right margin of the graph group.
    ''' </summary>
    Dim iSz As Integer = 15

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Text = "Start"

        GlobalConsts.Delay(555)

        ' With Option Strict off the weight text is converted to Single implicitly; the title then
        ' shows True or False.
        Me.Text = IsWgtWithValidResolution(Me.txtWgt.Text).ToString

    End Sub

    ''' <summary>
    ''' For resolutions below 1 an integer multiplier is built from the text, which is expected as
    ''' "0.x": "0.5" drops its last character to "0.", gains "0" to give "0.0", and "0." becomes
    ''' "1", giving 10; "0.05" gives 100. With Wgt 2.6 and resolution 0.5, dWgt1 is 26 / 5, about
    ''' 5.2, while iResult is 5, so the result is False; Wgt 2.5 gives 5 and 5, so True.
    ''' </summary>
    Public Function IsWgtWithValidResolution(ByVal Wgt As Single) As Boolean

        Dim dWgtRes, dWgt1, dWgt2 As Single
        Dim myStr As String
        myStr = Me.txtResolution.Text
        dWgtRes = CSng(myStr)
        Dim myNewStr As String = ""
        Dim iLen, iMult As Integer
        iLen = myStr.Length
        If (dWgtRes < 1) Then
            myNewStr = myStr.Substring(0, iLen - 1)
            myNewStr = myNewStr + "0"

            myNewStr = myNewStr.Replace("0.", "1")
            iMult = CInt(myNewStr)
            dWgt1 = (Wgt * iMult)
            dWgt2 = (iMult * dWgtRes)

            dWgt1 = dWgt1 / dWgt2
        Else
            dWgt1 = (Wgt / dWgtRes)
        End If
        Dim iResult As Integer


        ' Assigning to an Integer rounds the quotient, so equality with dWgt1 holds only when the
        ' quotient has no fractional part.
        iResult = Wgt / dWgtRes
        If (iResult = dWgt1) Then
            Return True
        Else
            Return False
        End If


    End Function


    ''' <summary>
    ''' Enables the timer without setting Flag_XXXX, so nothing is drawn until the flag is set
    ''' elsewhere.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TimerPic.Enabled = True

    End Sub

    ''' <summary>
    ''' Draws through CreateGraphics, so nothing is retained when the boxes repaint and the whole
    ''' graph is drawn again on each call. Any exception ends drawing partway; with a debugger
    ''' attached it breaks, otherwise it is ignored.
    ''' </summary>
    Public Sub Create____Graph()
        Try
            Dim fStep As Single

            Dim ArialFontY, ArialFontX As Font

            Dim fStartX, fStartY, iW, iH As Single

            Dim MyBrushLG As New SolidBrush(m_Color1)
            Dim MyBrushY As New SolidBrush(m_ColorLG)
            Dim PenYGr, PenXGr As Pen

            m_Brush = MyBrushLG

            m_BrushY = New SolidBrush(m_ColorY)
            m_BrushX = New SolidBrush(m_ColorX)
            m_BrushYgrid = New SolidBrush(m_ColorYgrid)
            m_BrushXgrid = New SolidBrush(m_ColorXgrid)


            PenYGr = New Pen(m_BrushXgrid, 1)
            PenXGr = New Pen(m_BrushXgrid, 1)

            Dim PenY, PenX As Pen
            PenY = New Pen(m_BrushY, 2)
            PenX = New Pen(m_BrushX, 2)
            Dim nStep As Integer = 4

            Dim dXPM As Single

            dXPM = CSng(txtMaxCap_Text)
            ' With capacity 1000 and nStep 4, fStep is 1000 / 5 = 200, giving grid lines at 200,
            ' 400, 600 and 800; the fifth step lands on the maximum, where "(R)" is placed.
            fStep = dXPM / (nStep + 1)


            ArialFontY = PicYscale.Font
            ArialFontX = PicXscale.Font


            Dim i As Integer
            Dim TableSz As Integer

            Dim iXp_, iYp_ As Single
            Dim iXp__, iYp__ As Single
            Dim k As Single
            Dim iXp_aWgt As Single
            Dim iYp_aWgt As Single

            Dim sStr As String

            fStartX = picGraph.Width
            fStartY = picGraph.Height

            iW = picGraph.Left
            iH = picGraph.Top

            m_BrushGen = MyBrushY


            Dim MyPenGen As New Pen(m_Brush, 2)
            Dim MyPenGr As New Pen(m_BrushGen, 3)

            myGraphics = Me.picGraph.CreateGraphics()
            myYGraphics = Me.PicYscale.CreateGraphics()
            myXGraphics = Me.PicXscale.CreateGraphics()

            myGraphics.Clear(Color.White)

            myGraphics.DrawLine(MyPenGr, GetPicWWgt(0), GetPicHWgt(0), GetPicWWgt(dXPM), GetPicHWgt(dXPM))

            i = 0

            TableSz = CInt(Me.txtTableSizeUser.Text)
            ' Markers are built here only when the entry for the current table size is still
            ' empty, which covers a table enlarged after load.
            If Me.LbLWgtPoints(TableSz) Is Nothing Then Create_LbLWgtPoints(iSz)

            ' Each pass draws the segment from point i-1 to point i, so point 0 serves only as a
            ' starting vertex.
            For i = 1 To TableSz

                iXp_ = GetPicWWgt(txtWGTreal_(i - 1))
                iYp_ = GetPicHWgt(txtWGTcard_(i - 1))
                iXp__ = GetPicWWgt(txtWGTreal_(i))
                iYp__ = GetPicHWgt(txtWGTcard_(i))

                ' At the last point the pixel slope of the final segment is carried on to the
                ' right edge of picGraph; for points (500, 500) and (600, 700) the extension keeps
                ' rising 2 card units per real unit.
                If (i = TableSz) Then
                    k = (iYp__ - iYp_) / (iXp__ - iXp_)
                    iYp_aWgt = iYp__ + k * (fStartX - iXp__)
                    iXp_aWgt = fStartX
                End If

                ' Adding picGraph's Left and Top turns graph pixels into positions in the group,
                ' putting the marker's top-left corner on the point.
                Me.LbLWgtPoints(i).Top = CInt(iH + iYp__)
                Me.LbLWgtPoints(i).Left = CInt(iW + iXp__)
                Me.LbLWgtPoints(i).Visible = True


                myGraphics.DrawLine( _
                MyPenGen, _
                iXp_, iYp_, _
                iXp__, iYp__)


            Next

            myGraphics.DrawLine( _
              MyPenGen, _
              iXp__, iYp__, _
              iXp_aWgt, iYp_aWgt)

            Dim dg As Single

            Dim nStepY As Integer
            nStepY = 0
            ' Horizontal grid lines at each card-weight step; LbLAutoSize is given the value text
            ' only so its width can be read to right-align the number against a 5-pixel tick on
            ' the Y strip.
            For nStepY = 1 To nStep
                dg = GetPicHWgt(nStepY * fStep)
                Dim XX As Single
                XX = nStepY * fStep
                sStr = XX.ToString
                Me.LbLAutoSize.Text = sStr

                Dim x1 As Single
                x1 = Me.PicYscale.Width - 5 - Me.LbLAutoSize.Width

                myGraphics.DrawLine( _
                PenYGr, _
                GetPicWWgt(0), dg, _
                GetPicWWgt(dXPM), dg)
                myYGraphics.DrawString(sStr, ArialFontY, m_BrushY, x1, dg)

                myYGraphics.DrawLine( _
                PenY, _
                Me.PicYscale.Width - 5, dg, _
                Me.PicYscale.Width, dg)

            Next

            ' The "(C)" caption marks the card axis, 5 pixels below the top of the Y strip.
            dg = 0 + 5
            Dim sStrY As String = "(C)"
            Me.LbLAutoSize.Text = sStrY
            Dim x11 As Single

            x11 = Me.PicYscale.Width - 5 - Me.LbLAutoSize.Width
            myYGraphics.DrawString(sStrY, ArialFontY, m_BrushY, x11, dg)

            Dim nStepX As Integer
            nStepX = 0

            ' Vertical grid lines at each real-weight step; each number ends at its line and sits
            ' 3 pixels down, next to a 5-pixel tick.
            For nStepX = 1 To nStep
                dg = GetPicWWgt(nStepX * fStep)

                myGraphics.DrawLine( _
                PenXGr, _
                dg, GetPicHWgt(0), _
                dg, GetPicHWgt(dXPM))


                Dim XX As Single
                XX = nStepX * fStep
                sStr = XX.ToString
                Me.LbLAutoSize.Text = sStr

                Dim x1 As Single
                x1 = dg - Me.LbLAutoSize.Width


                myXGraphics.DrawString(sStr, ArialFontX, m_BrushX, x1, 3)
                myXGraphics.DrawLine( _
                PenY, _
                dg, 0, _
                dg, 0 + 5)
            Next


            ' fStep + nStep * fStep equals 5 * fStep, the capacity, so "(R)" ends at the right
            ' edge of the graph.
            dg = GetPicWWgt(fStep + nStep * fStep)
            sStrY = "(R)"
            Me.LbLAutoSize.Text = sStrY


            Dim x12 As Single

            x12 = dg - Me.LbLAutoSize.Width

            myXGraphics.DrawString(sStrY, ArialFontX, m_BrushX, x12, 3)

        Catch ex As Exception
            If Debugger.IsAttached Then Debugger.Break()

        End Try

    End Sub


    Private Sub Lab_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LocationChanged
        Flag_XXXX = True
    End Sub
    ''' <summary>
    ''' With GrHeight 300 the graph is 300 - 25 - 40 = 235 pixels high; its width is five times the
    ''' width of LbLAutoSize holding the capacity plus "W", and that width also sets the Y strip.
    ''' The Y strip sits at left, the graph to its right, the X strip below, and the button fills
    ''' the corner under the Y strip.
    ''' </summary>
    Public Sub Init_Graph_Interface(ByVal GrHeight As Integer)
        Dim ixSpc As Integer
        Dim iySpc As Integer
        Dim iXlabelH As Integer
        ixSpc = 20
        iySpc = 5


        Me.txtMaxCap.Text = txtMaxCap_Text

        Me.LbLAutoSize.Text = txtMaxCap_Text & "W"
        Dim iXlabelW As Integer
        Dim iGraphW As Integer
        iXlabelW = Me.LbLAutoSize.Width
        iGraphW = 5 * Me.LbLAutoSize.Width
        iXlabelH = 25

        Me.GrGraph.Height = GrHeight
        Me.GrGraph.Text = "Weights (" & sWgtUnit & ") (Card / Real)"
        Me.picGraph.Width = iGraphW
        Me.picGraph.Height = GrHeight - (iXlabelH) - (2 * ixSpc)
        Me.PicYscale.Top = ixSpc
        Me.PicYscale.Left = iySpc
        Me.PicYscale.Width = iXlabelW
        Me.PicYscale.Height = Me.picGraph.Height
        Me.picGraph.Top = Me.PicYscale.Top
        Me.picGraph.Left = Me.PicYscale.Left + PicYscale.Width
        Me.PicXscale.Top = Me.picGraph.Top + Me.picGraph.Height
        Me.PicXscale.Left = Me.picGraph.Left
        Me.PicXscale.Width = Me.picGraph.Width
        Me.PicXscale.Height = iXlabelH
        Me.GrGraph.Width = Me.PicXscale.Left + Me.PicXscale.Width + iSz
        Me.btnShowGraph.Top = Me.PicXscale.Top
        Me.btnShowGraph.Left = Me.PicYscale.Left
        Me.btnShowGraph.Width = Me.PicYscale.Width
        Me.btnShowGraph.Height = Me.PicXscale.Height

        Init_Wgts()
        Create_LbLWgtPoints(iSz)

        ' The timer now runs, but drawing still waits for Flag_XXXX.
        TimerPic.Enabled = True
    End Sub
    Private Sub Lab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init_Graph_Interface(300)
    End Sub
    Private Sub btnShowGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowGraph.Click
        Flag_XXXX = True
        TimerPic.Enabled = True
    End Sub
    ''' <summary>
    ''' Y pixel from the top of picGraph: pixels per unit are height / (max - min), subtracted from
    ''' the full height. With height 235, max 1000 and min 0, weight 500 maps to 235 - 117.5 =
    ''' 117.5, mid-height.
    ''' </summary>
    Public Function GetPicHWgt(ByVal fWgtCur As Single) As Single

        Dim dMAX_HEIGHT As Single
        Dim dMAXWGT, ZEROWGT As Single
        Dim dH_PER_WGT As Single

        dMAXWGT = CSng(txtMaxCap.Text)
        ZEROWGT = CSng(txtWgtMin.Text)

        dMAX_HEIGHT = Me.picGraph.Height
        dH_PER_WGT = dMAX_HEIGHT / (dMAXWGT - ZEROWGT)
        Return dMAX_HEIGHT - (dH_PER_WGT * fWgtCur)
    End Function

    ''' <summary>
    ''' X pixel from the left of picGraph at width / (max - min) per unit; a weight of max - min
    ''' reaches the full width.
    ''' </summary>
    Public Function GetPicWWgt(ByVal fWgtCur As Single) As Single

        Dim dMAX_WIDTH As Single
        Dim dMAXWGT, ZEROWGT As Single
        Dim dW_PER_WGT As Single

        dMAXWGT = CSng(txtMaxCap.Text)
        ZEROWGT = CSng(txtWgtMin.Text)

        dMAX_WIDTH = Me.picGraph.Width
        dW_PER_WGT = dMAX_WIDTH / (dMAXWGT - ZEROWGT)
        Return dW_PER_WGT * fWgtCur


    End Function

    Private Sub btnWgtR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWgtR.Click
        Dim fmyWgtReal, fmyWgt As Single

        fmyWgtReal = CSng(txtWgt.Text)
        fmyWgt = CSng(txtResolution.Text)

        GlobalConsts.Get_Wgt_with_Resolution(fmyWgtReal, fmyWgt)

    End Sub

    ''' <summary>
    ''' Fills points 0 to 6; entries 7 to 10 stay 0. Markers are rebuilt afterwards because each
    ''' tooltip copies the weights when it is created.
    ''' </summary>
    Public Sub Init_Wgts()

        txtWGTreal_(0) = 0
        txtWGTcard_(0) = 0

        txtWGTreal_(1) = 100
        txtWGTcard_(1) = 100

        txtWGTreal_(2) = 200
        txtWGTcard_(2) = 220
        txtWGTreal_(3) = 300
        txtWGTcard_(3) = 350
        txtWGTreal_(4) = 400
        txtWGTcard_(4) = 490

        txtWGTreal_(5) = 500
        txtWGTcard_(5) = 500

        txtWGTreal_(6) = 600
        txtWGTcard_(6) = 700

        Create_LbLWgtPoints(iSz)
    End Sub

    ''' <summary>
    ''' Rebuilds markers 0 to TableSz, disposing any earlier label at each index first; the
    ''' parameter iSz hides the field of the same name. Labels start hidden in a fixed stacked
    ''' position until Create____Graph moves them, and their tooltip text stays fixed until the next
    ''' rebuild.
    ''' </summary>
    Public Sub Create_LbLWgtPoints(ByVal iSz As Integer)

        Dim i As Integer
        Dim TableSz As Integer

        Dim sStrMSG As String
        TableSz = CInt(Me.txtTableSizeUser.Text)
        For i = 0 To TableSz
            If Me.LbLWgtPoints(i) IsNot Nothing Then Me.LbLWgtPoints(i).Dispose()
            Me.LbLWgtPoints(i) = New Label
            Me.LbLWgtPoints(i).BackColor = System.Drawing.Color.Yellow
            Me.LbLWgtPoints(i).BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.LbLWgtPoints(i).Location = New System.Drawing.Point(228, (48 + (10 * i)))
            Me.LbLWgtPoints(i).Name = "LbLWgtPoints" & i.ToString
            Me.LbLWgtPoints(i).Size = New System.Drawing.Size(iSz, iSz)
            Me.LbLWgtPoints(i).TabIndex = (20 + i)
            Me.LbLWgtPoints(i).Tag = i.ToString
            Me.LbLWgtPoints(i).Text = i.ToString
            Me.LbLWgtPoints(i).TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.LbLWgtPoints(i).Visible = False

            sStrMSG = ("Real = " & CStr(txtWGTreal_(i)) & " " & sWgtUnit & ", " & " Card = " & CStr(txtWGTcard_(i)) & " " & sWgtUnit)
            Me.ToolTipGraph.SetToolTip(Me.LbLWgtPoints(i), sStrMSG)

            Me.GrGraph.Controls.Add(Me.LbLWgtPoints(i))
            Me.LbLWgtPoints(i).BringToFront()
        Next

    End Sub

    Private Sub TimerPic_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerPic.Tick
        ' LocationChanged and the show-graph button set the flag; the next tick draws once.
        If (Flag_XXXX) Then
            Create____Graph()
            Flag_XXXX = False
        End If
    End Sub
End Class
