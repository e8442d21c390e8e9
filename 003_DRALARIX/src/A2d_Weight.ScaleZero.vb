' Drives a two-channel weighing board over a serial port and builds the form's left and right
' scale panels at run time. Each board exchange writes a short command on m_CommPort, waits, then
' reads the reply from InputStreamString, usually trimmed to the count ReadCOM returns.
' CreateLeftAndRightScales clones template controls into slots 1 and 2 of the LR arrays and tags
' each zero button with its channel, so one pair of click handlers serves both scales. The
' handlers only store a request in Flag_Do_Zero: the channel for a manual zero, or channel + 10
' for a calibration zero. Do_Zero and Do_ZeroCalibration do the port exchange, refresh the weight
' through Show_weightsFrom2Channels, and clear the flag and re-enable the button when the board
' answers as expected; Do_Zero also steps iFlag_Truck_Status through its two zero stages.
Option Strict Off
Option Explicit On 
Imports NineRays.Win.Widgets
Imports System.Messaging
Imports System.DirectoryServices
Imports System.Configuration.Install
Imports SDMan
Imports System.IO
Imports System.Web.Services
Imports System.Web.Services.WebService
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MSCommLib

Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function Is_theBoard_in_XXX_Mode() As Boolean
        ' In this function we can check the A2D board mode.
        ' If Mode = XXX-mode then return true, otherwise false.

        Is_theBoard_in_XXX_Mode = False
        ' Any exception during the exchange is logged and the function returns False, so a port
        ' failure looks the same as a board in another mode.
        Try
            m_CommPort.WriteCOM("V")
            Threading.Thread.Sleep(10)
            Application.DoEvents()
            ' TimeoutCounter goes up by one on every call, whether or not the reply matches.
            TimeoutCounter += 1
            Dim A As Integer
            A = m_CommPort.ReadCOM(20)
            ' The whole InputStreamString is kept in sCard_version, not only the ReadCOM count,
            ' and "-mode" anywhere in it counts as a match.
            sCard_version = m_CommPort.InputStreamString
            If sCard_version.IndexOf("-mode") >= 0 Then
                Is_theBoard_in_XXX_Mode = True
                Exit Function
            End If
        Catch E As Exception
            Print_Log_A2D_Wgt("Is_theBoard_in_XXX_Mode() ex " & E.Message)
        End Try

    End Function

    Private Sub LbLErrorMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbLErrorMessage.Click
    End Sub

    ''' <summary>
    ''' Makes iPeriod calls to Beep, each with 50 as its second argument and a first argument that
    ''' falls as 500 / i (500, 250, about 167 for i = 1, 2, 3); zero or negative iPeriod makes no
    ''' call.
    ''' </summary>
    Public Sub Do_Sound(ByVal iPeriod As Integer)
        Dim i As Integer = 1

        For i = 1 To iPeriod
            Beep(500 / i, 50)
        Next
    End Sub

    Private Sub txtUsersNote_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Enter is treated as a rejected entry: the error label is shown and Start is disabled,
        ' while other keys have no effect.
        If e.KeyCode = Keys.Enter Then
            LbLErrorMessage.Text = "Invalid Data"
            LbLErrorMessage.Visible = True
            SetButtonAsEnabled(btnStart, False)
            Exit Sub
        End If

    End Sub
    Public Sub CreateDefaultFolderMonitorData()
        'Before doing anything check that Default folder exists 
        'into the drive that was defined.
        If Not Directory.Exists(DefaultFolderMonitorData) Then
            ' CreateDirectory also creates any missing parent folders, so a nested
            ' DefaultFolderMonitorData path works on the first run.
            Directory.CreateDirectory(DefaultFolderMonitorData)
        End If
    End Sub

    ''' <summary>
    ''' Builds the read ("R") and write ("W") command strings for every register of each channel,
    ''' each ending in a carriage return. The address is id * 1000 plus the register number, so id =
    ''' 1 gives sA2 "1002", sR2 "R1002" + CR and sW2 "W1002" + CR, while id = 0 gives a plain "2".
    ''' </summary>
    Public Sub Init_Calib_Name_R_Command()
        Dim id As Integer = -1
        Dim j As Integer = 0
        Const N_channels As Integer = 4

        id = 0
        ' The loop runs for id = 0 through 4 because of Loop While id <= N_channels, five passes,
        ' so every array filled here needs an upper bound of at least 4.
        Do
            j = id * 1000
            '''''''''''''''''''''''''''''''''''''''''''''''''''''
            sA2_Unit_CH(id) = "" & j + 2
            sR2_Unit_CH(id) = "R" & sA2_Unit_CH(id) & Chr(13)
            sW2_Unit_CH(id) = "W" & sA2_Unit_CH(id) & Chr(13)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            sA3_TotalLoadCellCap_CH(id) = "" & j + 3
            sR3_TotalLoadCellCap_CH(id) = "R" & sA3_TotalLoadCellCap_CH(id) & Chr(13)
            sW3_TotalLoadCellCap_CH(id) = "W" & sA3_TotalLoadCellCap_CH(id) & Chr(13)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''
            sA4_MaximumLoad_CH(id) = "" & j + 4
            sR4_MaximumLoad_CH(id) = "R" & sA4_MaximumLoad_CH(id) & Chr(13)
            sW4_MaximumLoad_CH(id) = "W" & sA4_MaximumLoad_CH(id) & Chr(13)
            '''''''''''''''''''''''''''
            sA5_Resolution_CH(id) = "" & j + 5
            sR5_Resolution_CH(id) = "R" & sA5_Resolution_CH(id) & Chr(13)
            sW5_Resolution_CH(id) = "W" & sA5_Resolution_CH(id) & Chr(13)
            '''''''''''''''''
            sR6_Zero_A2D_CH(id) = "R" & "" & j + 6 & Chr(13)
            sW6_Zero_A2D_CH(id) = "W" & "" & j + 6 & Chr(13)
            ''''''''''''''''''''
            sA7_Gain_CH(id) = "" & j + 7
            sR7_Gain_CH(id) = "R" & sA7_Gain_CH(id) & Chr(13)
            sW7_Gain_CH(id) = "W" & sA7_Gain_CH(id) & Chr(13)
            ''''''''''''''''''''''''''''''''''
            sA8_Date_CH(id) = "" & j + 8
            sR8_Date_CH(id) = "R" & sA8_Date_CH(id) & Chr(13)
            sW8_Date_CH(id) = "W" & sA8_Date_CH(id) & Chr(13)
            ''''''''''''''''''''''''''''''''''''''
            sA9_CalibNumber_CH(id) = "" & j + 9
            sR9_CalibNumber_CH(id) = "R" & sA9_CalibNumber_CH(id) & Chr(13)
            sW9_CalibNumber_CH(id) = "W" & sA9_CalibNumber_CH(id) & Chr(13)

            '''''''''''''''''''''''''''''''''''''''''
            sA11_Time_CH(id) = "" & j + 1
            ' The time register uses offset 1, so for id = 1 this gives "R1001" + CR.
            sR11_Time_CH(id) = "R" & sA11_Time_CH(id) & Chr(13)
            sW11_Time_CH(id) = "W" & sA11_Time_CH(id) & Chr(13)
            id = id + 1
        Loop While id <= N_channels

    End Sub
    ''' <summary>
    ''' The designer's template controls supply the sizes, fonts and positions for both scales;
    ''' GrScaleLeft itself is hidden and only serves as that template.
    ''' </summary>
    Public Sub CreateLeftAndRightScales()
        GrScaleLeft.Visible = False
        Dim imScale As Integer
        Dim rm As Resources.ResourceManager = New Resources.ResourceManager(GetType(A2d_Weight))
        imScale = 1
        For imScale = 1 To 2
            Try
                ' Each pass creates fresh controls for index imScale; an exception in one pass is
                ' logged and the loop goes on to the other scale.
                GrScaleLR(imScale) = New System.Windows.Forms.GroupBox()
                GrCurrWgtLR(imScale) = New System.Windows.Forms.GroupBox()
                GrSetZeroWgtToLR(imScale) = New System.Windows.Forms.GroupBox()
                DLedCurWgtLR(imScale) = New NineRays.Win.Widgets.DigitalLED()
                btnZeroCalibLR(imScale) = New System.Windows.Forms.Button()
                btnZeroManualLR(imScale) = New System.Windows.Forms.Button()
                picZeroFromLR(imScale) = New System.Windows.Forms.PictureBox()
                'DigitalLed
                DLedCurWgtLR(imScale).Anchor = System.Windows.Forms.AnchorStyles.Left
                DLedCurWgtLR(imScale).BackColor = System.Drawing.Color.Black
                DLedCurWgtLR(imScale).Bevel.InnerBorder = True
                DLedCurWgtLR(imScale).Bevel.OutterBorder = True
                DLedCurWgtLR(imScale).Bevel.Style = NineRays.Win.Widgets.BevelStyle.Ice
                DLedCurWgtLR(imScale).Digits.ActiveColor = System.Drawing.Color.GreenYellow
                DLedCurWgtLR(imScale).Digits.AntiAlias = True
                DLedCurWgtLR(imScale).Digits.DigitHeight = 36
                DLedCurWgtLR(imScale).Digits.DigitSpace = 5
                DLedCurWgtLR(imScale).Digits.DigitWidth = 18
                DLedCurWgtLR(imScale).Digits.InactiveColor = System.Drawing.Color.Black
                DLedCurWgtLR(imScale).Digits.SegmentThickness = 5
                DLedCurWgtLR(imScale).Enabled = False
                DLedCurWgtLR(imScale).Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
                DLedCurWgtLR(imScale).ForeColor = System.Drawing.Color.Black
                DLedCurWgtLR(imScale).ImeMode = System.Windows.Forms.ImeMode.Disable
                DLedCurWgtLR(imScale).Location = New System.Drawing.Point(8, 20)
                ' The fixed location is overwritten at once by the template's, so moving
                ' DLedCurWgtLeft in the designer moves both LEDs; the buttons below follow the
                ' same rule.
                DLedCurWgtLR(imScale).Location = DLedCurWgtLeft.Location
                DLedCurWgtLR(imScale).Name = "DLedCurWgtLR" & imScale
                DLedCurWgtLR(imScale).RightToLeft = System.Windows.Forms.RightToLeft.Yes
                DLedCurWgtLR(imScale).Size = DLedCurWgtLeft.Size
                DLedCurWgtLR(imScale).TabIndex = 145
                DLedCurWgtLR(imScale).Text = "0.0"
                DLedCurWgtLR(imScale).Enabled = True
                GrScaleLR(imScale).SuspendLayout()
                GrCurrWgtLR(imScale).SuspendLayout()
                GrSetZeroWgtToLR(imScale).SuspendLayout()
                DLedCurWgtLR(imScale).SuspendLayout()
                btnZeroManualLR(imScale).SuspendLayout()
                picZeroFromLR(imScale).SuspendLayout()
                btnZeroCalibLR(imScale).SuspendLayout()
                Me.SuspendLayout()
                'GrScaleRight
                Dim fDistanceBetweenScales As Integer = 20 + GrScaleLeft.Width
                Dim iStepIdexDistance As Integer = 0
                GrScaleLR(imScale).Location = New System.Drawing.Point(20 + (imScale - 1) * fDistanceBetweenScales, iStepIdexDistance)
                GrScaleLR(imScale).Name = "GrScaleLR"
                GrScaleLR(imScale).Size = GrScaleLeft.Size
                GrScaleLR(imScale).Font = GrScaleLeft.Font
                GrScaleLR(imScale).TabIndex = 143
                GrScaleLR(imScale).TabStop = False
                GrScaleLR(imScale).Text = "ScaleLeft" & imScale
                GrScaleLR(imScale).Visible = True
                'GrCurrWgtLeft
                GrCurrWgtLR(imScale).Location = GrCurrWgtLeft.Location
                GrCurrWgtLR(imScale).Name = "GrCurrWgtLR(i)"
                GrCurrWgtLR(imScale).Size = GrCurrWgtLeft.Size
                GrCurrWgtLR(imScale).TabIndex = 146
                GrCurrWgtLR(imScale).TabStop = False
                GrCurrWgtLR(imScale).Text = "Current Weight (" & Cbx_Unit.Text & ")"
                'GrSetZeroWgtToLeft
                GrSetZeroWgtToLR(imScale).Location = GrSetZeroWgtToLeft.Location
                GrSetZeroWgtToLR(imScale).Name = "GrSetZeroWgtToLR(i)"
                GrSetZeroWgtToLR(imScale).Size = GrSetZeroWgtToLeft.Size
                GrSetZeroWgtToLR(imScale).TabIndex = 147
                GrSetZeroWgtToLR(imScale).TabStop = False
                GrSetZeroWgtToLR(imScale).Text = csLastZeroFrom
                'btnZeroCalibLR(i)
                btnZeroCalibLR(imScale).Location = New System.Drawing.Point(16, 26)
                btnZeroCalibLR(imScale).Location = btnZeroCalibBase.Location
                btnZeroCalibLR(imScale).Name = "btnZeroCalibLR(i)"
                btnZeroCalibLR(imScale).Size = btnZeroCalibBase.Size
                btnZeroCalibLR(imScale).Text = csCalibrationZero
                ' Tag holds the channel number (1 or 2); btnZeroCalibBase_Click,
                ' btnZeroManualBase_Click and getLeftArrayForPict read it back.
                btnZeroCalibLR(imScale).Tag = imScale
                AddHandler btnZeroCalibLR(imScale).Click, AddressOf btnZeroCalibBase_Click
                'btnZeroManualLR(i)
                btnZeroManualLR(imScale).Location = New System.Drawing.Point(16, 26)
                btnZeroManualLR(imScale).Location = btnZeroManualBase.Location
                btnZeroManualLR(imScale).Name = "btnZeroManualLR(i)"
                btnZeroManualLR(imScale).Size = btnZeroManualBase.Size
                btnZeroManualLR(imScale).Text = csManualZero
                btnZeroManualLR(imScale).Visible = True
                btnZeroManualLR(imScale).Tag = imScale
                AddHandler btnZeroManualLR(imScale).Click, AddressOf btnZeroManualBase_Click
                'picZeroFromLR(i)
                picZeroFromLR(imScale).Image = picZeroFromBase.Image
                picZeroFromLR(imScale).SizeMode = picZeroFromBase.SizeMode
                picZeroFromLR(imScale).Location = picZeroFromBase.Location
                picZeroFromLR(imScale).Name = "btnZeroManualLR(i)"
                picZeroFromLR(imScale).Size = picZeroFromBase.Size
                picZeroFromLR(imScale).Text = csManualZero
                ' The marker stays hidden until a zero on this channel succeeds; Do_Zero and
                ' Do_ZeroCalibration then position and show it.
                picZeroFromLR(imScale).Visible = False
                picZeroFromLR(imScale).Tag = imScale

                ' Each control is first added to the form and then moved into its group box below;
                ' adding a control to another Controls collection removes it from its previous
                ' parent, so the final nesting is form, scale box, inner boxes, then the LED,
                ' buttons and picture.
                Controls.Add(GrScaleLR(imScale))
                Controls.Add(GrCurrWgtLR(imScale))
                Controls.Add(GrSetZeroWgtToLR(imScale))
                Controls.Add(DLedCurWgtLR(imScale))
                Controls.Add(btnZeroManualLR(imScale))
                Controls.Add(picZeroFromLR(imScale))
                Controls.Add(btnZeroCalibLR(imScale))
                ' 1-st level
                GrScaleLR(imScale).Controls.Add(GrSetZeroWgtToLR(imScale))
                GrScaleLR(imScale).Controls.Add(GrCurrWgtLR(imScale))
                ' 2-nd level
                GrCurrWgtLR(imScale).Controls.Add(DLedCurWgtLR(imScale))
                GrSetZeroWgtToLR(imScale).Controls.Add(btnZeroCalibLR(imScale))
                GrSetZeroWgtToLR(imScale).Controls.Add(btnZeroManualLR(imScale))
                GrSetZeroWgtToLR(imScale).Controls.Add(picZeroFromLR(imScale))

                GrScaleLR(imScale).ResumeLayout(False)
                GrCurrWgtLR(imScale).ResumeLayout(False)
                GrSetZeroWgtToLR(imScale).ResumeLayout(False)
                ' After this, GrHuntingControl is moved to just below the scale; both scales share
                ' the template's top and height, so either pass gives the same position.
                Me.ResumeLayout(False)
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                GrHuntingControl.Top = GrScaleLR(imScale).Top + GrScaleLR(imScale).Height
            Catch ex As Exception
                Print_Log_A2D_Wgt("CreateLeftAndRightScales() ex " & ex.Message)
            End Try
        Next

        ' GrAxlesLineBase's top is recorded once the scales exist, and the generic
        ' "ScaleLeft1"/"ScaleLeft2" captions are then replaced.
        GrAxlesLineBase_Top = GrAxlesLineBase.Top
        GrScaleLR(1).Text = "Left Scale"
        GrScaleLR(2).Text = "Right Scale"

    End Sub


    Private Sub A2d_Weight_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The scroll collection starts out holding only the truck-summary button.
        ScrollColl = New Microsoft.VisualBasic.Collection
        ScrollColl.Add(btnShowTruckSummary)
    End Sub

    ''' <summary>
    ''' Reads both channel weights with a single "!" command, then records, shows or filters them
    ''' according to State.
    ''' </summary>
    Private Sub Show_weightsFrom2Channels(ByVal State As String)
        Dim s As String = ""
        Dim CurWgt1, CurWgt2 As Single
        CurWgt1 = 0
        CurWgt2 = 0
        m_CommPort.WriteCOM("!")
        Delay(10)
        Dim A As Integer
        A = m_CommPort.ReadCOM(30)
        If A > 0 Then
            s = m_CommPort.InputStreamString
            s = s.Substring(0, A)
            s = s.Replace(vbCr & vbCr, "")
            ' The reply holds two numbers, each ending in CR, and doubled CRs are dropped first.
            ' E.g. "12.5" CR "-0.3" CR splits into "12.5", "-0.3" and an empty third field, giving
            ' CurWgt1 = 12.5 and CurWgt2 = -0.3. Fewer than two fields, or text that is not a
            ' number, throws here.
            Dim W1W2 As String() = s.Split(Chr(13))
            CurWgt1 = CSng(W1W2(0))
            CurWgt2 = CSng(W1W2(1))
            ' The fast copies are updated for every State, including "Start", which then leaves
            ' without touching the display.
            fWgt1Fast = CurWgt1
            fWgt2Fast = CurWgt2
            Select Case State
                Case "Start"

                    Exit Sub
                Case "Fast"
                    ' Formatting with Resolution_Format and converting back rounds the weight to
                    ' the display resolution before getWgtWithPrefix formats it again.
                    DLedCurWgtLR(1).Text = getWgtWithPrefix(CSng(CurWgt1.ToString(Resolution_Format)))
                    DLedCurWgtLR(2).Text = getWgtWithPrefix(CSng(CurWgt2.ToString(Resolution_Format)))
                    Full_FilterBuffer1(CurWgt1)
                    Full_FilterBuffer2(CurWgt2)
                    Exit Sub
                ' Fast1 and Fast2 refresh and filter only the channel just zeroed; the zero
                ' routines build these names as "Fast" & Channel.
                Case "Fast1"
                    DLedCurWgtLR(1).Text = getWgtWithPrefix(CSng(CurWgt1.ToString(Resolution_Format)))
                    Full_FilterBuffer1(CurWgt1)
                    Exit Sub
                Case "Fast2"
                    DLedCurWgtLR(2).Text = getWgtWithPrefix(CSng(CurWgt2.ToString(Resolution_Format)))
                    Full_FilterBuffer2(CurWgt2)
                    Exit Sub
            End Select

            Dim CurWgt1_Str As String = CurWgt1.ToString(Resolution_Format)
            Dim CurWgt2_Str As String = CurWgt2.ToString(Resolution_Format)
            ' For any other State the filter buffers are not fed, and the LEDs change only when
            ' GetTickCount has advanced more than 300 since StartTimeWgtOnLED, which is then
            ' reset.
            If GetTickCount - StartTimeWgtOnLED > 300 Then
                DLedCurWgtLR(1).Text = getWgtWithPrefix(CSng(CurWgt1_Str))
                DLedCurWgtLR(2).Text = getWgtWithPrefix(CSng(CurWgt2_Str))
                StartTimeWgtOnLED = GetTickCount
            End If

        End If
    End Sub
    ''' <summary>
    ''' Non-negative weights get a leading space so they are as wide as negatives with their minus
    ''' sign; with Resolution_Format "0.0", 12.5 gives " 12.5" and -3 gives "-3.0".
    ''' </summary>
    Public Function getWgtWithPrefix(ByVal fWgt As Single) As String
        Dim StrNew As String = ""
        If fWgt >= 0 Then
            StrNew = " "
        End If
        Return StrNew & fWgt.ToString(Resolution_Format)
    End Function
    ''' <summary>
    ''' Manual zero for one channel (1 or 2): it selects the channel by sending its number, checks
    ''' the echo, then sends "z" and acts on the honored or rejected reply.
    ''' </summary>
    Private Sub Do_Zero(ByVal Channel As Integer)
        Dim s As String = ""
        Dim CurWgt1_Str As Single = 0

        LbLErrorMessage.Text = ""
        ' The marker stays hidden during the exchange; if either read returns nothing, it stays
        ' hidden, Flag_Do_Zero is left unchanged and the manual button remains disabled.
        picZeroFromLR(Channel).Visible = False
        m_CommPort.WriteCOM("" & Channel)
        Delay(10)
        Dim A As Integer
        A = m_CommPort.ReadCOM(30)
        If A > 0 Then
            s = m_CommPort.InputStreamString
            s = s.Substring(0, A)
            ' The echo is parsed as a number, so "1" CR matches channel 1; a reply that is not a
            ' number makes CDbl throw.
            If CDbl(s) = Channel Then       ' returned value can be = 1.0000093 ??????
                m_CommPort.WriteCOM("z")
                Delay(30)
                A = m_CommPort.ReadCOM(30)
                If A > 0 Then
                    s = m_CommPort.InputStreamString
                    s = s.Substring(0, A)
                    Select Case s
                        Case "honoredz" & vbCr
                            ' On success the marker is centred under the manual button, and only
                            ' this channel's LED and filter buffer are refreshed.
                            picZeroFromLR(Channel).Left = getLeftArrayForPict(btnZeroManualLR(Channel))
                            Show_weightsFrom2Channels("Fast" & Channel)
                            ' The automatic sequence moves from the first zero stage to the
                            ' second, then to state 11; outside those stages the status is left
                            ' alone.
                            If iFlag_Truck_Status = ciTruckStatusStartZero1 Then
                                iFlag_Truck_Status = ciTruckStatusStartZero2
                            ElseIf iFlag_Truck_Status = ciTruckStatusStartZero2 Then
                                iFlag_Truck_Status = 11     ' Go on
                            End If
                        Case "rejectedz" & vbCr
                            Dim StrMes As String = ""
                            LbLErrorMessage.Text = StrMes
                            ' The message names the side and what started the zero: btnStart's
                            ' caption during the automatic stages, which also end the sequence
                            ' with state 7, or csManualZero otherwise. It also gives the current
                            ' reading and that channel's fMaxZeroShiftCh limit.
                            Select Case iFlag_Truck_Status
                                Case ciTruckStatusStartZero1
                                    StrMes = getZeroErrorMessage("Left", btnStart.Text, DLedCurWgtLR(1).Text, fMaxZeroShiftCh(1).ToString(Resolution_Format))
                                    iFlag_Truck_Status = 7      ' End of Zero
                                Case ciTruckStatusStartZero2
                                    StrMes = getZeroErrorMessage("Right", btnStart.Text, DLedCurWgtLR(2).Text, fMaxZeroShiftCh(2).ToString(Resolution_Format))
                                    iFlag_Truck_Status = 7      ' End of Zero
                                Case Else
                                    If Channel = 1 Then
                                        StrMes = getZeroErrorMessage("Left", csManualZero, DLedCurWgtLR(1).Text, fMaxZeroShiftCh(1).ToString(Resolution_Format))
                                    Else
                                        StrMes = getZeroErrorMessage("Right", csManualZero, DLedCurWgtLR(2).Text, fMaxZeroShiftCh(2).ToString(Resolution_Format))
                                    End If
                            End Select
                            MessageBox.Show(StrMes, "Attention!!!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Select
                    ' These lines run for any reply to "z", recognised or not, so once the board
                    ' answers at all the manual button is usable again.
                    Flag_Do_Zero = 0
                    btnZeroManualLR(Channel).Enabled = True
                    picZeroFromLR(Channel).Visible = True

                End If
            End If
        End If

    End Sub   '  Sub Do_Zero(ByVal Channel As Integer)

    ''' <summary>
    ''' Uses the same channel selection as Do_Zero, but sends "Z" and waits an extra iZeroAverDelay
    ''' before reading. Only the exact reply "Z" CR completes it: the marker moves under the
    ''' calibration button, the channel is refreshed, Flag_Do_Zero is cleared and the button is
    ''' re-enabled. Any other or missing reply leaves the button disabled and the flag set, and
    ''' iFlag_Truck_Status is never changed here.
    ''' </summary>
    Public Sub Do_ZeroCalibration(ByVal Channel As Integer)
        Dim s As String = ""
        Dim CurWgt1_Str As Single = 0
        LbLErrorMessage.Text = ""
        picZeroFromLR(Channel).Visible = False
        m_CommPort.WriteCOM("" & Channel)
        Delay(10)
        Dim A As Integer
        A = m_CommPort.ReadCOM(30)
        If A > 0 Then
            s = m_CommPort.InputStreamString
            s = s.Substring(0, A)
            If CDbl(s) = Channel Then       ' returned value can be = 1.0000093 ??????
                m_CommPort.WriteCOM("Z")
                Delay(30)
                Delay(iZeroAverDelay)
                A = m_CommPort.ReadCOM(30)
                If A > 0 Then
                    s = m_CommPort.InputStreamString
                    s = s.Substring(0, A)
                    If s = "Z" & vbCr Then

                        picZeroFromLR(Channel).Left = getLeftArrayForPict(btnZeroCalibLR(Channel))
                        Show_weightsFrom2Channels("Fast" & Channel)
                        Flag_Do_Zero = 0
                        btnZeroCalibLR(Channel).Enabled = True
                        picZeroFromLR(Channel).Visible = True
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shared by both calibration buttons. It does no port I/O; it disables the clicked button and
    ''' stores channel + 10 (11 or 12) in Flag_Do_Zero, which Do_ZeroCalibration clears on success.
    ''' Clicks made before Activated_form_Flag is set are ignored.
    ''' </summary>
    Private Sub btnZeroCalibBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not Activated_form_Flag Then Exit Sub
        Try
            Dim iCh As Integer = CInt(sender.Tag)
            Dim sch As String = sender.Text
            sender.Enabled = False
            Flag_Do_Zero = iCh + 10
        Catch ex As Exception
            Stop
        End Try
    End Sub

    ''' <summary>
    ''' Manual-zero counterpart: it stores the bare channel (1 or 2), which keeps these requests
    ''' distinct from the calibration values 11 and 12.
    ''' </summary>
    Private Sub btnZeroManualBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not Activated_form_Flag Then Exit Sub
        Try
            Dim iCh As Integer = CInt(sender.Tag)
            Dim sch As String = sender.Text
            sender.Enabled = False
            Flag_Do_Zero = iCh
        Catch ex As Exception
            Stop
        End Try
    End Sub


    ''' <summary>
    ''' Returns the Left that centres the channel's marker picture on the button, with the channel
    ''' taken from btn.Tag. E.g. Left 16, button width 100 and picture width 20 give 16 + 0.5 * 80 =
    ''' 56.
    ''' </summary>
    Public Function getLeftArrayForPict(ByVal btn As Button) As Integer
        Dim icha As Integer = btn.Tag
        ' The result is a Double rounded on assignment to Integer, with .5 going to the even
        ' neighbour: a width difference of 41 gives 16 + 20.5 = 36.5, stored as 36.
        Dim newLeft As Integer = btn.Left + 0.5 * (btn.Width - picZeroFromLR(icha).Width)
        Return newLeft
    End Function


End Class
