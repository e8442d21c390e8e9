' Runs the board's serial exchanges for channel handling and calibration: each exchange writes a
' short command through m_CommPort, reads a byte count with ReadCOM, and keeps only that many
' characters of InputStreamString. A channel switch happens in steps: Show_Selected_Channel
' records the request in iFlag_Channel_Changed, and each SelectChannel call moves that value one
' step on, calling ChangeChannel on the first step. The all-channels weight view works through
' Flag_ReadWeightOfAllChanals, which the right-click handlers set and clear and which
' ReadWeightOfAllChanals checks before it polls. The remaining routines read the calibration date
' and time with fallbacks to the current clock, build channel-based register addresses, format
' stored date and time numbers, and check the slopes of the nonlinear table.
#Region "Imports"

Imports System
Imports System.IO.Ports
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports SDMan
Imports SDMan.CommPortSetup
Imports NineRays.Win.Widgets

#End Region


Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

#Region "Globals"

#End Region

#Region "Functions and Subs"
    ''' <summary>
    ''' Works only when Counter is a multiple of 3: Counter 7 gives 7 Mod 3 = 1 and returns "",
    ''' while 9 sends "0" and reads up to 5 bytes. Returns the trimmed reply, or "" when stopped or
    ''' skipped. Any exception, including a non-numeric reply in CDbl or a reply shorter than the
    ''' count, is caught without notice and returns whatever TotalString held.
    ''' </summary>
    Public Function ReadCurrentChannel2(ByVal Counter As Integer) As String
        Dim TotalString As String = ""
        Dim Message As String
        Dim iByteNumbers As Integer
        If Port_Stop_Flag Then Return ""
        If Counter Mod 3 <> 0 Then
            Return ""
        End If
        Message = ""
        Try
            m_CommPort.WriteCOM("0")
            'Get byte nr 1
            iByteNumbers = m_CommPort.ReadCOM(5)
            If iByteNumbers <= 0 Then
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            Else
                TotalString = m_CommPort.InputStreamString
                TotalString = TotalString.Substring(0, iByteNumbers)
                ' The reply is compared as a number, so "2" matches giCurChan 2 and both group
                ' captions get " (Channel#2)" appended.
                If CDbl(TotalString) = giCurChan Then
                    CurrentChannelCaption = " (Channel#" & TotalString & ")"
                    GrCurrentReading.Text = GrCurrentReading_Text & CurrentChannelCaption
                    GrBoxParameters.Text = GrBoxParameters_Text & CurrentChannelCaption

                Else
                    Message = "curChan " & TotalString & " != giCurChan " & giCurChan
                    lblErrMessage.Text = Message
                    LbLTimeoutMessage.Text = lblErrMessage.Text
                End If
            End If
        Catch ex As Exception
        End Try
        Return TotalString

    End Function
    ''' <summary>
    ''' Sends the channel as text (3 becomes "3") and checks the board's echo against giCurChan, not
    ''' against Channel, so giCurChan must already hold the requested channel for the caption branch
    ''' to run. Unlike ReadCurrentChannel2, only the current-reading caption is updated.
    ''' </summary>
    Public Function SetChannel(ByVal Channel As Integer) As String
        Dim TotalString As String = ""
        Dim Message As String
        Dim iByteNumbers As Integer
        If Port_Stop_Flag Then Return ""
        Message = ""
        Try
            m_CommPort.WriteCOM("" & Channel)
            'Get byte nr 1
            iByteNumbers = m_CommPort.ReadCOM(5)
            If iByteNumbers <= 0 Then
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            Else
                TotalString = m_CommPort.InputStreamString
                TotalString = TotalString.Substring(0, iByteNumbers)
                If CDbl(TotalString) = giCurChan Then
                    CurrentChannelCaption = " (Channel#" & TotalString & ")"
                    GrCurrentReading.Text = GrCurrentReading_Text & CurrentChannelCaption

                Else
                    Message = "curChan " & TotalString & " != giCurChan " & giCurChan
                    lblErrMessage.Text = Message
                    LbLTimeoutMessage.Text = lblErrMessage.Text
                End If
            End If
        Catch ex As Exception
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End Try
        Return TotalString

    End Function
    Private Sub GrCurrentReading_Click(sender As System.Object, e As System.EventArgs) Handles GrCurrentReading.Click


    End Sub

    ''' <summary>
    ''' Places the all-channels group exactly over the current-reading group and hides it, so the
    ''' two can be swapped in place by the click handlers below.
    ''' </summary>
    Public Sub LocateGrShowAllChannels()
        GrShowAllChannels.Size = GrCurrentReading.Size
        GrShowAllChannels.Location = GrCurrentReading.Location
        GrShowAllChannels.Visible = False
        GrChannel1.Text = "Ch#1 Weight, " & sCur_Unit
        GrChannel2.Text = "Ch#2 Weight, " & sCur_Unit
        Dim strShowAllChannels As String = "Click to show all channels"
        Dim strCurrentReading As String = "Click to show active channel"
        ' Clearing first keeps the menu at a single item when this runs more than once.
        cmShowAllChannalsWgt.MenuItems.Clear()
        cmShowAllChannalsWgt.MenuItems.Add(strShowAllChannels, AddressOf ShowAllChannels_Click)
        toolTip1.SetToolTip(GrShowAllChannels, strCurrentReading)
    End Sub

    ''' <summary>The item of the current reading's right-click menu: the weights of all channels, polled by the main loop.</summary>
    Private Sub ShowAllChannels_Click(sender As System.Object, e As System.EventArgs)
        GrShowAllChannels.Visible = True
        GrCurrentReading.Visible = False
        Flag_ReadWeightOfAllChanals = True
    End Sub

    ''' <summary>
    ''' Clicking the overlay undoes ShowAllChannels_Click; clearing the flag makes
    ''' ReadWeightOfAllChanals return at once on its next call.
    ''' </summary>
    Private Sub GrShowAllChannels_Click(sender As System.Object, e As System.EventArgs) Handles GrShowAllChannels.Click
        GrShowAllChannels.Visible = False
        GrCurrentReading.Visible = True
        Flag_ReadWeightOfAllChanals = False
    End Sub

    ''' <summary>
    ''' Sends "!", reads up to 150 bytes and treats the reply as complete only when it holds a CR CR
    ''' pair past index 0. For a reply "12.5\r3.25\r\r", Split gives "12.5", "3.25" and empty parts,
    ''' so channel 1 shows "12.50" and channel 2 shows 3.25 in sResolution_Format. Any failure, such
    ''' as fewer than two parts or non-numeric text, is caught.
    ''' </summary>
    Public Sub ReadWeightOfAllChanals()
        Dim TotalString As String = ""
        Dim iByteNumbers As Integer
        Dim iPlusPoint As Integer
        Dim Words As String()
        If Port_Stop_Flag Then Exit Sub
        If Flag_ReadWeightOfAllChanals = False Then Exit Sub
        Try
            m_CommPort.WriteCOM("!")
            iByteNumbers = m_CommPort.ReadCOM(150)
            If iByteNumbers <= 0 Then
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            Else
                TotalString = m_CommPort.InputStreamString
                TotalString = TotalString.Substring(0, iByteNumbers)
                iPlusPoint = TotalString.LastIndexOf(vbCr & vbCr)
                If iPlusPoint > 0 Then
                    TotalString = TotalString.Substring(0, iByteNumbers)
                    Words = TotalString.Split(vbCr)
                    sResolution_Format = sResolution_Format
                    LED_Chan1Wgt.Text = CSng(Words(0)).ToString("0.00")
                    LED_Chan2Wgt.Text = CSng(Words(1)).ToString(sResolution_Format)
                Else
                    If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                End If
            End If
        Catch ex As Exception
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the date and time registers of channel CurChan through Read_LCIC_WIM3. Any missing,
    ''' non-numeric or out-of-range value is replaced by the current clock and its default flag is
    ''' set.
    ''' </summary>
    Public Sub ReadDateTimeCalib(ByVal CurChan As Integer)
        Dim Words As String
        Dim Flag_Default_Param As Boolean = False
        Read_LCIC_WIM3(sR8_Date_CH(CurChan), sA8_Date_CH(CurChan), LbLDate, "0000000", Words)
        If IsNumeric2(Words) Then
            Try
                fResponse = System.Convert.ToSingle(Words)
                ' An accepted value is padded to six digits, so 30524 is shown as "030524".
                If 10107 <= fResponse And fResponse <= 123199 Then ' 01-01-07 .. 12-31-99 mm-dd-yy
                    LbLDate.Text = fResponse.ToString("000000")
                Else
                    ' Mod binds tighter than +, so on 5 March 2024 this gives 10000*3 + 100*5 + 24
                    ' = 30524.
                    LbLDate.Text = CStr(10000 * Now.Month + 100 * Now.Day + Now.Year Mod 100)
                    Flag_Default_Param = True
                End If
            Catch CommEx As Exception
                LbLDate.Text = CStr(10000 * Now.Month + 100 * Now.Day + Now.Year Mod 100)
                Flag_Default_Param = True
            End Try
        Else ' Not Numeric
            LbLDate.Text = CStr(10000 * Now.Month + 100 * Now.Day + Now.Year Mod 100)
            Flag_Default_Param = True
        End If

        ' The date result is stored in slot 8 and the flag is cleared, so the time check below
        ' starts fresh.
        Board_Param_Is_Default(8) = Flag_Default_Param
        Flag_Default_Param = False

        ' HH:mm
        Read_LCIC_WIM3(sR11_Time_CH(CurChan), sA11_Time_CH(CurChan), LbLTime, "0000000", Words)
        If IsNumeric2(Words) Then
            'Validate the time
            Try
                fResponse = System.Convert.ToSingle(Words)
                ' The bounds are inclusive and an accepted value is padded to four digits, so 930
                ' shows as "0930".
                If 0 <= fResponse And fResponse <= 2400 Then
                    LbLTime.Text = fResponse.ToString("0000")
                Else
                    ' Mod applies only to the minute, so 14:07 gives 1400 + 7 = 1407.
                    LbLTime.Text = CStr(100 * Now.Hour + Now.Minute Mod 100)
                    Flag_Default_Param = True
                End If
            Catch ex As Exception
                LbLTime.Text = CStr(100 * Now.Hour + Now.Minute Mod 100)
                Flag_Default_Param = True
            End Try
        Else
            LbLTime.Text = CStr(100 * Now.Hour + Now.Minute Mod 100)
            Flag_Default_Param = True
        End If
        ' Slot 11 records whether the time was defaulted.
        Board_Param_Is_Default(ciFlag_StartZeroNLSAStatus) = Flag_Default_Param
    End Sub


    ''' <summary>
    ''' Splits an HHmm number: 1407 gives mm 7, padded to "07", and HH (1407 - 7) / 100 = 14, so the
    ''' result is "14:07". If the Try fails, the function ends without a Return and gives Nothing.
    ''' </summary>
    Function GetTimeAsHH_mm(ByVal HH_mm As Integer) As String
        Dim LPad_str As String = ""
        Dim Ret_str As String
        Try
            Dim mm As Integer = HH_mm Mod 100
            If mm < 10 Then
                LPad_str = "0"
            End If

            Dim HH As Integer = (HH_mm - mm) / 100
            Ret_str = "" & HH & ":" & LPad_str & mm
            Return Ret_str
        Catch err As Exception
            If Debugger.IsAttached Then Debugger.Break()
        End Try
    End Function

    ''' <summary>
    ''' Splits an MMDDYY number. For 30524: YYYY 24, DD = (30500 / 100) Mod 100 = 5, MM = (30524 -
    ''' 5) / 10000 = 3.0519, which rounds to 3 when stored in the Integer. The result is
    ''' "5-Mar-2024". With days of at most 31 the fraction stays below 0.5, so the month never
    ''' rounds up. Years are always placed in 2000 to 2099.
    ''' </summary>
    Function GetDateAsDD_MM_YYYY(ByVal MMDDYY As Integer) As String
        Dim mmm_str() As String = {"_", "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec", "Jun"}
        Dim strOut As String

        Try
            Dim YYYY As Integer = MMDDYY Mod 100
            Dim DD As Integer = ((MMDDYY - YYYY) / 100) Mod 100

            Dim MM As Integer = MMDDYY Mod 10000
            MM = (MMDDYY - DD) / 10000

            strOut = CStr(DD) & "-" & mmm_str(MM) & "-" & CStr(2000 + YYYY)

            Return strOut
        Catch err As Exception
            If Debugger.IsAttached Then Debugger.Break()
        End Try
    End Function

    ''' <summary>
    ''' Builds a register read command from the current channel: giCurChan 2 and Number 15 give
    ''' "R2015" followed by CR. getWAddr and getiAddr use the same channel*1000 + Number rule, so
    ''' all three depend on giCurChan at call time.
    ''' </summary>
    Function getRAddr(ByVal Number As Integer) As String
        getRAddr = "R" & CStr(giCurChan * 1000 + Number) & vbCr
    End Function

    Function getWAddr(ByVal Number As Integer) As String
        getWAddr = "W" & CStr(giCurChan * 1000 + Number) & vbCr
    End Function

    Function getiAddr(ByVal Number As Integer) As Integer
        getiAddr = giCurChan * 1000 + Number
    End Function

    Sub msg(ByVal var As String)
        MessageBox.Show(var)
    End Sub

    ''' <summary>
    ''' Compares each gain point label of the adjustment form with dGain_old. A relative deviation
    ''' above a fixed 0.1 flags the point: a gain of 1.12 against 1.0 gives |1 - 1.12| = 0.12. The
    ''' table row highlighted is iI + 1.
    ''' </summary>
    Function IsInvalidTangTest_OLD() As Boolean
        Dim Title2 As String
        Dim message2 As String
        Dim Result As Boolean = False
        Dim dGain_curr As Single
        Dim dGain_new As Single
        Dim iWrongXY As Integer
        Dim MinMaxGainError As Single
        Dim TableSizeUser As Integer
        TableSizeUser = CInt(frm_NonLinearScaleAdjustment.txtTableSizeUser.Text)
        For iI As Integer = 0 To TableSizeUser - 1
            dGain_curr = CSng(frm_NonLinearScaleAdjustment.LbLGainPoints(iI).Text)
            dGain_new = CSng(dGain_old)

            MinMaxGainError = Math.Abs(1 - (dGain_curr / dGain_new))
            If MinMaxGainError > 0.1 Then
                iWrongXY = iI + 1
                Result = True
                Exit For
            End If
        Next

        Title2 = "Deviation Exception"
        message2 = "The slope produced by the yellowed line" & vbCrLf

        message2 += "in your table (on the left) deviates too much " & vbCrLf
        message2 += "(more than +/-" & CInt(fNLC_MaxSlope * 100) & "%) from the linear slope." & vbCrLf

        message2 += vbCrLf

        message2 += "Please redefine your table." & vbCrLf
        message2 += vbCrLf

        If Result Then
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).BackColor = Color.Yellow
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).ForeColor = Color.Red
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).BackColor = Color.Yellow
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).ForeColor = Color.Red
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).Enabled = True
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).Enabled = True
            MessageBox.Show(message2, Title2, MessageBoxButtons.OK, MessageBoxIcon.Error)
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).BackColor = Color.White
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).ForeColor = Color.Black
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).BackColor = Color.White
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).ForeColor = Color.Black
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).Enabled = True
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).Enabled = True
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).Focus()
        End If
        IsInvalidTangTest_OLD = Result
    End Function


    ''' <summary>
    ''' Returns False without checking when fNLC_MaxSlope is 0 or less. For each pair of
    ''' neighbouring rows it compares the card-weight step with the real-weight step: real 0 to 100
    ''' against card 0 to 108 gives |1 - 1.08| = 0.08, which fails a limit of 0.05. The message then
    ''' shows CInt(0.05*100) = 5%.
    ''' </summary>
    Function IsInvalidTangTest() As Boolean
        Dim Title2 As String
        Dim message2 As String
        Dim Result3 As Boolean = False
        Dim dGainCard As Single
        Dim dGainReal As Single
        Dim dGain_curr As Single
        Dim iWrongXY As Integer
        Dim TableSizeUser As Integer
        If fNLC_MaxSlope <= 0 Then Return Result3
        TableSizeUser = CInt(frm_NonLinearScaleAdjustment.txtTableSizeUser.Text)
        For iI As Integer = 1 To TableSizeUser - 1
            With frm_NonLinearScaleAdjustment
                ' CDbl throws on non-numeric cell text, and nothing here catches it, so the
                ' exception reaches the caller.
                dGainCard = CDbl(.txtWGTcard(iI).Text) - CDbl(.txtWGTcard(iI - 1).Text)
                dGainReal = CDbl(.txtWGTreal(iI).Text) - CDbl(.txtWGTreal(iI - 1).Text)
            End With
            ' Single division does not throw: two equal real weights give Infinity, which is
            ' flagged, while 0/0 gives NaN, which compares false and passes.
            dGain_curr = Math.Abs(1 - (dGainCard / dGainReal))
            If dGain_curr > fNLC_MaxSlope Then
                iWrongXY = iI
                Result3 = True
                Exit For
            End If
        Next

        Title2 = "Deviation Exception"
        message2 = "The slope produced by the yellowed row" & vbCrLf

        message2 += "in your table deviates too much " & vbCrLf
        message2 += "(more than +/-" & CInt(fNLC_MaxSlope * 100) & "%) from the linear slope." & vbCrLf

        message2 += vbCrLf

        message2 += "Please redefine your table." & vbCrLf
        message2 += vbCrLf

        ' Only the first failing row is highlighted. The colours stay on while the modal box is
        ' open and are reset once it closes; focus then moves to that row's real-weight box.
        If Result3 Then
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).BackColor = Color.Yellow
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).ForeColor = Color.Red
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).BackColor = Color.Yellow
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).ForeColor = Color.Red
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).Enabled = True
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).Enabled = True
            MessageBox.Show(message2, Title2, MessageBoxButtons.OK, MessageBoxIcon.Error)
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).BackColor = Color.White
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).ForeColor = Color.Black
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).BackColor = Color.White
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).ForeColor = Color.Black
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).Enabled = True
            frm_NonLinearScaleAdjustment.txtWGTcard(iWrongXY).Enabled = True
            frm_NonLinearScaleAdjustment.txtWGTreal(iWrongXY).Focus()
        End If
        IsInvalidTangTest = Result3
    End Function


    ''' <summary>
    ''' Clears two form flags and disposes the nonlinear adjustment form if it is open, resetting
    ''' its open flag so it is not disposed twice.
    ''' </summary>
    Sub ChangeChannel()
        A2D_WGT_Flag = False
        Activated_form_Flag = False
        Dim Changed_Channel As Boolean = zast2.Visible
        If FlagOpenNonLinearScaleAdjustment Then
            frm_NonLinearScaleAdjustment.Dispose()
            FlagOpenNonLinearScaleAdjustment = False
        End If

    End Sub


    ''' <summary>
    ''' Each call moves iFlag_Channel_Changed one step on. For example, after
    ''' Show_Selected_Channel(2) the next call runs ChangeChannel and sets 22, and the call after
    ''' that sets 0. Request 1 goes through ciFlag_StartZeroNLSAStatus, 3 through 33, and 4 through
    ''' A2D_Stability_buffer, each then returning to 0.
    ''' </summary>
    Sub SelectChannel()
        zast2.Width = 111
        zast2.Height = 111
        btnNext.Text = btnNext_Text
        btnNext.BackColor = SystemColors.Control
        zast2.Show()
        zast2.Hide()
        ' Windows activates this window again within Hide, which runs Calib_ACtivate for the new
        ' channel here; Mono activates it later, when the state below has moved on.
        If Not Activated_form_Flag Then Calib_ACtivate()
        Select Case iFlag_Channel_Changed
            Case 1
                ChangeChannel()
                iFlag_Channel_Changed = ciFlag_StartZeroNLSAStatus
            Case ciFlag_StartZeroNLSAStatus
                iFlag_Channel_Changed = 0
            Case 2
                zast2.Hide()
                ChangeChannel()
                iFlag_Channel_Changed = 22
            Case 22
                zast2.Hide()
                iFlag_Channel_Changed = 0

            Case 3
                zast2.Hide()
                ChangeChannel()
                iFlag_Channel_Changed = 33
            Case 33
                zast2.Hide()
                iFlag_Channel_Changed = 0

            Case 4
                zast2.Hide()
                ChangeChannel()
                iFlag_Channel_Changed = A2D_Stability_buffer
            Case A2D_Stability_buffer
                zast2.Hide()
                iFlag_Channel_Changed = 0
        End Select
        ' Repaints zast2 after the Show and Hide calls above.
        zast2.Refresh()

    End Sub


    ''' <summary>
    ''' On boards whose version text contains "V3.4", channels above 2 are refused, with "XXXXX" in
    ''' the warning replaced by the channel number. Choosing the active channel only warns. Any
    ''' other channel is stored for SelectChannel to pick up, and the zero min/max state is reset.
    ''' </summary>
    Sub Show_Selected_Channel(ByVal channel)
        If s4CH_BoardVersionPoint.IndexOf("V3.4") >= 0 Then
            If channel > 2 Then
                Dim Message As String = TheVersionNotSupportsChan34
                Message = Message.Replace("XXXXX", CStr(channel))
                MessageBox.Show(Message, TheChannelNotAvailable, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If
        If channel = giCurChan Then
            MessageBox.Show("Channel " & channel & " is already active.", cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            iFlag_Channel_Changed = channel
            ZeroMiniMaxStatus = MAP_Zero.NotDefined
        End If
    End Sub


    ''' <summary>
    ''' Sends "l" and expects the reply to start with "l". After a long pause it sends ExitToGenMode
    ''' twice with a short gap between the calls.
    ''' </summary>
    Sub BackCalibUnit()

        Dim iByteNumbers As Integer
        Dim inputStreamString As String = ""
        m_CommPort.WriteCOM("l")
        Delay(30)   'Wait till LCIC board will be change RS232 speed (250->2400 bod)
        Try
            'Get byte nr 1
            iByteNumbers = m_CommPort.ReadCOM(5)

            If iByteNumbers <= 0 Then
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            Else
                inputStreamString = m_CommPort.InputStreamString
                If inputStreamString.IndexOf("l") <> 0 Then
                    If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                End If
                Delay(11)
            End If
        Catch ex As Exception
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End Try
        Delay(1111)
        ExitToGenMode()
        Delay(11)
        ExitToGenMode()

    End Sub

    ''' <summary>
    ''' Sends "x" and reads the reply after the speed-change wait. The reply text does not change
    ''' what happens next.
    ''' </summary>
    Sub ExitToGenMode()
        Dim iByteNumbers As Integer
        Dim inputStreamString As String = ""
        m_CommPort.WriteCOM("x")
        Delay(30)   'Wait till LCIC board will be change RS232 speed (250->2400 bod)
        Try
            'Get byte nr 1
            iByteNumbers = m_CommPort.ReadCOM(5)

            If iByteNumbers <= 0 Then
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            Else
                inputStreamString = m_CommPort.InputStreamString
                If inputStreamString.IndexOf("ms=") >= 0 Then
                End If
                Delay(11)
            End If
        Catch ex As Exception
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End Try


    End Sub


    ''' <summary>
    ''' Maps an output number to a letter command: 1 gives Chr(65) = "A" and 3 gives "C". The
    ''' command is written and the reply read only when Is_LCIC_Port accepts the current port.
    ''' </summary>
    Sub Do_OUTPUT_OFF2(ByVal outputN As Integer)

        Dim write_str As String = Chr(65 + outputN - 1)
        Dim iByteNumbers As Integer = 0
        Try
            If Is_LCIC_Port(m_CommPort.Port) Then
                m_CommPort.WriteCOM(write_str)
                Delay(111)
                'Get byte nr 1
                iByteNumbers = m_CommPort.ReadCOM(22)
                Delay(111)
                Dim sResponse As String = m_CommPort.InputStreamString
            End If
        Catch ex As Exception
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End Try

    End Sub
#End Region


End Class
