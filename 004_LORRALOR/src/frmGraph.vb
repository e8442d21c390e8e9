''' <summary>
''' Shows a live weight graph in a resizable window: an oscilloscope control lies over a picture
''' box, with a painted value scale on the left and a time scale beneath it, plus labels for the
''' sampling rate, the last sample, a next-sample countdown and two horizontal limit lines.
''' InitRTGraph runs once on load, reads range, sampling and height settings from Master_M_Form,
''' lays out the controls, and sets MinTemp/MaxTemp, which the Y scale falls back on. On each
''' tmrGraph tick while Flag_Do_GraphTimer_ON is set, ChangeXscale advances the time labels held in
''' TimeX (it sets the interval to 1000 ms), and the sample labels and lower labels are refreshed.
''' Each resize clears TimeX through InitXscale and repaints both scales, and the paint handlers set
''' the oscilloscope's grid steps to match the ticks they draw. The two title buttons swap
''' visibility and toggle between saved and screen-derived geometry.
''' </summary>
Public Class frmGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kept as text; InitRTGraph copies them into the range boxes, and pctYscale_Paint parses them
    ''' when a range box holds non-numeric text.
    ''' </summary>
    Public MinTemp As String
    Public MaxTemp As String
    ''' <summary>
    ''' Seconds left until the next weight sample; it counts down once per graph tick and wraps back
    ''' to iWgtSample_sec.
    ''' </summary>
    Private iNextSampleCounter As Integer
    Private iWgtSample_sec As Integer
    ''' <summary>
    ''' Countdown labels are shown only when the weight sampling period is at least this many
    ''' seconds.
    ''' </summary>
    Private Const ciShowNextSample_sec As Integer = 10
    Private Flag_1 As Boolean = False
    ''' <summary>
    ''' Toggled on every graph tick while the message label is visible, to alternate the direction
    ''' of its shake.
    ''' </summary>
    Private Flag_MsgJiggle As Boolean = False
    Private SamplingRate As Single
    Private iGraphHeight4Win7 As Integer
    Friend CopyLogFileCounter As Integer = 0
    ''' <summary>
    ''' Flag_CopyLogFileCounter arms the copy-message blink and iFlag_CopyLogFileCounter counts its
    ''' ticks; BtnCopyLogFile_Click sets both and TmrCopyMsg_Tick clears them after six steps.
    ''' </summary>
    Private Flag_CopyLogFileCounter As Boolean = False
    Private iFlag_CopyLogFileCounter As Integer = 0
    Private FCW As Integer
    Private FCH As Integer
    Public TaskBarHeight As Short
    Private NumberOfPoints As Integer
    Private curWidthPixelNumber As Long
    Public m_Points As New System.Collections.ArrayList
    Public CurToolTipText_FlagUp As Boolean
    Private m_SingleTemper() As Single
    Public TimeCounter As Integer
    Private iRightIndReSise As Long
    Private picHnew As Single
    Private picHold As Single
    Private MaxT As Object
    Private MinT As Object
    Private m_MaxPointsOnGraph As Integer = 50
    Private mPen As New System.Drawing.Pen(System.Drawing.Color.GreenYellow, 2)
    Private mPenG As New System.Drawing.Pen(System.Drawing.Color.Green, 1)
    Private mPen4Limits As New System.Drawing.Pen(System.Drawing.Color.Blue, 1)
    Private oldTop, oldLeft, oldWidth, oldHeight As Integer
    Private clickCounter As Integer = 0
    ''' <summary>
    ''' Geometry saved by ChangeFormSize before maximizing, restored when the form is restored down.
    ''' </summary>
    Private Told, Lold, Wold, Hold As Integer
    ''' <summary>
    ''' Maximized geometry: InitRTGraph sets top and left to 0, width to the screen width and height
    ''' to 1.7 times half the screen height.
    ''' </summary>
    Private TMax As Integer
    Private LMax As Integer = 0
    Private WMax As Integer
    Private HHMax As Integer
    Friend ToolTipRT_Graph As New ToolTip
    Private Paint_XscaleCounter As Integer = 0
    Private StartTimeForGraph As Integer = 0
    Private Const MaxScale As Short = 30
    ''' <summary>
    ''' Time labels for the X-scale ticks, indices 0 to 30; -1 marks an empty slot that is neither
    ''' painted nor advanced.
    ''' </summary>
    Public TimeX(30) As Integer
    Public XscaleCounter As Integer
    ''' <summary>
    ''' Highest used TimeX index; DoPaint_Xscale sets it from the strip width, btnRestore_Click
    ''' forces 30, and ChangeXscale and Do_Sortiii loop up to it.
    ''' </summary>
    Public XscaleMax As Integer
    Public XscaleIsReady As Boolean
    Private blnSetNewYScale As Boolean
    Private blnConnected_Line As Boolean
    Private LoldMax As Long
    Private LoldMin As Long
    Private pctH As Long
    Private px As Long
    Private py As Long
    Private p2x As Long
    Private p2y As Long
    Private PreVp2x As Long
    Private PreVp2y As Long
    Private prevX As Long
    Private prevY As Long
    Private GlobTime As Long
    Private MyPointColor As System.Drawing.Color
    Private dp2x As Long
    Private dp2y As Long
    Private pctGraphLeft As Long
    Private NewQ As Long
    Private Xsteps As Byte
    Private Ysteps As Byte
    Private DeltaTime As Single
    Private MyXscaleColor As Long
    Private NumberOfChan As Byte
    Private Const AddUbound As Integer = 100
    Private UboundOfArrTemp As Long
    Private ResultMessage As Integer
    Private mblnUpdateGraphFirstTime As Boolean
    Private iCurMinMax As Integer
    Private intPctXscaleStatus As Integer
    Private vbGreen As System.Drawing.Color = System.Drawing.Color.Green
    Private lngGraphBackColor As System.Drawing.Color
    Private mbytNumberType As Byte
    Private mLxOpt As Long
    Private mlngArrA2DValueOpt As Long
    Private mstrExtremumTypeOpt As String

    ''' <summary>
    ''' Calls back into Master_M_Form on close and clears GraphFormExistsFlag so the main form no
    ''' longer treats a graph window as open.
    ''' </summary>
    Private Sub frmGraph_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim A2D As Short = CShort(Me.Tag)

        Master_M_Form.Show_Hide_A2D(True)

        Master_M_Form.GraphFormExistsFlag = False
    End Sub

    Private Sub frmGraph_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Start_Form_Initialize()
    End Sub
    Public Sub Start_Form_Initialize()
        Start_Form_Load()
    End Sub

    ''' <summary>
    ''' Lays out the form first, then captures the range texts that InitRTGraph has just written as
    ''' the starting MinT/MaxT values, and clears the error label.
    ''' </summary>
    Public Sub Start_Form_Load()
        InitRTGraph()

        MinT = Me.txtMinRange.Text
        MaxT = Me.txtMaxRange.Text
        LblErr_Msg.Text = ""

    End Sub
    ''' <summary>
    ''' Reads settings from Master_M_Form, using its defaults when text is not numeric, then places
    ''' the controls using fixed sizes and the primary screen size. Most controls are placed
    ''' relative to Frame1, so changing Frame1's size or position moves the whole layout.
    ''' </summary>
    Public Sub InitRTGraph()
        ' Maximum trackers start at 0 and minimum trackers at 65536, so the minimums start above
        ' the maximums.
        LCurMax = 0
        LCurMin = 65536
        LNextMax = 0
        LNextMin = 65536
        LGlobMaxReading = 0
        LGlobMinReading = 65536
        ' The values read below from Master_M_Form's text or its defaults decide what MaxTemp and
        ' MinTemp hold when this method ends.
        MaxTemp = 32768
        MinTemp = 0
        MaxTemp = fMaximumLoad
        MaxTemp = AddUbound
        MinTemp = -0.01 * fMaximumLoad
        SamplingRate = 1 / 50
        If IsNumeric2(Master_M_Form.TxtGraphMaxWgt_Text) = True Then
            MaxTemp = Master_M_Form.TxtGraphMaxWgt_Text
        Else
            MaxTemp = Master_M_Form.TxtGraphMaxWgt_Text_Def
        End If

        If IsNumeric2(Master_M_Form.TxtGraphMinWgt_Text) = True Then
            MinTemp = Master_M_Form.TxtGraphMinWgt_Text
        Else
            MinTemp = Master_M_Form.TxtGraphMinWgt_Text_Def
        End If

        If IsNumeric2(Master_M_Form.TxtSamplingRate_sec_Text) = True Then
            SamplingRate = Master_M_Form.TxtSamplingRate_sec_Text
        Else
            SamplingRate = 0.02

        End If


        ' Converted before SamplingRate is reassigned below, so iSamplingRate holds the user's
        ' sampling period in milliseconds; for example 0.5 sec gives 500.
        Master_M_Form.iSamplingRate = SamplingRate * 1000 ' to change sec to ms.

        ' From here SamplingRate holds sTemperatureSumpFactor or 0.02; the sampling period itself
        ' has already been passed on above.
        If IsNumeric2(Master_M_Form.sTemperatureSumpFactor) = True Then
            SamplingRate = Master_M_Form.sTemperatureSumpFactor
        Else
            SamplingRate = 0.02

        End If

        If IsNumeric2(Master_M_Form.sGraphHeight4Win7) = True Then
            iGraphHeight4Win7 = Master_M_Form.sGraphHeight4Win7
        Else
            iGraphHeight4Win7 = Master_M_Form.sGraphHeight4Win7_Def

        End If
        ' Screen-derived maximized geometry: a 1920 by 1080 screen gives FCW 1920, FCH 540,
        ' TaskBarHeight 81 and HHMax 918.
        FCW = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        FCH = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2
        TaskBarHeight = 0.15 * FCH
        NumberOfPoints = AddUbound
        TMax = 0
        LMax = 0
        WMax = FCW
        HHMax = FCH * 1.7

        Dim iScreenHeight As Integer
        Dim iScreenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        iScreenHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height

        Me.Width = 200
        Me.Height = iGraphHeight4Win7

        ' Frame1 is the reference rectangle: the Y scale fills the 60-pixel column to its left,
        ' the X scale strip lies directly under it, and the range and time boxes border those
        ' strips.
        Frame1.Height = 55
        Dim H_pctGraph As Integer = pctGraph.Top
        Dim H_pctxScale As Integer = Frame1.Top

        Frame1.Left = 60
        pctGraph.Top = 0
        pctGraph.Left = 0

        pctXscale.Top = Frame1.Height + Frame1.Top
        pctXscale.Left = Frame1.Left
        pctXscale.Width = Frame1.Width
        pctXscale.Height = txtMinRange.Height

        ' The graph picture box runs from the top of the form down to the X scale strip.
        pctGraph.Height = pctXscale.Top

        pctYscale.Top = Frame1.Top
        pctYscale.Left = 0
        pctYscale.Width = Frame1.Left
        pctYscale.Height = Frame1.Height
        txtMaxRange.Top = pctYscale.Top - txtMaxRange.Height
        txtMinRange.Top = pctYscale.Top + pctYscale.Height
        txtMaxRange.Left = 0
        txtMinRange.Left = 0
        txtMaxRange.Width = pctYscale.Width
        txtMinRange.Width = txtMaxRange.Width
        txtMaxRange.Text = MaxTemp
        txtMinRange.Text = MinTemp
        TxtMaxTime.Top = pctXscale.Top + pctXscale.Height
        TxtMinTime.Top = TxtMaxTime.Top
        TxtMaxTime.Height = txtMinRange.Height
        TxtMinTime.Height = TxtMaxTime.Height
        TxtMinTime.Left = pctXscale.Left
        ' Right-aligns the max time box with the X scale's right end; the time unit label is then
        ' placed 1.9 of its own widths to the left of it.
        TxtMaxTime.Left = pctXscale.Left + pctXscale.Width - TxtMaxTime.Width
        TxtMaxTime.Enabled = False
        TxtMinTime.Enabled = False
        LbLLast_sampleValue.Text = Master_M_Form.sLastSampleValue
        LbLWgtSamplingRate.Text = "Weight Sampling Rate: Each " + Master_M_Form.TxtSamplingRate_sec_Text + " sec."
        LbLLast_sample.Text = "Last sample:"
        LbLLast_sampleUnit.Text = Master_M_Form.lblUnitNameWGT.Text
        LbLSPstateD.Top = 0
        ' Measured against the 200-pixel form width set above.
        LbLSPstateD.Left = Me.Width - 2 * LbLSPstateD.Width
        LbLUnit.Top = txtMaxRange.Top
        LbLUnit.Height = txtMaxRange.Height
        LbLUnit.Left = txtMaxRange.Left + txtMaxRange.Width
        LbLTimeUnit.Top = TxtMaxTime.Top
        LbLTimeUnit.Height = TxtMaxTime.Height

        LbLTimeUnit.Left = TxtMaxTime.Left - 1.9 * LbLTimeUnit.Width
        ' Hides the form's text boxes and labels, then shows again only the core graph controls;
        ' the labels made visible after this are the ones this form keeps updated.
        DoVisible_State_For_Auxiliary_Controls(False)
        ' show Oscilloscope instead of bar graph only
        OscGraph.Top = pctGraph.Top
        OscGraph.Left = pctGraph.Left
        OscGraph.Width = Frame1.Width
        OscGraph.Height = pctGraph.Height
        ' Initial grid of ten columns across and nine rows down; the scale paint handlers later
        ' reset both steps to match their ticks.
        OscGraph.GridStepX = pctXscale.Width / 10
        OscGraph.GridStepY = pctYscale.Height / 9

        LbLWgtSamplingRate.Visible = True
        LbLLast_sample.Visible = True
        LbLLast_sampleValue.Visible = True
        LbLLast_sampleUnit.Visible = True
        ' The period is rounded to whole seconds, so 9.6 counts as 10 and shows the countdown.
        ' Text that is not numeric falls back to the 0.02 default, as for the fields above.
        If IsNumeric2(Master_M_Form.TxtSamplingRate_sec_Text) = True Then
            iWgtSample_sec = CSng(Master_M_Form.TxtSamplingRate_sec_Text)
        Else
            iWgtSample_sec = 0.02
        End If
        ' With the non-numeric fallback, 0.02 stored in the Integer field becomes 0, so the
        ' countdown stays hidden; otherwise iNextSampleCounter starts at the full period.
        If iWgtSample_sec >= ciShowNextSample_sec Then
            LbLNextSample.Text = "Next sample in "
            iNextSampleCounter = iWgtSample_sec
            Me.LbLNextSampleValue.Text = iWgtSample_sec
            Me.LbLNextSampleUnit.Text = "sec."
            Me.LbLNextSample.Visible = True
            Me.LbLNextSampleValue.Visible = True
            Me.LbLNextSampleUnit.Visible = True
        Else
            Me.LbLNextSample.Visible = False
            Me.LbLNextSampleValue.Visible = False
            Me.LbLNextSampleUnit.Visible = False
        End If

        btnRestore.Top = 0
        btnRestore.Width = 25
        btnRestore.Height = 25
        btnMaximize.Width = 25
        btnMaximize.Height = 25
        ' The two click handlers swap the buttons' visibility, so in one spot they act as a single
        ' toggle.
        btnMaximize.Location = btnRestore.Location
        '=========Add tool tip to identify each button taskbar functionality
        ToolTipRT_Graph = New ToolTip
        ToolTipRT_Graph.AutoPopDelay = 5000
        ToolTipRT_Graph.InitialDelay = 100
        ToolTipRT_Graph.ReshowDelay = 50
        ToolTipRT_Graph.ShowAlways = True

        ' Tooltips name the action the window takes: btnRestore maximizes and btnMaximize restores
        ' down, matching ChangeFormSize.
        ToolTipRT_Graph.SetToolTip(Me.btnMaximize, "Restore Down")
        ToolTipRT_Graph.SetToolTip(Me.btnRestore, "Maximize")
        ToolTipRT_Graph.SetToolTip(Me.BtnCopyLogFile, "Copy - Click to produce a copy of current Log file.")
        ToolTipRT_Graph.SetToolTip(Me.OscGraph, "CATCH & WATCH: Click to produce a screenshot of the current graph.")

        LbLUnit.Text = Master_M_Form.lblUnitNameWGT.Text
    End Sub
    ''' <summary>
    ''' Me.Controls lists only the form's direct children, so text boxes and labels inside
    ''' containers keep their state. The lines after the loop show the controls the graph always
    ''' needs, whatever FT is.
    ''' </summary>
    Private Sub DoVisible_State_For_Auxiliary_Controls(ByVal FT As Boolean)
        Dim X As Control
        Dim Res As String
        For Each X In Me.Controls
            Res = X.Name
            If TypeOf X Is TextBox Then
                X.Visible = FT
            End If
            If TypeOf X Is Label Then
                X.Visible = FT
            End If

        Next
        txtMinRange.Visible = True
        txtMaxRange.Visible = True
        TxtMinTime.Visible = True
        TxtMaxTime.Visible = True
        OscGraph.Visible = True
        LbLUnit.Visible = True
        LbLTimeUnit.Visible = True
        Me.WindowState = FormWindowState.Normal
    End Sub
    Private Sub pctGraph_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pctGraph.Paint
        DoPoint(e)

    End Sub
    ''' <summary>
    ''' Only records the frame width in curWidthPixelNumber each time the graph picture box
    ''' repaints; nothing is drawn here.
    ''' </summary>
    Private Sub DoPoint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Curg As Graphics = e.Graphics
        Dim myGraphicsPanel As Drawing.Graphics = e.Graphics
        Dim Direction As Single
        Dim dScale As Object
        Direction = 0.1
        myGraphicsPanel = e.Graphics
        Dim LMax As Long
        Dim iTag As Short = CShort(Me.Tag)
        LMax = Frame1.Width


        curWidthPixelNumber = LMax
    End Sub
    ''' <summary>
    ''' Draws six value labels at steps of 1/7 from txtMn to txtMx, rising from the bottom, each
    ''' with a 5-pixel tick at the right edge. For txtMn 0, txtMx 70 and height 350, I = 1 gives y
    ''' 300 and label 10.0.
    ''' </summary>
    Private Sub pctXorYscale_Paint(ByVal pctScale As PictureBox, ByVal txtMn As Single, ByVal txtMx As Single, ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Res As String
        Dim CurGr As Graphics = e.Graphics
        Dim myFont As System.Drawing.Font = pctScale.Font

        Dim I As Short, DeltaYm As Single
        Dim HHH As Single
        Dim SmallScale As Short
        Dim yLin As Single
        Dim BlackPen As New System.Drawing.Pen(Drawing.Color.Black)
        'creates and initializes an instance of blackPen with the
        'color element of Color.black 

        Dim BrushObject As Drawing.Brush = New SolidBrush(Drawing.Color.Red)
        Dim Div As Single = 7
        Dim Steps As Single
        HHH = pctScale.Height
        Steps = HHH / Div

        Dim xY1, xY2, yX1, yX2 As Single
        Dim MnXY, MxXY As Single
        Dim DltXY As Single
        MnXY = txtMn
        MxXY = txtMx
        xY1 = pctScale.Width
        xY2 = pctScale.Width - 5
        For I = 1 To Div - 1
            yLin = I * Steps
            yX1 = HHH - yLin
            yX2 = yX1
            DltXY = MnXY + I * (MxXY - MnXY) / Div
            Res = DltXY.ToString("0.0")
            CurGr.DrawString(Res, myFont, BrushObject, 20, yX1 - 6)
            yX1 = HHH - yLin
            yX2 = yX1
            CurGr.DrawLine(BlackPen, xY1, yX1, xY2, yX2)
        Next I
    End Sub
    Private Sub pctXscale_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pctXscale.Paint
        Dim Locate As Integer
        Dim iTag As Short
        Locate = Convert.ToInt32(Me.Tag)
        DoPaint_Xscale(e)


    End Sub
    ''' <summary>
    ''' Advances every used time label by one per call; with the interval set to 1000 ms, one call
    ''' per second makes the labels count elapsed seconds. Empty slots (-1) stay empty.
    ''' </summary>
    Public Sub ChangeXscale()
        tmrGraph.Interval = 1000
        Dim N3, N4 As Byte
        Dim error_Renamed As Exception
        Dim ixx As Object, Time As Integer
        For N3 = 1 To XscaleMax
            Try
                If TimeX(N3) >= 0 Then TimeX(N3) += 1
            Catch ex As Exception
                DoStop()
            End Try
        Next N3
        Try
            ' The boxes hold numbers as text; adding 1 converts the text to a number and back.
            ' Empty text, or text that does not convert, stops the graph through DoStop.
            If TxtMinTime.Text <> "" Then
                TxtMinTime.Text += 1
            Else
                DoStop()
            End If

            If TxtMaxTime.Text <> "" Then
                TxtMaxTime.Text += 1
            Else
                DoStop()
            End If

        Catch error_Renamed
            DoStop()
        End Try

        ' Repaints so DoPaint_Xscale draws the new values.
        Me.pctXscale.Invalidate()
    End Sub
    ''' <summary>
    ''' Splits the X strip into Locate equal steps, one per 100 pixels plus one: a 600-pixel strip
    ''' gives Locate 7 and a step of about 85.7, with labels TimeX(1) to TimeX(6) at 85.7, 171.4 and
    ''' so on. Ticks are stepped in from the right edge and land on the same positions because the
    ''' spacing is uniform.
    ''' </summary>
    Private Sub DoPaint_Xscale(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myString As String
        Dim Curg As Graphics = e.Graphics
        Dim myFont As System.Drawing.Font = Me.pctYscale.Font
        Dim iTag As Short
        Dim Divide As Single
        Dim BlackPen As New System.Drawing.Pen(Drawing.Color.Black)
        'creates and initializes an instance of blackPen with the
        'color element of Color.black 

        Dim BrushObject As Drawing.Brush = New SolidBrush(Drawing.Color.Black)
        'creates and initializes an instance of BrushObject with 
        'color element of Color.black 
        Dim Locate As Single
        Dim Xleft, Xright, xLin As Single
        Dim EndTime As Single
        Dim StartTime As Single

        Locate = 20
        Dim sngTimeEnd As Single = pctXscale.Width
        ' Strips under 120 pixels get no scale and leave XscaleMax unchanged.
        If sngTimeEnd < 120 Then
            BlackPen.Dispose()
            BrushObject.Dispose()
            Exit Sub
        End If

        Locate = 1 + CInt(sngTimeEnd / 100)
        iTag = Me.Tag
        ' Shared with ChangeXscale and Do_Sortiii, which loop over the same number of slots.
        XscaleMax = Locate
        Dim Steps As Single, iRatio As Single
        Dim YtopGen As Single = 1.1
        Dim Steps1 As Single
        Steps = sngTimeEnd / Locate
        Dim X1, X2, Y1, Y2 As Single

        X1 = CSng(TxtMinTime.Text)
        X2 = CSng(TxtMaxTime.Text)
        Y1 = 0
        Y2 = 5
        For I As Short = 1 To Locate - 1
            xLin = I * Steps
            Xleft = xLin
            X2 = Xleft
            myString = CStr(TimeX(I))
            ' Slots at -1 were cleared, so they draw no label.
            If CDbl(myString) >= 0 Then
                Curg.DrawString(myString, myFont, BrushObject, Xleft, 0)
            End If

            Xright = sngTimeEnd - xLin
            X2 = Xright
            Curg.DrawLine(BlackPen, X2, Y1, X2, Y2)

        Next I

        ' Keeps the oscilloscope's vertical grid lines on the tick marks.
        OscGraph.GridStepX = Steps
        BlackPen.Dispose()
        BrushObject.Dispose()

    End Sub
    ''' <summary>
    ''' Runs only while Flag_Do_GraphTimer_ON is set; frmGraph_Closing clears that flag so late
    ''' ticks exit before touching controls. Each section has its own Try, so a failure in one calls
    ''' DoStop and the later sections still run.
    ''' </summary>
    Private Sub tmrGraph_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrGraph.Tick

        If Flag_Do_GraphTimer_ON = True Then
            ChangeXscale()
        Else
            Exit Sub
        End If

        Try
            LbLLast_sampleValue.Text = Master_M_Form.sLastSampleValue
            ' Shows the value before decrementing it, so a 10-second period displays 10, 9, ... 1
            ' and then 10 again.
            If iWgtSample_sec >= ciShowNextSample_sec Then
                LbLNextSampleValue.Text = iNextSampleCounter
                iNextSampleCounter = iNextSampleCounter - 1
                If iNextSampleCounter = 0 Then iNextSampleCounter = iWgtSample_sec
            End If

        Catch ex As Exception
            DoStop()
        End Try
        Try
            ' On the first tick the lower labels are placed twice; after that, once per tick.
            If Flag_1 = False Then
                Locate_Down_param()
                Flag_1 = True
            End If
            Locate_Down_param()
        Catch ex1 As Exception
            DoStop()
        End Try
        Try
            ' A red sample value and the shake mark an active message in lblMsg_text; otherwise
            ' the value goes back to black.
            If lblMsg_text.Visible = True Then
                Dim ic As Integer = 3
                LbLLast_sampleValue.ForeColor = System.Drawing.Color.Red
                ' A toggle flips on every tick, so the message jiggles between two positions on
                ' alternate ticks. The sample value moves the opposite way.
                Flag_MsgJiggle = Not Flag_MsgJiggle
                If Flag_MsgJiggle Then
                    lblMsg_text.Left = lblMsg_text.Left + ic
                    LbLLast_sampleValue.Left = LbLLast_sampleValue.Left - ic
                Else
                    lblMsg_text.Left = lblMsg_text.Left - ic
                    LbLLast_sampleValue.Left = LbLLast_sampleValue.Left + ic
                End If

            Else
                LbLLast_sampleValue.ForeColor = Drawing.Color.Black
            End If
        Catch ex2 As Exception
            DoStop()
        End Try
    End Sub
    ''' <summary>
    ''' Applies the given geometry only when the form's Top is exactly -30; at any other position
    ''' the form is left as it is.
    ''' </summary>
    Public Sub DoFormLocationAndSize(ByVal Top As Integer, ByVal Left As Integer, ByVal Width As Integer, ByVal Height As Integer)

        If Me.Top = -30 Then
            Me.WindowState = FormWindowState.Normal
            Me.Top = Top
            Me.Left = Left
            Me.Width = Width
            Me.Height = Height
        End If

    End Sub
    Public Sub RememberFormLocationAndSize(ByRef Top As Integer, ByRef Left As Integer, ByRef Width As Integer, ByRef Height As Integer)
        Top = Me.Top
        Left = Me.Left
        Width = Me.Width
        Height = Me.Height
    End Sub
    ''' <summary>
    ''' A visible btnMaximize means btnRestore was just clicked: save the current geometry, then
    ''' apply the screen-derived maximum. Otherwise restore the geometry saved at the last maximize;
    ''' before any maximize those fields are still 0.
    ''' </summary>
    Private Sub ChangeFormSize()
        If btnMaximize.Visible = True Then
            GetLocation(Told, Lold, Wold, Hold)
            SetLocation(TMax, LMax, WMax, HHMax)
        Else
            SetLocation(Told, Lold, Wold, Hold)

        End If

    End Sub
    Private Sub GetLocation(ByRef T As Integer, ByRef L As Integer, ByRef W As Integer, ByRef H As Integer)
        T = Me.Top
        L = Me.Left
        W = Me.Width
        H = Me.Height
    End Sub
    Private Sub SetLocation(ByVal T As Integer, ByVal L As Integer, ByVal W As Integer, ByVal H As Integer)
        Me.Top = T
        Me.Left = L
        Me.Width = W
        Me.Height = H

    End Sub
    ''' <summary>
    ''' Pins the maximize/restore and copy buttons to the top right, 44 pixels in from the form's
    ''' width, and stretches the error label between the Y scale and the copy button. Also restarts
    ''' StartTimeForGraph and has Master_M_Form recompute its screenshot size.
    ''' </summary>
    Private Sub Me_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim iMargin As Integer = 70
        btnRestore.Left = Me.Width - 44
        btnMaximize.Left = btnRestore.Left
        BtnCopyLogFile.Left = btnRestore.Left - btnRestore.Width
        BtnCopyLogFile.Top = btnRestore.Top
        LblErr_Msg.Width = OscGraph.Width - (Me.Width - BtnCopyLogFile.Left)
        LblErr_Msg.Left = OscGraph.Left + pctYscale.Width
        LblErr_Msg.Top = BtnCopyLogFile.Top + (BtnCopyLogFile.Height - LblErr_Msg.Height)

        Locate_Down_param()

        LblErr_Msg.Visible = True
        Paint_XscaleCounter += 1
        StartTimeForGraph = GetTickCount()
        Master_M_Form.Do_iScreen_Shot_Size()
    End Sub
    ''' <summary>
    ''' Every resize invalidates all three picture boxes, clears the time labels through InitXscale
    ''' and resets the main form's graph counter and start time, so the time axis starts again from
    ''' zero.
    ''' </summary>
    Private Sub frmGraph_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        pctGraph.Invalidate()
        pctYscale.Invalidate()
        pctXscale.Invalidate()
        Dim Tg As Byte
        Tg = sender.tag
        Dim SizeString As String
        Master_M_Form.GraphCounter = 0
        Master_M_Form.GraphStartTime = Master_M_Form.GetTickCount_Ext()
        InitXscale()

        picHold = picHnew
        picHnew = pctYscale.Height

        ' clickCounter alternates on each resize, so DoFormLocationAndSize is tried on every
        ' second one, and it acts only when Top is -30.
        If clickCounter = 0 Then
            clickCounter = 1
        Else
            DoFormLocationAndSize(oldTop, oldLeft, oldWidth, oldHeight)
            clickCounter = 0
        End If
        ' Geometry is remembered only while the form is under 70% of the main form's height and
        ' 90% of its width and its top lies below the main form's height.
        If Me.Height < 0.7 * Master_M_Form.Height AndAlso Me.Width < 0.9 * Master_M_Form.Width AndAlso Me.Top > Master_M_Form.Height Then
            RememberFormLocationAndSize(oldTop, oldLeft, oldWidth, oldHeight)
            clickCounter = 0
        End If

    End Sub
    ''' <summary>
    ''' Shifts TimeX(0..8) up one slot into TimeX(1..9), walking downward so no value is overwritten
    ''' before it is copied; it stops at the first empty (-1) source slot, and TimeX(0) keeps its
    ''' value.
    ''' </summary>
    Public Sub Do_Shiftyyy()
        Dim I As Integer
        For I = 9 To 1 Step -1
            If TimeX(I - 1) < 0 Then Exit For
            TimeX(I) = TimeX(I - 1)
        Next
    End Sub

    ''' <summary>
    ''' Bubble sort of TimeX(0..XscaleMax) into ascending order, repeating passes until one makes no
    ''' swap, so empty -1 slots gather at the front. The largest value, now at XscaleMax, becomes
    ''' the max time text. It does nothing when XscaleMax is below 2.
    ''' </summary>
    Public Sub Do_Sortiii()
        Dim temp As Integer
        Dim N3 As Short
        Dim Swapiii As Boolean
        If XscaleMax < 2 Then Exit Sub
        Do
            Swapiii = True
            For N3 = 1 To XscaleMax
                If TimeX(N3) < TimeX(N3 - 1) Then

                    temp = TimeX(N3 - 1)
                    TimeX(N3 - 1) = TimeX(N3)
                    TimeX(N3) = temp
                    Swapiii = False
                End If
            Next
        Loop Until Swapiii = True
        TxtMaxTime.Text = TimeX(XscaleMax)

    End Sub

    ''' <summary>
    ''' Marks all 31 slots empty, then, when XscaleMax is above 1, puts 0 in the rightmost slot and
    ''' shows 0 as the max time. ChangeXscale advances only non-negative slots, so that single label
    ''' counts up from 0 after each reset.
    ''' </summary>
    Public Sub InitXscale()
        Dim N3 As Byte
        For N3 = 0 To 30
            TimeX(N3) = -1

        Next
        iRightIndReSise = TimeCounter
        XscaleIsReady = False
        XscaleCounter = 0
        If XscaleMax > 1 Then
            TimeX(XscaleMax) = 0
            TxtMaxTime.Text = 0
        End If
        TxtMinTime.Visible = False
    End Sub

    ''' <summary>
    ''' Forces 30 time slots before the reset, so the starting 0 goes into the top slot.
    ''' </summary>
    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        btnRestore.Visible = False
        btnMaximize.Visible = True
        ChangeFormSize()
        XscaleMax = 30
        InitXscale()

    End Sub

    ''' <summary>
    ''' Keeps the XscaleMax from the last X-scale paint.
    ''' </summary>
    Private Sub btnMaximize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaximize.Click
        btnMaximize.Visible = False
        btnRestore.Visible = True
        ChangeFormSize()

        InitXscale()
    End Sub

    ''' <summary>
    ''' Divides the Y scale into eight bands: OscGraph is stretched to the scale's height with
    ''' GridStepY of height/8, and seven labels are drawn at min + I*(max-min)/8. With range 0 to 80
    ''' and height 400, I = 1 draws 10 at y 350 and I = 7 draws 70 at y 50.
    ''' </summary>
    Private Sub pctYscale_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pctYscale.Paint
        Dim myString As String
        Dim myString1 As String
        Dim DeltaYm, DeltaLbl, Steps As Single
        Dim Divide As Single
        Dim Curg1 As Graphics = pctGraph.CreateGraphics()
        Dim Curg As Graphics = e.Graphics

        Dim myFont As System.Drawing.Font = Me.pctYscale.Font
        Dim I As Short
        Dim BlackPen As New System.Drawing.Pen(Drawing.Color.Black)
        Dim YellowPen As New System.Drawing.Pen(Drawing.Color.Yellow)
        'creates and initializes an instance of blackPen with the
        'color element of Color.black 

        Dim BrushObject As Drawing.Brush = New SolidBrush(Drawing.Color.Black)
        'creates and initializes an instance of BrushObject with 
        'color element of Color.black 
        Dim HHH As Single, rMaxY As Single
        'SCALE FACTOR
        Dim Div As Single = 8
        Dim yLin As Single
        Dim PtPos As Single
        Dim StepCount As Integer

        HHH = pctYscale.Height


        OscGraph.Top = 0

        OscGraph.Height = HHH


        OscGraph.Maximum = HHH
        ' The 0.145 step is replaced on the next lines by exactly height/8, so grid rows line up
        ' with the labels.
        OscGraph.GridStepY = 0.145 * HHH
        Steps = 1 / Div
        OscGraph.GridStepY = Steps * HHH
        StepCount = OscGraph.GridStepY * Div
        Divide = HHH / Div
        Divide = OscGraph.GridStepY
        Dim yY11, yY22, xx1, xx2 As Single
        Dim minYX, maxYX As Single
        Dim minY, maxY As Single
        Dim curYX, curILabel, curIwidth As Single, curStartY, curEndY As Single
        Dim DeltaYX As Single
        Dim AutoFormat As String
        ' Non-numeric range text falls back to MinTemp and MaxTemp as set by InitRTGraph.
        If IsNumeric2(Me.txtMinRange.Text) = True Then minYX = CSng(Me.txtMinRange.Text) Else minYX = CSng(MinTemp)
        If IsNumeric2(Me.txtMaxRange.Text) = True Then maxYX = CSng(Me.txtMaxRange.Text) Else maxYX = CSng(MaxTemp)
        DeltaYm = maxYX - minYX

        yY11 = pctYscale.Width
        yY22 = pctYscale.Width - 5
        DeltaLbl = maxYX - minYX
        AutoFormat = GetAutoFormat(DeltaLbl)
        For I = 1 To Div - 1
            xx1 = I * Divide
            yLin = HHH - xx1
            xx2 = yLin

            curILabel = minYX + I * DeltaLbl / Div
            myString = Format(curILabel, AutoFormat)
            ' LBLAutosize only measures the string: its width after the text is set is used to
            ' right-align the label 16 pixels in from the scale's right edge.
            LBLAutosize.Text = myString
            LBLAutosize.Left = sender.Width - LBLAutosize.Width - 16
            Curg.DrawString(myString, myFont, BrushObject, LBLAutosize.Left, yLin - 6)

            ' The tick is drawn 5 pixels above the label's reference line.
            yLin = HHH - xx1 - 5
            xx2 = yLin
            Curg.DrawLine(BlackPen, yY11, yLin, yY22, xx2)

        Next
        Curg1.Dispose()
        BlackPen.Dispose()
        YellowPen.Dispose()
        BrushObject.Dispose()
    End Sub


    ''' <summary>
    ''' Each click flips Master_M_Form.Flag_Stop_RT_Graph, so clicks alternate between its two
    ''' states, and sets the trace's second ray colour.
    ''' </summary>
    Private Sub OscGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OscGraph.Click
        Master_M_Form.Flag_Stop_RT_Graph = Not Master_M_Form.Flag_Stop_RT_Graph
        OscGraph.RayColor2 = Drawing.Color.LightYellow

    End Sub

    Private Sub ContMenuDoCopyLogFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Starts TmrCopyMsg's blink of LblErr_Msg from step 0.
    ''' </summary>
    Private Sub BtnCopyLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopyLogFile.Click

        ' Only incremented here. The main window copies the log and enables the button again.
        CopyLogFileCounter += 1
        BtnCopyLogFile.Enabled = False
        ' ================================
        ' set the flags values
        Flag_CopyLogFileCounter = True
        iFlag_CopyLogFileCounter = 0
        Me.TmrCopyMsg.Enabled = True

    End Sub
    ''' <summary>
    ''' Ticks 1 to 6 alternate the error label: odd ticks turn it white and shift it 2 pixels left,
    ''' even ticks turn it red and shift it 2 pixels right, so after six steps it is back in place
    ''' and red. The seventh tick stops the timer and clears the flag.
    ''' </summary>
    Private Sub TmrCopyMsg_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrCopyMsg.Tick
        If Flag_CopyLogFileCounter = True Then
            iFlag_CopyLogFileCounter += 1
            If iFlag_CopyLogFileCounter > 6 Then
                iFlag_CopyLogFileCounter = 0
                TmrCopyMsg.Enabled = False
                Flag_CopyLogFileCounter = False
                Exit Sub
            End If

            If iFlag_CopyLogFileCounter Mod 2 = 0 Then
                LblErr_Msg.Left += 2
                LblErr_Msg.ForeColor = Color.Red
            Else
                LblErr_Msg.ForeColor = Color.White
                LblErr_Msg.Left -= 2
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stacks the sampling-rate line under the time boxes and the next-sample/last-sample row under
    ''' that; the next-sample labels run rightward from Frame1's left edge, the last-sample labels
    ''' are right-aligned to Frame1's right edge, and lblMsg_text sits just above the row.
    ''' </summary>
    Public Sub Locate_Down_param()
        ' TxtMaxTime shares TxtMinTime's row; Mono does not move the hidden TxtMinTime on resize.
        LbLWgtSamplingRate.Top = TxtMaxTime.Top + TxtMaxTime.Height + 5
        LbLNextSample.Top = LbLWgtSamplingRate.Top + LbLWgtSamplingRate.Height + 5
        LbLLast_sample.Top = LbLNextSample.Top
        Me.LbLLast_sampleValue.Top = LbLNextSample.Top
        Me.LbLLast_sampleUnit.Top = LbLNextSample.Top
        Me.LbLNextSampleValue.Top = LbLNextSample.Top
        Me.LbLNextSampleUnit.Top = LbLNextSample.Top
        LbLWgtSamplingRate.Left = Frame1.Left
        lblMsg_text.Top = LbLNextSampleUnit.Top - lblMsg_text.Height - 3
        LbLNextSample.Left = Frame1.Left
        LbLNextSampleValue.Left = LbLNextSample.Left + LbLNextSample.Width + 3
        LbLNextSampleUnit.Left = LbLNextSampleValue.Left + LbLNextSampleValue.Width + 3
        LbLNextSampleValue.Height = LbLNextSample.Height
        LbLNextSampleUnit.Height = LbLNextSample.Height
        LbLLast_sampleUnit.Left = Frame1.Left + Frame1.Width - LbLLast_sampleUnit.Width
        LbLLast_sampleValue.Left = LbLLast_sampleUnit.Left - LbLLast_sampleValue.Width - 3
        LbLLast_sample.Left = LbLLast_sampleValue.Left - LbLLast_sample.Width - 3
        lblMsg_text.Left = Frame1.Left + Frame1.Width - lblMsg_text.Width
        LbLMaxGraphWgt_Limit.Left = 0
        LbLMinGraphWgt_Limit.Left = 0
        LbLMaxGraphWgt_Limit.Width = Me.Width
        LbLMinGraphWgt_Limit.Width = Me.Width
        If Master_M_Form.iSelectedRange = 3 Then
            LbLMaxGraphWgt_Limit.Top = -10
            LbLMinGraphWgt_Limit.Top = -10
            Exit Sub
        End If

        Dim MaxValue As Single
        Dim MinValue As Single
        ' Reads the graph range from Master_M_Form, not from the range boxes that the Y scale
        ' paints from.
        If IsNumeric2(Master_M_Form.TxtGraphMaxWgt_Text) = True Then MaxValue = Master_M_Form.TxtGraphMaxWgt_Text Else MaxValue = Master_M_Form.TxtGraphMaxWgt_Text_Def
        If IsNumeric2(Master_M_Form.TxtGraphMinWgt_Text) = True Then MinValue = Master_M_Form.TxtGraphMinWgt_Text Else MinValue = Master_M_Form.TxtGraphMinWgt_Text_Def
        Dim temp As Single
        Dim maxi, i As Integer
        Dim HHH As Single
        HHH = pctYscale.Height
        Dim MaxYval, Step1, XScaleShift As Single

        ' The log limit weights are mapped to pixel rows within the Y scale's height; the 2-pixel
        ' labels serve as horizontal lines brought in front of the oscilloscope.
        temp = CSng(Master_M_Form.TxtLog_MaxWgt_Text)

        maxi = Get_CurY(MinValue, MaxValue, HHH, temp)
        temp = CSng(Master_M_Form.TxtLog_MinWgt_Text)
        i = Get_CurY(MinValue, MaxValue, HHH, temp)
        LbLMaxGraphWgt_Limit.Top = maxi
        LbLMinGraphWgt_Limit.Top = i
        LbLMaxGraphWgt_Limit.Height = 2
        LbLMinGraphWgt_Limit.Height = 2
        LbLMaxGraphWgt_Limit.BringToFront()
        LbLMinGraphWgt_Limit.BringToFront()
    End Sub

    ''' <summary>
    ''' Maps a value to a pixel row, with Ymax at row 0 and Ymin at row HHH: Ymin 0, Ymax 100, HHH
    ''' 200 and CurY 25 give 150. Values outside the range give rows above 0 or below HHH. Equal
    ''' bounds make the division non-finite, and the conversion to Int32 then raises an overflow
    ''' error, which the graph timer's handler routes to DoStop.
    ''' </summary>
    Public Function Get_CurY(ByVal Ymin As Single, ByVal Ymax As Single, ByVal HHH As Single, ByVal CurY As Single) As Integer
        Dim temp As Int32
        temp = HHH * (1 - (CurY - Ymin) / (Ymax - Ymin))
        Return temp
    End Function
    ''' <summary>
    ''' Stops the graph timer's work before the form closes; tmrGraph_Tick checks this flag first.
    ''' </summary>
    Private Sub frmGraph_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Flag_Do_GraphTimer_ON = False
    End Sub


End Class
