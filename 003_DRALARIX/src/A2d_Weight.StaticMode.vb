' Drives a weighing board over a serial port while a car is weighed axle by axle, and turns the
' board's status into two lines of operator text plus button states. Each query writes a
' one-character or "#n" command, waits with Delay, reads a bounded number of characters and parses
' only that many characters of InputStreamString. AADo_Truck_Status_Car_inStatic is one status
' step: it checks the board mode, polls status through get_i_LAWE_Flag_Main_LED, reads at most one
' pending axle through ReadAxleData, then chooses LEDformat3/LEDformat4 and buttons by
' iFlag_Main_LED, logs changes and shows them. Do_Led_StatusInDynamic handles a smaller set of
' status values the same way. State is shared through form fields such as iFlag_Main_LED,
' iLastWgtCode, iLastWheelCode, NewAxleCounter, the user push flags and the two text lines.
Option Strict Off
Option Explicit On

Imports System

Partial Public Class A2d_Weight
	Inherits System.Windows.Forms.Form

'====================================================================================

'====================================================================================


    '================================================
    '================================================







    '=====================================================

    '=====================================================

    '=====================================================



    Public Function getErrorCode() As String
        ' Sends "m" and looks for "Err=" in up to 10 reply characters, returning all text after
        ' the tag, including any trailing characters; for example a reply "Err=302" returns "302".
        Try
            GlobalConsts.m_CommPort.WriteCOM("m")
            Delay(10)
            Dim RetCharsFromCOM As Integer = m_CommPort.ReadCOM(10)
            If RetCharsFromCOM > 0 Then
                Dim STemp As String = m_CommPort.InputStreamString
                ' Only the first RetCharsFromCOM characters of the port's input string belong to
                ' this reply.
                STemp = STemp.Substring(0, RetCharsFromCOM)
                If RetCharsFromCOM > 0 Then
                    STemp = m_CommPort.InputStreamString
                    STemp = STemp.Substring(0, RetCharsFromCOM)
                    Dim FoundError As Integer = STemp.IndexOf("Err=")
                    If FoundError >= 0 Then
                        STemp = STemp.Substring(FoundError + 4)
                        Return STemp
                    End If
                End If
            End If
        Catch ex As Exception
            ' After breaking into the debugger, execution falls through to the -1 result.
            System.Diagnostics.Debugger.Break()
        End Try
        ' With Option Strict Off the Integer -1 becomes the String "-1". Callers therefore see
        ' "-1" when there is no reply, no "Err=" tag or an exception.
        Return -1
    End Function

    Public Function setGetResultsImmediatelly(ByVal ch As String) As Boolean
        ' Sends ")" and counts an echoed ")" anywhere in the reply as the board taking the
        ' setting. XXX_mode_test stores Not this result, so a False keeps the retry pending for
        ' its next call.
        Try
            m_CommPort.WriteCOM(")")
            Delay(10)
            Dim RetCharsFromCOM As Integer = m_CommPort.ReadCOM(10)
            If RetCharsFromCOM > 0 Then
                Dim STemp As String = m_CommPort.InputStreamString
                STemp = STemp.Substring(0, RetCharsFromCOM)
                If RetCharsFromCOM > 0 Then
                    STemp = m_CommPort.InputStreamString
                    STemp = STemp.Substring(0, RetCharsFromCOM)
                    Dim FoundError As Integer = STemp.IndexOf(")")
                    If FoundError >= 0 Then
                        Return True
                    End If
                End If

            End If
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try
        ' False covers no reply, no echo and an exception.
        Return False
    End Function


    Public Function getLastTruck_Wheel() As Integer

        ' Sends "l" and expects "L=<n>" ending in CR within 7 characters. For example "L=12"
        ' followed by CR gives "12" and then 12. Results are n, -1 for a non-numeric value, -2 for
        ' an exception and -3 for any other reply shape.
        Try
            m_CommPort.WriteCOM("l")
            Delay(10)
            Dim iBytesFromCOM As Integer = m_CommPort.ReadCOM(7)
            If iBytesFromCOM > 0 Then
                m_CommPort.ClearInputBuffer()
                Dim STemp As String = m_CommPort.InputStreamString
                STemp = STemp.Substring(0, iBytesFromCOM)
                ' A reply shorter than two characters makes Substring throw, which gives -2.
                If STemp.Substring(0, 2) = "L=" Then
                    STemp = STemp.Substring(2)
                    iBytesFromCOM = STemp.IndexOf(ControlChars.Cr)
                    ' A missing CR (-1) or an empty value (CR at index 0) skips the parse and ends
                    ' at -3.
                    If iBytesFromCOM > 0 Then
                        STemp = STemp.Substring(0, iBytesFromCOM)
                        If IsNumeric2(STemp) Then
                            Dim i As Integer = CType(STemp, Integer)
                            Return i
                        Else
                            Return -1
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Is_NewTruck_Axle() ex " + ex.Message)
            Return -2
        End Try
        Return -3
    End Function

    ''' <summary>
    ''' Status poll "&": the reply "&<wheel count> <weight code> <error code> <LED state>" CR fills
    ''' iLastWheelCode, iLastWgtCode, iLastErrorCode and iFlag_Main_LED. Returns 0 on success, -1 on
    ''' a reply of another form and -2 on an exception.
    ''' </summary>
    Public Function get_i_LAWE_Flag_Main_LED() As Integer
        ' A reply such as "&4 3 0 5" followed by CR is cut at the first CR, loses its leading "&"
        ' and splits on single spaces into exactly four fields.
        Try
            m_CommPort.WriteCOM("&")
            Delay(10)
            Dim iBytesFromCOM As Integer = m_CommPort.ReadCOM(30)
            ' A count larger than the input string's length makes Substring throw, which gives -2.
            Dim STemp As String = m_CommPort.InputStreamString.Substring(0, iBytesFromCOM)
            Dim sF() As String = STemp.Split(ControlChars.Cr)(0).TrimStart("&"c).Split(" "c)
            ' Doubled spaces produce empty extra fields, so the length test fails and the result
            ' is -1.
            If STemp.StartsWith("&") And sF.Length = 4 Then
                ' Fields are converted left to right. If a later CInt throws, earlier fields keep
                ' their new values, and the result is -2.
                iLastWheelCode = CInt(sF(0)) : iLastWgtCode = CInt(sF(1)) : iLastErrorCode = CInt(sF(2)) : iFlag_Main_LED = CInt(sF(3))
                Return 0
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("get_i_LAWE_Flag_Main_LED() ex " + ex.Message)
            Return -2
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets bit 1 when channel 1 (left) is at or below its threshold and bit 2 for channel 2
    ''' (right). For example, left 50 against 100 and right 300 against 100 give 1; both low give 3.
    ''' The message is written only when showMsg is non-empty.
    ''' </summary>
    Public Function WeightIsLessThanThreshold(ByVal showMsg As String) As Integer
        Dim wgt1 As Single
        Dim wgt2 As Single
        Dim thr1 As Single
        Dim thr2 As Single

        ' The label text is converted with CType. Non-numeric text throws out of this method,
        ' because it has no handler.
        wgt1 = CType(DLedCurWgtLR(1).Text, Single)
        wgt2 = CType(DLedCurWgtLR(2).Text, Single)
        thr1 = fWimThresholdForCh(1)
        thr2 = fWimThresholdForCh(2)
        Dim result As Integer
        result = 0
        Dim errMsg As String
        errMsg = ""
        If wgt1 <= thr1 Then
            result = result Or &H1
        End If
        If wgt2 <= thr2 Then
            result = result Or &H2
        End If


        ' When neither weight is low, or showMsg is empty, LbLErrorMessage is left as it was.
        If result > 0 Then
            If showMsg <> "" Then
                Select Case result
                    Case 1
                        errMsg = "Error: Left weight is low!"
                    Case 2
                        errMsg = "Error: Right weight is too low!"
                    Case 3
                        errMsg = "Error: Both weights are too low!"
                End Select
                LbLErrorMessage.Text = errMsg
            End If
        End If
        Return result
    End Function

    '========================================================================================================================================================
    Public Sub Do_Stop_TruckStatic()

        ' Puts the static run into status value 90 and disables Stop, so a second press cannot
        ' repeat it. The summary form's save button becomes available.
        iFlag_Truck_StatusInStaic = 90
        SetButtonAsEnabled(btnStop, False)

        Frm_TruckSummary.btnSaveData.Enabled = True

    End Sub
    '========================================================================================================================================================
    Public Sub stFinish_Truck_InStatic()

        Dim FoundError As Integer
        Dim nBytesFromCOM As Integer
        Dim FoundWaitIdle As Integer
        Dim sSend As String

        ' "}" is both the finish command and the echo that marks a reply as the board's answer to
        ' it.
        sSend = "}"


        Try
            m_CommPort.WriteCOM(sSend)
            ' This command gets a longer wait (109) and a larger read limit (130) than the status
            ' queries.
            Delay(109)
            nBytesFromCOM = m_CommPort.ReadCOM(130)

            If nBytesFromCOM > 0 Then

                Dim STemp As String = m_CommPort.InputStreamString
                STemp = STemp.Substring(0, nBytesFromCOM)

                ' Without the echo the reply is ignored and nothing on the form changes.
                FoundWaitIdle = STemp.IndexOf(sSend)
                If FoundWaitIdle >= 0 Then
                    FoundError = STemp.IndexOf("Err=")
                    ' An "Err=" in the reply re-enables the controls, turns the status yellow and
                    ' sets the status to ciTruckStatusCheck. Otherwise the run ends in IDLE with
                    ' the summary shown.
                    If FoundError >= 0 Then
                        Do_controls_Enabled(True)
                        LbLStatus.BackColor = System.Drawing.Color.LightYellow
                        Me.iFlag_Truck_StatusInStaic = ciTruckStatusCheck
                    Else
                        LbLStatus.Text = csIDLE

                        ' The summary heading is set before TruckStatusShowFinalResult runs.
                        Show_Frm_TruckSummary()
                        TruckStatusShowFinalResult()
                    End If
                End If

            End If
        Catch ex As Exception
            ' Exceptions are only logged, so the form keeps its previous state.
            Print_Log_A2D_Wgt("Finish_Truck() ex " + ex.Message)

        End Try
    End Sub
    '========================================================================================================================================================
    Public Sub Do_Zeros_enabled(ByVal FT As Boolean)
        Dim I As Integer
        ' Indexes 1 and 2 are the two channels, with the same 1-based numbering as DLedCurWgtLR
        ' and fWimThresholdForCh.
        For I = 1 To 2
            btnZeroCalibLR(I).Enabled = FT
            btnZeroManualLR(I).Enabled = FT
        Next
    End Sub
    '========================================================================================================================================================
    Public Sub AADo_Truck_Status_Car_inStatic()

        Dim i As Integer

        ' Counts calls. Only the Case Else branch resets it to 1, and a value of 1 at the end of
        ' the step skips the label update for that call.
        iMain_LED_Counter = iMain_LED_Counter + 1

        '...............................................
        XXX_mode_test()
        Dim LocalWheel As Integer

        LocalWheel = 0
        ' getAXLE_in_Static first runs Is_NewTruck_Axle, then derives an axle number from
        ' CurrWheel.
        i = getAXLE_in_Static("C")
        ' Next axle number for operator text. It stays 1 when the status poll fails.
        Dim LocalAxle2star As Integer = 1
        '...............................................
        Dim CurrentW As Integer = get_i_LAWE_Flag_Main_LED()
        ' On success CurrentW becomes the weight code. On failure it stays -1 or -2, and the
        ' fields keep the values from the last successful poll.
        If CurrentW = 0 Then
            CurrentW = iLastWgtCode
            iLastErrorCode = iLastErrorCode
            iFlag_Main_LED = iFlag_Main_LED
            iLastWheelCode = iLastWheelCode

            LocalWheel = iLastWheelCode


            ' For error code 302 the two channel weights are shown in "Fast" form. The step ends
            ' early when getStartWeightStatus returns False.
            If iLastErrorCode = 302 Then
                '=====================================================
                Show_weightsFrom2Channels("Fast")
                '=====================================================
                If Me.getStartWeightStatus() = False Then
                    Return
                End If
            End If

            If iLastWheelCode < 0 Then
                'DoNothing
            Else
                ' Halves the wheel count, rounding up, to get axles. For example 5 gives 3 and 4
                ' gives 2.
                If (iLastWheelCode Mod 2 = 1) Then

                    LocalWheel = CType((iLastWheelCode + 1) / 2, Integer)
                Else
                    LocalWheel = CType(iLastWheelCode / 2, Integer)
                End If
            End If
            If LocalWheel > 0 Then
                ' When fewer axles are shown than the board has counted, one axle is read and the
                ' step returns before any text is chosen. Catching up several axles therefore
                ' takes several calls.
                If NewAxleCounter < LocalWheel Then
                    ReadAxleData(NewAxleCounter)
                    LbLStatus.Text = csHUNTING
                    Return
                Else
                    ' With 3 axles already shown, the operator is asked about axle 4.
                    LocalAxle2star = LocalWheel + 1
                End If
            Else
                LocalAxle2star = 1
            End If
        Else
            System.Diagnostics.Debugger.Break()
        End If


        If Flag_CTRL_B_Show_LAW Then
            Me.Text = "FL = " & iFlag_Main_LED & "   Err=" & iLastErrorCode & "   W=" & CurrentW
        Else
            Me.Text = Start_Me_text
        End If

        If iFlag_Main_LED < 0 Then
            System.Diagnostics.Debugger.Break()
        End If

        Show_WeightsAndZerosInWimMode()

        ' Each status value sets the first line (LEDformat3), the second line (LEDformat4) and the
        ' buttons. A Case that rewrites iFlag_Main_LED affects only code that runs after this
        ' Select, such as the log line.
        Select Case iFlag_Main_LED

            Case (1000)
                LEDformat3 = DY_PUSH_ON

            Case (Me.ciMainLed_DY_AfterPushON)
                LEDformat3 = DY_AWAITING_CAR_3DOTS
                ' With more than one axle counted, the status is moved to the axle-accepted value
                ' for later code.
                If LocalWheel > 1 Then
                    iFlag_Main_LED = Me.ciMainLed_DY_Axle_Accepted
                End If

            Case (ciMainLed_DY_Axle_Accepted)

                LEDformat3 = DY_AWAITING_AXLE_3DOTS
                LEDformat4 = OR_PUSH_OFF

            Case (0)

                ' In Flag_Wgt_Mode 0 the status is rewritten to 1000. Any other mode takes the
                ' static path.
                If Flag_Wgt_Mode = 0 Then
                    iFlag_Main_LED = 1000
                Else '//case of static

                    ' A pending Stop press finishes the truck, and clearing the flag makes that
                    ' happen once per press.
                    If bFlag_UserPushedOFF Then
                        stFinish_Truck_InStatic()
                        bFlag_UserPushedOFF = False
                    Else
                        sprintfi(LEDformat3, AWAITING_NEXT_AXLE1516, LocalAxle2star)
                        SetButtonAsEnabled(btnStart, False)
                        bFlag_UserPushedON = False
                        bFlag_UserPushedOFF = False
                        ' Stop is offered only after at least two wheel events.
                        If CurrWheel >= 2 Then
                            LEDformat4 = OR_PUSH_OFF
                            btnStop.Visible = True
                            btnLED.Visible = False
                            SetButtonAsEnabled(btnStop, True)
                            SetButtonAsEnabled(btnLED, True)
                        Else
                            LEDformat4 = ""
                        End If


                        Do_Zeros_enabled(True)
                        ' Weight code 1 shows the right-low text and 2 the left-low text. Only
                        ' code 3 offers pushing the next axle on and disables zeroing.
                        Select Case CurrentW

                            Case (0)
                                iFlag_Main_LED = 0
                            Case (1)
                                LEDformat3 = RIGHT_WGT_IS_TOO_LOW
                                LEDformat4 = ""
                            Case (2)
                                LEDformat3 = LEFT_WGT_IS_TOO_LOW
                                LEDformat4 = ""
                            Case (3)
                                sprintfi(LEDformat3, PUSH_ON_AXLE_N, LocalAxle2star)
                                SetButtonAsEnabled(btnStop, True)
                                LEDformat4 = ""
                                Do_Zeros_enabled(False)

                            ' An unknown weight code shows "Default" and resets the counter to 1,
                            ' so the label is not updated on this call.
                            Case Else
                                LEDformat3 = "Default"
                                iMain_LED_Counter = 1
                                System.Diagnostics.Debugger.Break()
                        End Select

                    End If

                End If

            Case (3)

                LEDformat3 = WEIGHT_TOO_LOW

            ' Status 5 enables Start. A pending ON press starts the truck; otherwise a pending
            ' Stop finishes it.
            Case (5)
                Do_Zeros_enabled(False)
                LEDformat4 = ""
                SetButtonAsEnabled(btnStart, True)
                ' Focus is not taken from the truck-ID box while it has focus, as tracked by its
                ' GotFocus/LostFocus handlers.
                If Not bFlag_CarIdGotFocus Then
                    btnStart.Focus()
                End If

                If Not bFlag_UserPushedON Then
                    If bFlag_UserPushedOFF Then
                        stFinish_Truck_InStatic()
                        bFlag_UserPushedOFF = False
                    Else
                        sprintfi(LEDformat3, PUSH_ON_AXLE_N, LocalAxle2star)
                        If CurrentW = 0 Then
                            LEDformat4 = ""
                        Else
                            If LocalAxle2star = 1 Then
                                LEDformat4 = ""
                                SetButtonAsEnabled(btnStop, True)
                            End If
                        End If
                    End If
                Else '    bFlag_UserPushedON
                    SetButtonAsEnabled(btnStart, False)
                    ' The ON flag is cleared after Start_Truck_InStatic, so each press starts only
                    ' once.
                    Start_Truck_InStatic()
                    LEDformat3 = WAIT_3DOTS
                    LEDformat4 = ""
                    bFlag_UserPushedON = False
                End If

            Case (10)
                LEDformat3 = "weighed. Free scales"
                LEDformat4 = "for the next truck."

            Case (20)
                LEDformat4 = "---"

            Case (30)

            Case (40)  'csIDLE

                LEDformat3 = NO_DATA

            Case (50)

                LEDformat3 = STOP_TRUCK_REJECTED
                LEDformat4 = TRUCK_OUT_AND_RETRY
                SetButtonAsEnabled(btnStart, True)
                If bFlag_UserPushedON Then
                    SetButtonAsEnabled(btnStart, False)
                    Start_Truck_InStatic()
                    bFlag_UserPushedON = False
                    LEDformat3 = WAIT_3DOTS
                    LEDformat4 = ""
                End If

            Case (55)

                sprintfi(LEDformat3, AWAITING_NEXT_AXLE1516, LocalAxle2star)
                ' Start is offered only for weight code 3. After a start, Exit Select skips the
                ' button swap below.
                If CurrentW = 3 Then
                    SetButtonAsEnabled(btnStart, True)
                    sprintfi(LEDformat3, PUSH_ON_AXLE_N, LocalAxle2star)
                    If bFlag_UserPushedON Then
                        SetButtonAsEnabled(btnStart, False)
                        Start_Truck_InStatic()
                        bFlag_UserPushedON = False
                        LEDformat3 = WAIT_3DOTS
                        LEDformat4 = ""
                        Exit Select
                    End If
                Else
                    SetButtonAsEnabled(btnStart, False)
                End If


                ' The Stop button is swapped for the LED button only the first time through. Later
                ' calls just blank the second line.
                If Not btnLED.Visible Then
                    btnLED.Visible = True
                    btnStop.Visible = False
                    SetButtonAsEnabled(btnLED, True)
                    To_Start_New_Car_Click_ON()
                Else
                    LEDformat4 = ""
                End If

            Case (60)

                LEDformat3 = WAIT_3DOTS
                LEDformat4 = CHECKING_STABILITY

            Case (Me.ciMainLed_Axle_Accepted)

                LEDformat3 = "Axle ==== Accepted"
                LEDformat4 = "Scale is Empty"

            Case (75)  '//Axle Accepted, first one


                ' For the ERR_ST_BigWgtBeforeEndTruck error nothing is assigned, so both text
                ' fields keep their values from an earlier call.
                If iLastErrorCode <> ERR_ST_BigWgtBeforeEndTruck Then
                    sprintfi(LEDformat3, AXLE_ACCEPTED0607, LocalWheel) ' #06 accepted.
                    LEDformat4 = REMOVE_AXLE
                    SetButtonAsEnabled(btnStop, False)
                    If bFlag_UserPushedOFF Then
                        stFinish_Truck_InStatic()
                        bFlag_UserPushedOFF = False
                    End If
                End If

            Case (70)

                '//70 axle #01 rejected. Weight: unstabe.
                '//remove axle. Press Accept or next axle (02)
                sprintfi(LEDformat3, AXLE_XXX_REJECTED, LocalAxle2star)
                LEDformat4 = WEIGHT_UNSTABLE

            Case (80)

                ' This message numbers the axle by LocalWheel, the axles already counted, while
                ' status 70 uses the next axle number.
                sprintfi(LEDformat3, AXLE_XXX_REJECTED, LocalWheel)
                LEDformat4 = WEIGHT_TOO_LOW

            Case (90)

                LEDformat3 = OFF_REJECTED
                LEDformat4 = REMOVE_CAR


            Case (100)

                LEDformat3 = PUSH_OFF
                LEDformat4 = REMOVE_CAR
                System.Diagnostics.Debugger.Break()

            Case (110)

                ' Restores the LED button and Start only when the LED button is hidden.
                If Not btnLED.Visible Then
                    btnLED.Visible = True
                    btnStop.Visible = False
                    SetButtonAsEnabled(btnLED, True)
                    SetButtonAsEnabled(btnStart, True)

                End If

                If bFlag_UserPushedON Then
                    SetButtonAsEnabled(btnStart, False)
                    Start_Truck_InStatic()
                    bFlag_UserPushedON = False
                    LEDformat3 = WAIT_3DOTS
                    LEDformat4 = ""
                Else
                    To_Start_New_Car_Click_ON()
                End If

        End Select

        ' Runs on every step that reaches here; the log gets an entry only when either line
        ' differs from the last call.
        SaveToFile_LEDformat3_LEDformat4()

        '....................
        If iMain_LED_Counter = 1 Then
        Else
            ' The label shows both lines joined by a space.
            LbLErrorMessage.Text = LEDformat3 & " " & LEDformat4
        End If
    End Sub
    '========================================================================================================================================================
    Sub AADo_End()

    End Sub

    '========================================================================================================================================================
    Public Sub sprintfi(ByRef ResultStr As String, ByVal Shablon As String, ByVal iVal As Integer)

        ' Replaces every "%d" in the template with the number. For example "axle %d" with 3
        ' becomes "axle 3"; a template without "%d" comes back unchanged.
        ResultStr = Shablon.Replace("%d", iVal)
    End Sub

    '========================================================================================================================================================
    Public Function getAXLE_in_Static(ByVal CurrOrNext As String) As Integer
        Dim i As Integer
        i = 0


        ' Is_NewTruck_Axle runs before CurrWheel is read.
        If Is_NewTruck_Axle() Then
            '-------------
        End If

        ' Wheel count to axle, rounding up: CurrWheel 3 gives 2, or 3 with "N" for the next axle.
        ' A negative CurrWheel returns -1.
        If CurrWheel >= 0 Then
            If (CurrWheel Mod 2 = 1) Then

                i = CType((CurrWheel + 1) / 2, Integer)
            Else
                i = CType(CurrWheel / 2, Integer)
            End If

            If CurrOrNext = "N" Then
                Return i + 1
            Else
                Return i
            End If
        End If
        Return -1
    End Function

    '========================================================================================================================================================
    Public Sub ShowCommunicationError()
        Dim result As DialogResult
        Dim STemp As String
        STemp = "Communication error!" + Environment.NewLine
        STemp = STemp + "Do you want to retry?" + Environment.NewLine
        STemp = STemp + "If you click ‘No’, application will terminate." + ControlChars.CrLf
        STemp = STemp + "If you do want to retry:" + ControlChars.CrLf
        STemp = STemp + "* Disconnect communication cable" + ControlChars.CrLf
        STemp = STemp + "* Wait a second" + ControlChars.CrLf
        STemp = STemp + "* Reconnect communication cable" + ControlChars.CrLf
        STemp = STemp + "* Wait 5-10 seconds" + ControlChars.CrLf
        STemp = STemp + "* Click 'Yes'" + ControlChars.CrLf
        ' Yes is the default button.
        result = MessageBox.Show(STemp, _
                                 "Communication Error", _
                                 MessageBoxButtons.YesNo, _
                                 MessageBoxIcon.Error, _
                                 MessageBoxDefaultButton.Button1)
        ' Yes returns to the caller after only an Is_LCIC_Port check. No ends the application
        ' through Do_End_Application.
        If result = DialogResult.Yes Then
            If Is_LCIC_Port(m_CommPort.Port) Then
            End If

        Else
                Do_End_Application()
        End If
    End Sub
    '========================================================================================================================================================
    Public Sub ReadAxleData(ByVal AxleNumber As Integer)

        Dim WgtL As Single
        Dim WgtR As Single
        Dim Thr1 As Single
        Dim Thr2 As Single
        Dim WThL As Integer
        Dim WThR As Integer

        Dim AxleSerialNumber As String
        Dim SplittedRec() As String
        Dim STemp As String
        Dim nBA As Integer
        Dim nBytes As Integer
        Dim ForIdx As Integer
        Dim CurrWh As Integer

        WgtL = 0
        WgtR = 0
        Thr1 = 0
        Thr2 = 0
        WThL = 0
        WThR = 0
        '=========================================================
        AxleSerialNumber = ""
        '=========================================================

        Try
            ' Axle n uses wheel numbers 2n+1 and 2n+2, so axle 0 requests "#1" and "#2", each
            ' command ending in CR.
            For ForIdx = 1 To 2
                CurrWh = 2 * AxleNumber + ForIdx
                m_CommPort.WriteCOM("#" & CurrWh & ControlChars.Cr)
                Delay(100)

                nBytes = m_CommPort.ReadCOM(50)
                If nBytes > 0 Then
                    m_CommPort.ClearInputBuffer()
                    STemp = m_CommPort.InputStreamString
                    STemp = STemp.Substring(0, nBytes)
                    ' The debugger break happens only when the marker appears after position 0.
                    ' The reply is parsed either way.
                    nBA = STemp.IndexOf("__-1__")
                    If nBA > 0 Then
                        System.Diagnostics.Debugger.Break()
                    End If
                    STemp = ClearStringFromBadChar(STemp, "_")
                    SplittedRec = STemp.Split("_"c)
                    ' Field 0 names the side. A side that does not answer keeps weight, threshold
                    ' and count at 0, and a second reply for the same side overwrites the first.
                    Select Case SplittedRec(0)
                        Case ("#L")
                            AxleSerialNumber = SplittedRec(2)
                            ' A record with fewer than six fields throws, and the handler below
                            ' then skips creating the axle.
                            WgtL = CType(SplittedRec(3), Single)
                            Thr1 = CType(SplittedRec(4), Single)
                            WThL = CType(SplittedRec(5), Integer)
                        Case ("#R")
                            AxleSerialNumber = SplittedRec(2)
                            WgtR = CType(SplittedRec(3), Single)
                            Thr2 = CType(SplittedRec(4), Single)
                            WThR = CType(SplittedRec(5), Integer)
                        Case Else
                    End Select
                End If

            Next
            '.................................................................................................................................................................

            Me.CreateNewAxle("")

            ' Pads the axle number to a fixed width: 7 becomes "  7 " and 12 becomes " 12 ".
            STemp = CType(NewAxleCounter, String)

            If CType(STemp, Integer) < 10 Then
                STemp = " " + STemp
            End If
            STemp = " " & STemp & " "
            Me.LbLAxleSerNumLR(Me.NewAxleCounter).Text = STemp
            ' Passes the mean of the two thresholds and the sum of the two integer fields. For
            ' example, thresholds 100 and 120 give 110.
            Me.Do_LeftWgt_RightWgt_Err_Help(Me.NewAxleCounter, WgtL, WgtR, (Thr1 + Thr2) * 0.5, WThL + WThR)

        Catch ex As Exception
            System.Diagnostics.Debugger.Break()

        End Try

    End Sub
    '========================================================================================================================================================

    Public Sub XXX_mode_test()
        ' Switches the board to WIM mode when it is not already there, then retries the
        ' immediate-results setting while GetResultsImmediatellyOff is True.
        If Is_theBoard_in_XXX_Mode() = False Then
            GoToWimMode()
        End If
        If GetResultsImmediatellyOff = True Then
            GetResultsImmediatellyOff = Not setGetResultsImmediatelly(")")
        End If

    End Sub

    '========================================================================================================================================================

    Public Sub Show_Frm_TruckSummary()

        ' Adds the axle count inside the mode text's closing parenthesis. For example "(static)"
        ' with 4 axles becomes "(static, 4-axle)".
        Dim sHeading As String = "Car Summary " & Master_M_Form.sDynamicOrStatic.Replace(")", ", " & CType(NewAxleCounter, String) & "-axle)")

        Frm_TruckSummary.LbLAutoSize.Text = sHeading
        ' LbLAutoSize measures the heading, and the title label is then centred. For example, a
        ' form 600 wide and a label 200 wide give Left 200.
        Frm_TruckSummary.LbLTrSumName.Width = Frm_TruckSummary.LbLAutoSize.Width
        Frm_TruckSummary.LbLTrSumName.Text = sHeading
        Frm_TruckSummary.LbLTrSumName.Left = 0.5 * (Frm_TruckSummary.Width - Frm_TruckSummary.LbLTrSumName.Width)

        txtTruckID.Enabled = True
        Frm_TruckSummary.btnSaveData.Enabled = True


    End Sub

    '========================================================================================================================================================

    Public Sub To_Start_New_Car_Click_ON()
        Dim x As Integer
        x = iLastWgtCode

        ' Weight code 3 means the car can be started now. Any other code asks for the first axle
        ' before Start is enabled.
        If (x = 3) Then
            SetButtonAsEnabled(btnStart, True)
            LEDformat3 = "To start click '" + btnStart.Text + "'."
        Else
            SetButtonAsEnabled(btnStart, False)
            LEDformat3 = "To start next car put 1st axle on scales and click '" + btnStart.Text + "'."
        End If

        LEDformat4 = ""
    End Sub

    '========================================================================================================================================================
    Private Sub LblWelcome_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblWelcome.SizeChanged
        Dim Test_No1 As Short
        Test_No1 = 0
    End Sub

    '========================================================================================================================================================
    Public Sub SaveToFile_LEDformat3_LEDformat4()
        Dim bChanged As Integer
        bChanged = 0

        If PrevLEDformat3 <> LEDformat3 Then
            bChanged = 1
        End If
        ' Previous values are updated on every call, so only the first call after a change writes
        ' to the log.
        PrevLEDformat3 = LEDformat3

        If PrevLEDformat4 <> LEDformat4 Then
            bChanged = bChanged + 3
        End If
        PrevLEDformat4 = LEDformat4

        Try
            If bChanged > 0 Then
                iFile3_4 = FreeFile()
                FileOpen(iFile3_4, FileLEDformat3LEDformat4, OpenMode.Append)
                PrintLine(iFile3_4, "Status: " & iFlag_Main_LED)
                PrintLine(iFile3_4, "3: " & LEDformat3)
                PrintLine(iFile3_4, "4: " & LEDformat4)
                FileClose(iFile3_4)
            End If
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()

        End Try

    End Sub
    '========================================================================================================================================================
    ' txtCarWeight
    Private Sub txtTruckID_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTruckID.GotFocus
        ' Read by the status step so that it does not move focus to Start while the truck ID is
        ' being typed.
        bFlag_CarIdGotFocus = True
    End Sub
    Private Sub txtTruckID_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTruckID.LostFocus
        bFlag_CarIdGotFocus = False
    End Sub
    '========================================================================================================================================================
    Public Sub Do_Led_StatusInDynamic()

        ' A failed poll leaves CurrentW at -1 or -2 and keeps the previous status fields.
        Dim CurrentW As Integer = get_i_LAWE_Flag_Main_LED()
        If CurrentW = 0 Then
            CurrentW = iLastWgtCode
            iLastErrorCode = iLastErrorCode
            iFlag_Main_LED = iFlag_Main_LED
            iLastWheelCode = iLastWheelCode
        End If

        If Flag_CTRL_B_Show_LAW Then
            Me.Text = "FL = " & Me.iFlag_Main_LED & "   Err=" & Me.iLastErrorCode & "   W=" & CurrentW
        Else
            Me.Text = Start_Me_text
        End If

        If iFlag_Main_LED < 0 Then
            System.Diagnostics.Debugger.Break()
        End If

        Show_WeightsAndZerosInWimMode()

        Select Case iFlag_Main_LED

            Case (1000)
                ' Status 1000 asks to push ON only when the weight code is 0. Any other code
                ' reports that the scale is not empty.
                If CurrentW = 0 Then
                    LEDformat3 = DY_PUSH_ON
                Else
                    LEDformat3 = DY_SCALE_IS_NOT_EMPTY
                End If
                LEDformat4 = ""

            Case (Me.ciMainLed_DY_AfterPushON)
                LEDformat3 = DY_AWAITING_CAR_3DOTS
                If iLastWheelCode <= 0 Then
                    LEDformat4 = ""
                Else
                    LEDformat4 = OR_PUSH_OFF
                End If

            Case (ciMainLed_DY_Axle_Accepted)

                LEDformat3 = DY_AWAITING_AXLE_3DOTS
                LEDformat4 = OR_PUSH_OFF

            Case (Me.ciMainLed_DY_End_Car_Led_StartScroll)
                LEDformat3 = ""
                LEDformat4 = DY_PUSH_ON

            Case (0)
                If Flag_Wgt_Mode = 0 Then
                    iFlag_Main_LED = 1000
                End If

        End Select

        ' After a stop, label updates pause until TimeLimitAfterLastStop has passed. For example,
        ' a stop at 10000 with a limit of 3000 resumes updates on the first call after 13000.
        If StartTimeOfLastStop = 0 Then
            LbLErrorMessage.Text = LEDformat3 & " " & LEDformat4
        Else

            If GetTickCount_Ext() - StartTimeOfLastStop > TimeLimitAfterLastStop Then
                StartTimeOfLastStop = 0
            End If
        End If
    End Sub
    '========================================================================================================================================================
    Private Sub LbLErrorMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLErrorMessage.TextChanged
        Dim s As String
        s = LbLErrorMessage.Text
    End Sub
    '========================================================================================================================================================


End Class
