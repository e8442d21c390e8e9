' Runs the weigh-in-motion flow of the two-channel scale form and builds the truck's result from
' it. Do_Car_StatusInDynamic2 is a state machine held in iFlag_Truck_Status and advanced one step
' per call. It checks that the scale starts empty, switches the board into WIM mode, shows weights
' and handles zero requests while idle, weighs axles, and then walks through stop, check,
' correction and final result. The final result adds a "Total" axle row, sums the axle rows into
' it, and parses the board's "K" reply into the summary form. The scrolling helpers move the axle
' rows together once there are more than seven.
Option Strict Off
Option Explicit On 
Imports DRALARIX.GlobalConsts
Imports NineRays.Win.Widgets
Imports System.IO.FileStream
Imports System.Runtime.InteropServices


Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps a two-sample moving average for channel 1 in ApplWgtFilter1, ApplWgtFilterSum1 and
    ''' ApplWgtFilterIndex1. The running sum swaps the oldest slot's sample for the new one, so it
    ''' must first be primed by Full_FilterBuffer1. For example, with slots [10, 20], sum 30, index
    ''' 0 and input 30, the sum becomes 30+30-10 = 50 and 25 is returned. Slot 0 becomes 30 and the
    ''' index moves to 1. If an exception occurs, it is logged and 0 is returned.
    ''' </summary>
    Public Function GetWgtAfterFilter1(ByVal Wgt1 As Single) As Single
        'This Function creates Appl average Weight for channel = 1.

        Dim fSumm_tmp As Single
        fSumm_tmp = 0.0#
        Try
            ' Updates the sum before the slot is overwritten, because the old value is still
            ' needed for the subtraction.
            ApplWgtFilterSum1 = ApplWgtFilterSum1 + Wgt1 - ApplWgtFilter1(ApplWgtFilterIndex1)
            fSumm_tmp = ApplWgtFilterSum1 / 2.0!
            ApplWgtFilter1(ApplWgtFilterIndex1) = Wgt1
            ApplWgtFilterIndex1 = ApplWgtFilterIndex1 + 1
            ' The index wraps at 2, so only slots 0 and 1 take part in the average.
            If ApplWgtFilterIndex1 >= 2 Then
                ApplWgtFilterIndex1 = 0
            End If
        Catch ex As Exception
            Call Print_Log_A2D_Wgt("GetWgtAfterFilter1() ex " & ex.Message)
        End Try

        Return fSumm_tmp
    End Function

    ''' <summary>
    ''' Same two-sample moving average as GetWgtAfterFilter1, but on channel 2's own buffer, sum and
    ''' index. The two channels never share filter state.
    ''' </summary>
    Public Function GetWgtAfterFilter2(ByVal Wgt2 As Single) As Single
        'This Function creates Appl average Weight for channel = 2.

        Dim fSumm_tmp As Single
        fSumm_tmp = 0.0#
        Try
            ApplWgtFilterSum2 = ApplWgtFilterSum2 + Wgt2 - ApplWgtFilter2(ApplWgtFilterIndex2)
            fSumm_tmp = ApplWgtFilterSum2 / 2.0!
            ApplWgtFilter2(ApplWgtFilterIndex2) = Wgt2
            ApplWgtFilterIndex2 = ApplWgtFilterIndex2 + 1
            If ApplWgtFilterIndex2 >= 2 Then
                ApplWgtFilterIndex2 = 0
            End If
        Catch ex As Exception
            Call Print_Log_A2D_Wgt("GetWgtAfterFilter2() ex " & ex.Message)
        End Try

        Return fSumm_tmp
    End Function


    ''' <summary>
    ''' Reads the displayed left and right weights and compares each with its channel's threshold.
    ''' Returns True only when both are below their thresholds. ErrCounter adds 1 for the left side
    ''' and 2 for the right, so it is 1, 2 or 3 when something is over. CSng on the LED text is not
    ''' inside a Try, so text that is not numeric raises to the caller.
    ''' </summary>
    Public Function getStartWeightStatus() As Boolean
        Dim ErrCounter As Integer = 0
        Dim LastErrorMessage As String = ""
        Dim fTmpLeft As Single
        Dim fTmpRight As Single

        LastErrorMessage = "Current weight is too high (more than Threshold):" & vbCrLf & vbCrLf
        fTmpLeft = CSng(DLedCurWgtLR(1).Text)
        fTmpRight = CSng(DLedCurWgtLR(2).Text)

        ' Uses >=, so a weight exactly equal to the threshold already counts as too high.
        If fTmpLeft >= fWimThresholdForCh(1) Then
            ErrCounter += 1
            LastErrorMessage = LastErrorMessage & "Current LEFT weight is " & fTmpLeft.ToString(Resolution_Format) & " " & Cbx_Unit.Text & vbCrLf
            LastErrorMessage = LastErrorMessage & "   (Threshold parameter is " & (fWimThresholdForCh(1).ToString(Resolution_Format) & " " & Cbx_Unit.Text) & ")" & vbCrLf
            LastErrorMessage = LastErrorMessage & vbCrLf
        End If

        If fTmpRight >= fWimThresholdForCh(2) Then
            ErrCounter += 2
            LastErrorMessage = LastErrorMessage & "Current RIGHT weight is " & fTmpRight.ToString(Resolution_Format) & " " & Cbx_Unit.Text & vbCrLf
            LastErrorMessage = LastErrorMessage & "   (Threshold parameter is " & (fWimThresholdForCh(2).ToString(Resolution_Format) & " " & Cbx_Unit.Text) & ")" & vbCrLf
            LastErrorMessage = LastErrorMessage & vbCrLf
        End If

        If ErrCounter > 0 Then
            LastErrorMessage = LastErrorMessage & "Options:" & vbCrLf
            LastErrorMessage = LastErrorMessage & "* Make scale empty, then click OK" & vbCrLf
            LastErrorMessage = LastErrorMessage & "* Click Cancel to terminate application" & vbCrLf

            ' OK refreshes the display and returns False, so the state machine stays in state 0
            ' and checks again on its next call. Cancel ends the application, and the function
            ' then returns its default of False.
            Select Case MessageBox.Show(LastErrorMessage, "Attention!!!", MessageBoxButtons.OKCancel, _
                                       MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Case DialogResult.OK
                    Call Show_weightsFrom2Channels("Fast")
                    Return False
                Case Else
                    Call Do_End_Application()
            End Select
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Makes sure the board ends up in WIM mode. When Is_theBoard_in_Gen_Mode returns 5, it goes
    ''' straight in. For any other value, it first exits WIM mode and then re-enters it. Controls
    ''' are enabled afterwards in both cases.
    ''' </summary>
    Public Sub GoToWimMode()
        Dim iRts_Rta_Tmp As Object

        iRts_Rta_Tmp = Is_theBoard_in_Gen_Mode()

        ' The result is an Object because Option Strict is Off, so this comparison is resolved
        ' late at run time.
        If iRts_Rta_Tmp = 5 Then
            Call RunToWimMode()
        Else
            Call ExitFromWim_mode()
            Call RunToWimMode()
        End If

        Call Do_controls_Enabled(True)
    End Sub

    ''' <summary>
    ''' Does the WIM-idle work only on every WeightCounterSize-th call. For example, with a size of
    ''' 4, only calls 4, 8, 12 and so on refresh the weights or act on a zero request.
    ''' </summary>
    Public Sub Show_WeightsAndZerosInWimMode()
        
        WeightCounter += 1
        If WeightCounter Mod WeightCounterSize = 0 Then

            ' test if zero button is pushed for/by channel 1 or 2
            If Flag_Do_Zero = 0 Then ' no need to do Zero

                Show_weightsFrom2Channels("Mid")

            ElseIf Flag_Do_Zero = 1 Or Flag_Do_Zero = 2 Then  ' Do_Zero for 1 or 2 channels?
                ' Flag values 1 and 2 are one-shot: the channel is zeroed once and the flag is
                ' cleared.
                Call Do_Zero(Flag_Do_Zero)
                Flag_Do_Zero = 0

            ElseIf Flag_Do_Zero = 11 Or Flag_Do_Zero = 12 Then  ' Do_ZeroCalibration for 1 or 2 channels?
                ' Values 11 and 12 are mapped to channel 1 or 2 by subtracting 10. The flag is not
                ' cleared here, so the calibration call repeats on every throttled pass until
                ' other code changes Flag_Do_Zero.
                Call Do_ZeroCalibration(Flag_Do_Zero - 10)

            End If      ' Test For Do_Zero or Do_ZeroCalibration

        End If

    End Sub

    ''' <summary>
    ''' Each call runs exactly one state. The main path is 0 (start-weight check) to 3 (enter WIM),
    ''' then 7 (idle), then stop, check, correct, 55 (final result) and back to 7. The start, zero
    ''' and ready states do not change iFlag_Truck_Status here, so other code must move the machine
    ''' out of them.
    ''' </summary>
    Public Sub Do_Car_StatusInDynamic2()
        'This is STATE CHART 
        Dim e As System.EventArgs
        Dim TruckResultCount As Integer = 0

        Select Case iFlag_Truck_Status

            Case 0

                Call Show_weightsFrom2Channels("Fast")

                If getStartWeightStatus() Then
                    iFlag_Truck_Status = 3
                End If

            Case 3
                Call GoToWimMode()
                iFlag_Truck_Status = 7

            Case 7

                Call Show_WeightsAndZerosInWimMode()

            Case ciTruckStatusStartZero1
                ' e is never assigned, so the click handler receives Nothing as its EventArgs.
                Call btnZeroManualBase_Click(btnZeroManualLR(1), e)

                Call Do_Zero(1)

            Case ciTruckStatusStartZero2
                Call btnZeroManualBase_Click(btnZeroManualLR(2), e)

                Call Do_Zero(2)

            Case 11

                Call Do_controls_Enabled(False)
                Call DeleteAllAxles()
                Call Start_or_Finish_Truck(11)
                ' Sets the flag back to False only when setGetResultsImmediatelly reports success.
                ' A failed call leaves it True, so it is retried the next time this state runs.
                If GetResultsImmediatellyOff = True Then
                    GetResultsImmediatellyOff = Not setGetResultsImmediatelly(")")
                End If

            Case ciTruckStatusReady

                If Flag_Sulamit Then
                    Call Weighting_Wheel()
                Else
                    Call Weighting_Truck()
                End If

                ' In the ready state, weighing happens on every call, but the weight display is
                ' refreshed only when iLoopCounter is a multiple of 10.
                If iLoopCounter Mod 10 = 0 Then
                    Call Show_weightsFrom2Channels("Mid")
                End If

            Case ciTruckStatusStop
                LbLErrorMessage.Text = "Wait please..."
                Call Start_or_Finish_Truck(ciTruckStatusStop)
                iFlag_Truck_Status = ciTruckStatusCheck

            Case ciTruckStatusCheck
                TruckResultCount = TruckStatusCheck()
                ' The board's count is compared with two readings per axle (left and right). For
                ' example, 3 axles expect 6. Both branches continue to the correction state.
                If TruckResultCount <> 2 * NewAxleCounter Then
                    iFlag_Truck_Status = ciTruckStatusCorrect
                    Exit Sub
                Else
                    iFlag_Truck_Status = 55
                    iFlag_Truck_Status = ciTruckStatusCorrect
                End If

            Case ciTruckStatusCorrect
                Call TruckStatusCorect()
                iFlag_Truck_Status = 55

            Case 55
                Call TruckStatusShowFinalResult()
                iFlag_Truck_Status = 7

        End Select

    End Sub

    ''' <summary>
    ''' Primes channel 1's filter with a single weight so that the first GetWgtAfterFilter1 call
    ''' averages against it. For example, priming with 50 gives a sum of 100, and the filter then
    ''' returns 50 until new weights arrive.
    ''' </summary>
    Public Sub Full_FilterBuffer1(ByVal initWgt4Ch1 As Single)

        ' The sum is twice the weight because only two slots take part in the average.
        ApplWgtFilterSum1 = initWgt4Ch1 * 2
        ApplWgtFilterIndex1 = 0
        For i As Integer = 0 To 2
            ApplWgtFilter1(i) = initWgt4Ch1
        Next

    End Sub

    ''' <summary>
    ''' Primes channel 2's filter in the same way as Full_FilterBuffer1.
    ''' </summary>
    Public Sub Full_FilterBuffer2(ByVal initWgt4Ch2 As Single)

        ApplWgtFilterSum2 = initWgt4Ch2 * 2
        ApplWgtFilterIndex2 = 0
        For i As Integer = 0 To 2
            ApplWgtFilter2(i) = initWgt4Ch2
        Next

    End Sub

    ''' <summary>
    ''' Asks the board for its count by sending "l", waits 30, and reads up to 30 characters. A
    ''' reply such as "L=6" gives 6. The text left after removing "L=" is converted implicitly,
    ''' because Option Strict is Off. If the reply is empty, has no "L=", or cannot be converted,
    ''' the result is 0; a failed conversion is also logged.
    ''' </summary>
    Public Function TruckStatusCheck() As Integer
        Dim TotalAxleNum As integer = 0
        Dim sTmp As String = ""
        Dim fTmp As Single
        Dim CalAxleNumMsg As String
        fTmp = 0.0#
        LbLErrorMessage.Text = ""

        Dim iLen_Tmp As Integer
        Try
            m_CommPort.WriteCOM("l")

            Delay(30)
            iLen_Tmp = m_CommPort.ReadCOM(30)
            If iLen_Tmp > 0 Then
                CalAxleNumMsg = m_CommPort.InputStreamString
                ' InputStreamString may hold more than this read, so only the first iLen_Tmp
                ' characters are used.
                CalAxleNumMsg = CalAxleNumMsg.Substring(0, iLen_Tmp)
                If CalAxleNumMsg.IndexOf("L=") >= 0 Then
                    totalAxleNum = CalAxleNumMsg.Replace("L=", "")
                End If
            End If

        Catch ex As Exception
            Call Print_Log_A2D_Wgt("TruckStatusCheck() ex " & ex.Message)
        End Try

        Return totalAxleNum
    End Function

    Public Sub TruckStatusCorect()

    End Sub

    ''' <summary>
    ''' Sends "K" to the board and parses its multi-line total reply into the truck summary form and
    ''' into the tooltips of the Total row. The initial values of sPlateNumber, sTotalL, sTotalR and
    ''' sAverSpeed are shown whenever a field cannot be found. Each failed lookup logs the reply
    ''' instead of throwing.
    ''' </summary>
    Public Sub GetTruckTotalSummary()
        'Attempting to add Total results into controls.

        Dim CalAxleNumMsg As String
        Dim iLen_Tmp As Integer
        Dim sTmp As String = ""
        Dim fTmp As Single
        Dim iSpeed_Unit_start As Integer
        Dim iSpeed_Unit_end As Integer

        Dim iTest As Integer
        Dim iCount_PlateNumber_Start As Integer
        Dim iCount_Error_Start As Integer = -2
        Dim iCount_Total_Left_Start As Integer
        Dim iCount_Total_Left_End As Integer
        Dim iCount_Total_Right_Start As Integer
        Dim iCount_Total_Right_End As Integer
        Dim iCount_Speed_Start As Integer

        Dim sPlateNumber As String = "456"
        Dim sTotalL As String = "44"
        Dim sTotalR As String = "56"
        Dim sAverSpeed As String = "5.6"

        LbLErrorMessage.Text = ""

        Try
            m_CommPort.WriteCOM("K")

            Delay(30)
            iLen_Tmp = m_CommPort.ReadCOM(100)
            If iLen_Tmp > 0 Then
                CalAxleNumMsg = m_CommPort.InputStreamString
                CalAxleNumMsg = CalAxleNumMsg.Substring(0, iLen_Tmp)
                ' Example
                '" K"
                '"T: 0.00 KG              1   "
                '"R:     0.00 (  0%)  1.0.0 KM/H"
                '"L:     0.00 (  0%)"

                iTest = CalAxleNumMsg.IndexOf("K" & vbCr)
                ' The reply must echo "K" followed by a carriage return. Otherwise nothing is
                ' parsed and the summary form is left as it was.
                If iTest >= 0 Then
                    iCount_PlateNumber_Start = CalAxleNumMsg.IndexOf("T:")
                    iSpeed_Unit_end = CalAxleNumMsg.IndexOf(" " & Cbx_Unit.Text)

                    Try
                        If iCount_PlateNumber_Start >= 0 Then
                            If iSpeed_Unit_end >= iCount_PlateNumber_Start Then
                                ' The weight is the text between "T:" and a space followed by the
                                ' selected unit. For example, "T: 0.00 KG" with unit "KG" gives "
                                ' 0.00"; the leading spaces are kept.
                                sPlateNumber = CalAxleNumMsg.Substring(iCount_PlateNumber_Start + 2, _
                                                                   iSpeed_Unit_end - iCount_PlateNumber_Start - 2)
                            Else
                                Call Print_Log_A2D_Wgt("GetTruckTotalSummary() unexpected reply: " & CalAxleNumMsg)
                            End If

                        Else
                            ' Only when there is no "T:" line is the reply searched for the error
                            ' banner. The banner counts only at a position above 0. Because
                            ' iCount_Error_Start starts at -2, the "Speed too high!" branch below
                            ' can fire only after this search has found it.
                            iCount_Error_Start = CalAxleNumMsg.IndexOf("*** ERROR ***")
                            If iCount_Error_Start > 0 Then
                                sPlateNumber = "_ERROR_"
                            End If

                        End If

                        ' Starts the " (" search at "L:", or at 0 when "L:" is missing. This way
                        ' an earlier " (" in the reply is not taken as the left percentage.
                        iCount_Total_Left_Start = CalAxleNumMsg.IndexOf(" (", Math.Max(CalAxleNumMsg.IndexOf("L:"), 0)) ' we need sl.w avoid of dirty L:
                        If iCount_Total_Left_Start > 0 Then
                            iCount_Total_Left_End = CalAxleNumMsg.IndexOf("%)", iCount_Total_Left_Start)
                            If iCount_Total_Left_End > 0 Then
                                ' This takes the text between the first " (" after "L:" and the
                                ' next "%)" in the reply. "(  0%)" gives "  0". A match at
                                ' position 0 is treated as not found.
                                sTotalL = CalAxleNumMsg.Substring(iCount_Total_Left_Start + 2, iCount_Total_Left_End - iCount_Total_Left_Start - 2)

                                iCount_Total_Right_Start = CalAxleNumMsg.IndexOf("R:")
                                If iCount_Total_Right_Start >= 0 Then
                                    ' Cuts the reply down to the part from "R:" onward, so that
                                    ' the " (", "%)" and "AVG SPD:" searches below find the right
                                    ' side's fields rather than the left's. If "R:" is missing,
                                    ' the whole reply is searched.
                                    CalAxleNumMsg = CalAxleNumMsg.Substring(iCount_Total_Right_Start)
                                Else
                                    Call Print_Log_A2D_Wgt("GetTruckTotalSummary() unexpected reply: " & CalAxleNumMsg)
                                End If

                                iCount_Total_Right_Start = CalAxleNumMsg.IndexOf(" (")
                                If iCount_Total_Right_Start > 0 Then
                                    iCount_Total_Right_End = CalAxleNumMsg.IndexOf("%)")
                                    If iCount_Total_Right_End > 0 Then
                                        sTotalR = CalAxleNumMsg.Substring(iCount_Total_Right_Start + 2, iCount_Total_Right_End - iCount_Total_Right_Start - 2)

                                        iCount_Speed_Start = CalAxleNumMsg.IndexOf("AVG SPD:")
                                        If iCount_Speed_Start > 0 Then
                                            iSpeed_Unit_start = CalAxleNumMsg.IndexOf(sSpeed_Unit_xxxh)
                                            If iSpeed_Unit_start > 0 Then
                                                ' The speed is the text between the 8-character "AVG
                                                ' SPD:" tag and the speed unit string.
                                                sAverSpeed = CalAxleNumMsg.Substring(iCount_Speed_Start + 8, iSpeed_Unit_start - iCount_Speed_Start - 8)
                                            Else
                                                Call Print_Log_A2D_Wgt("GetTruckTotalSummary() unexpected reply: " & CalAxleNumMsg)
                                            End If
                                        Else
                                            If iCount_Error_Start >= 0 Then
                                                sAverSpeed = "Speed too high!"
                                            End If
                                        End If

                                    Else
                                        Call Print_Log_A2D_Wgt("GetTruckTotalSummary() unexpected reply: " & CalAxleNumMsg)
                                    End If

                                Else
                                    Call Print_Log_A2D_Wgt("GetTruckTotalSummary() unexpected reply: " & CalAxleNumMsg)
                                End If

                            Else
                                Call Print_Log_A2D_Wgt("GetTruckTotalSummary() unexpected reply: " & CalAxleNumMsg)
                            End If

                        Else
                            Call Print_Log_A2D_Wgt("GetTruckTotalSummary() unexpected reply: " & CalAxleNumMsg)
                        End If

                        Frm_TruckSummary.LbLTrSumID.Text = txtTruckID.Text
                        Frm_TruckSummary.LbLTrSumDate.Text = Get_Date_Time_DD_Mmm_YYYY_HH_MM(Now)

                        Frm_TruckSummary.LbLTrSumWeight.Text = sPlateNumber
                        Frm_TruckSummary.LbLTrSumLeft.Text = sTotalL
                        Frm_TruckSummary.LbLTrSumRight.Text = sTotalR
                        Frm_TruckSummary.LbLTrSumSpeed.Text = sAverSpeed

                        LbLAutoSize.Text = csTotal_truck_weight & sPlateNumber & " " & Cbx_Unit.Text
                        ' Writes the weight and speed tooltips at index NewAxleCounter. This is
                        ' the Total row added just before this call.
                        toolTipAxleHelpLR1(NewAxleCounter) = LbLAutoSize.Text

                        toolTipAxleHelpLR2(NewAxleCounter) = csTruck_speed & sAverSpeed & sSpeed_Unit_xxxh

                    Catch ex As Exception
                        Call Print_Log_A2D_Wgt("GetTruckTotalSummary() ex " & ex.Message)
                    End Try
                Else
                    Call Print_Log_A2D_Wgt("GetTruckTotalSummary() unexpected reply: " & CalAxleNumMsg)
                End If

            End If

        Catch ex As Exception
            Call Print_Log_A2D_Wgt("GetTruckTotalSummary() ex " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the final result only when at least one axle row exists. The order of steps matters.
    ''' CreateNewAxle("Total") must come first, because Do_Truck_ShortSummary treats the last row as
    ''' the total and sums the rows before it. GetTruckTotalSummary then fills the form that
    ''' CreateFrm_TruckSummary shows.
    ''' </summary>
    Public Sub TruckStatusShowFinalResult()

        If NewAxleCounter > 0 Then
            btnStop.Visible = False

            btnLED.Visible = True

            Call SetButtonAsEnabled(btnLED, True)
            ' The LED button takes the hidden Stop button's place on the form.
            btnLED.Location = btnStop.Location

            Call CreateNewAxle("Total")

            Call Do_Truck_ShortSummary()
            Call GetTruckTotalSummary()

            Call CreateFrm_TruckSummary()

        End If  ' If NewAxleCounter > 0 Then

    End Sub

    ''' <summary>
    ''' Builds the rejection text for a start or zero request that was outside the allowed range.
    ''' "Right" selects channel 2's limits, and any other value selects channel 1's. When
    ''' i329AllowChangeAZeroLimits is 170 and i312AllowChangeAZeroLimits is 0, the message quotes
    ''' the Min/Max Zero parameters. Otherwise it quotes a symmetric range of minus to plus
    ''' MaxZeroShift.
    ''' </summary>
    Public Function getZeroErrorMessage(ByVal LeftOrRight As String, ByVal StartOrZero As String, _
                                         ByVal curWgt As String, ByVal MaxZeroShift As String) As String

        ' allows ZERO action where Display range weight is exceeded
        Dim ciAllowZeroExceedsRange As Integer = 170  ' = AllowChangeAZeroLimits
        Dim bAllowConditions As Boolean = False
        Dim sTmp As String = ""
        Dim sMaxZero, sMinZero As String

        sMaxZero = fAutoZeroMax1.ToString(Resolution_Format)
        sMinZero = fAutoZeroMin1.ToString(Resolution_Format)
        If LeftOrRight = "Right" Then
            sMaxZero = fAutoZeroMax2.ToString(Resolution_Format)
            sMinZero = fAutoZeroMin2.ToString(Resolution_Format)
        End If

        If i329AllowChangeAZeroLimits = ciAllowZeroExceedsRange And _
            i312AllowChangeAZeroLimits = 0 Then

            bAllowConditions = True

        End If

        ' When the limit settings do not match, this returns before the Min/Max Zero text below is
        ' built.
        If Not bAllowConditions Then
            sTmp = "Error: The ‘" & StartOrZero & "’ request was rejected." & vbCrLf
            sTmp = sTmp & "Reason: The current " & LeftOrRight & " weight was out of the allowed range " & vbCrLf
            sTmp = sTmp & "( -" & MaxZeroShift & " " & Cbx_Unit.Text & " –> " & MaxZeroShift & " " & Cbx_Unit.Text & ")." & vbCrLf
            sTmp = sTmp & "This allowed range for the ‘" & StartOrZero & "’ operation is defined by your Max-Zero-Shift parameter" & vbCrLf
            sTmp = sTmp & "(" & MaxZeroShift & " " & Cbx_Unit.Text & ")." & vbCrLf
            Return sTmp
        End If

        sTmp = sTmp & "This allowed range for the ‘" & StartOrZero & "’ operation is defined by your Max-Zero-Shift parameter (" & MaxZeroShift & " " & Cbx_Unit.Text & ")." & vbCrLf

        ' Starts the string afresh, so the Min/Max Zero message contains only the lines from here
        ' on.
        sTmp = "Error: The ‘" & StartOrZero & "’ request was rejected." & vbCrLf
        sTmp = sTmp & "Reason: The current " & LeftOrRight & " weight was out of the allowed range " & vbCrLf
        sTmp = sTmp & "( " & sMinZero & " " & Cbx_Unit.Text & " –> " & sMaxZero & " " & Cbx_Unit.Text & ")." & vbCrLf
        sTmp = sTmp & "This allowed range is defined by your " & vbCrLf
        sTmp = sTmp & "Min. Zero (" & sMinZero & " " & Cbx_Unit.Text & ") and Max. Zero (" & sMaxZero & " " & Cbx_Unit.Text & ") parameters." & vbCrLf
        Return sTmp
    End Function

    ''' <summary>
    ''' Sums every axle row before the last into the last row, which is the Total row added by
    ''' TruckStatusShowFinalResult. It also averages the axle speeds and combines the error codes.
    ''' After the loop, iAxleIdx equals NewAxleCounter, and every write after the loop goes to that
    ''' Total row.
    ''' </summary>
    Public Sub Do_Truck_ShortSummary()

        Dim iAxleIdx As Integer
        Dim iMSNV_ID_end As Integer
        Dim sTmpLeft, sTmpRight, sTmp As String
        Dim fTotalLeft As Single = 0
        Dim fTotalRight As Single = 0
        Dim iTotalAxleGroupErrStatus As Integer = 0

        Dim sAverSpeedRound As Single

        Try

            For iAxleIdx = 1 To NewAxleCounter - 1
                ' Here I have axle Left + Right.

                '****************** Left ********************
                sTmpLeft = LbLAxleLeft2(iAxleIdx).Text
                ' Each label holds text like "1520 / 48". The weight is the part before " / ".
                ' When " / " is missing or starts at position 0, nothing is added.
                iMSNV_ID_end = sTmpLeft.IndexOf(" / ")

                If iMSNV_ID_end > 0 Then
                    sTmpLeft = sTmpLeft.Substring(0, iMSNV_ID_end)

                    If IsNumeric2(sTmpLeft) Then
                        fTotalLeft += CSng(sTmpLeft)
                    Else
                        Stop
                    End If
                Else
                    Stop
                End If
                '****************** end Left ********************
                '****************** Right ********************
                sTmpRight = LbLAxleRight(iAxleIdx).Text
                iMSNV_ID_end = sTmpRight.IndexOf(" / ")

                If iMSNV_ID_end > 0 Then
                    sTmpRight = sTmpRight.Substring(0, iMSNV_ID_end)

                    If IsNumeric2(sTmpRight) Then
                        fTotalRight += CSng(sTmpRight)
                    Else
                        Stop
                    End If
                Else
                    Stop
                End If
                '****************** end Right ********************
                ' The total row's speed is the mean of the axle speeds.
                sAverSpeedRound += CSng(fAxleSpeedLAverR(iAxleIdx)) / (NewAxleCounter - 1)

                sTmp  = LbLAxleErrorLR(iAxleIdx).Text
                If IsNumeric2(sTmp) Then
                    iTotalAxleGroupErrStatus = iTotalAxleGroupErrStatus + CInt(sTmp)
                Else
                    Stop
                End If
            Next

            LbLAxleSerNumLR( iAxleIdx).Text = "Total" '


            ' The left share is rounded to a whole percent, and the right share is whatever
            ' remains up to 100. For example, totals of 3000 left and 3200 right give CInt(48.39)
            ' = 48, shown as 48 and 52. When both totals are 0, the division gives NaN, CInt
            ' throws, and the catch logs it, skipping the rest of the Total row.
            Dim iWhenallPercent As Integer = (CInt(100 * fTotalLeft / (fTotalLeft + fTotalRight)))
            LbLAxleLeft2( iAxleIdx).Text = getFormattedFloat(fTotalLeft, 8) & " / " & GetFormattedInteger(iWhenallPercent)
            LbLAxleRight( iAxleIdx).Text = getFormattedFloat(fTotalRight, 8) & " / " & GetFormattedInteger(100 - iWhenallPercent)

            Dim fTest As Single = fTotalLeft + fTotalRight
            Dim sTotalLnR As String = fTest.ToString(Resolution_Format)
            LbLAutoSize.Text = csTotal_axle_weight & sTotalLnR & " " & Cbx_Unit.Text
            toolTipAxleHelpLR1(iAxleIdx) = LbLAutoSize.Text

            toolTipAxleHelpLR2(iAxleIdx) = csAxle_speed & getFormattedSpeed(sAverSpeedRound, 7) & sSpeed_Unit_xxxh

            fAxleWeightLplusR(iAxleIdx) = getFormattedFloat((fTotalLeft + fTotalRight), 9)

            fAxleSpeedLAverR(iAxleIdx) = getFormattedSpeed(sAverSpeedRound, 7)

            ' Any nonzero sum of axle error codes marks the Total row with "333 ". Otherwise it is
            ' marked "  0 ".
            If iTotalAxleGroupErrStatus > 0 Then
                LbLAxleErrorLR(iAxleIdx).Text = "333 "
            Else
                LbLAxleErrorLR(iAxleIdx).Text = "  0 "
            End If

            ' Moving the row down 5 and making it 5 taller sets the Total row apart from the axle
            ' rows above it.
            GrAxleLineLR(iAxleIdx).Top = GrAxleLineLR(iAxleIdx).Top + 5
            GrAxleLineLR(iAxleIdx).BackColor = System.Drawing.SystemColors.ControlDark
            GrAxleLineLR(iAxleIdx).Height = GrAxleLineLR(iAxleIdx).Height + 5

            btnShowTruckSummary.Visible = True
            ' Places the summary button just below the last row. CreateScrollCollection may set it
            ' again when the scroll bar is used.
            btnShowTruckSummary.Top = GrAxleLineLR(NewAxleCounter).Top + GrAxleLineLR(NewAxleCounter).Height

            Call CreateScrollCollection()

        Catch ex As Exception
            Call Print_Log_A2D_Wgt("Do_Truck_ShortSummary () ex " & ex.Message)
        End Try

    End Sub

    Private Sub GrAxlesAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrAxlesAll.Click
    End Sub

    ''' <summary>
    ''' Moves the base line and all axle rows, including row NewAxleCounter, by the same amount, so
    ''' their spacing does not change.
    ''' </summary>
    Public Sub GrAxleLineLR_TopShift(ByVal TopShift As Integer)
        Dim i As Integer

        GrAxlesLineBase.Top = GrAxlesLineBase.Top + TopShift
        For i = 1 To NewAxleCounter
            GrAxleLineLR(i).Top = GrAxleLineLR(i).Top + TopShift
        Next

    End Sub

    ''' <summary>
    ''' Resets the scroll tracking each time. A scroll bar is shown only when there are more than
    ''' seven rows. Rows up to 8 are visible, and the hidden part runs from row 8's top (plus 10) to
    ''' the bottom of the summary button.
    ''' </summary>
    Public Sub CreateScrollCollection()

        PrevScrollvalue = 0
        LastScrollvalue = 0

        If NewAxleCounter > 7 Then

            VScrollBarAxlesAll.Visible = True
            LastVisibleTop = GrAxleLineLR(8).Top + 10
            LastInvisibleTop = GrAxleLineLR(NewAxleCounter).Top

            btnShowTruckSummary.Top = GrAxleLineLR(NewAxleCounter).Top + GrAxleLineLR(NewAxleCounter).Height
            LastInvisibleTop = btnShowTruckSummary.Top

            Dim iDeltaHeight As Integer = LastInvisibleTop - LastVisibleTop
            VScrollBarAxlesAll.SmallChange = GrAxleLineLR(7).Height
            VScrollBarAxlesAll.LargeChange = 5 * VScrollBarAxlesAll.SmallChange
            ' In WinForms, a scroll bar's reachable Value stops at Maximum minus LargeChange plus
            ' 1. Adding LargeChange lets the bar travel about iDeltaHeight. For example, a row
            ' height of 30 gives a LargeChange of 150, and a delta of 200 gives a Maximum of 350.
            VScrollBarAxlesAll.Maximum = VScrollBarAxlesAll.LargeChange + iDeltaHeight
            VScrollBarAxlesAll.Value = 0

        End If

    End Sub

    ''' <summary>
    ''' Moves every control in ScrollColl by ShiftTop. A control whose name does not contain "btn"
    ''' is hidden while its top is above the base line, so rows that scroll up under the header
    ''' disappear. Buttons keep their visibility whatever their position; the match on "btn" is
    ''' case-sensitive.
    ''' </summary>
    Public Sub Do_ShiftTop(ByVal ShiftTop As Integer)
      

        Try
            For Each cVis As Control In ScrollColl
                cVis.Top = cVis.Top + ShiftTop

                If cVis.Name.IndexOf("btn") < 0 Then
                    If cVis.Top < GrAxlesLineBase.Top Then
                        cVis.Visible = False
                    Else
                        cVis.Visible = True

                    End If
                End If
            Next

        Catch ex As Exception
            Call Print_Log_A2D_Wgt("Do_ShiftTop () ex " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shifts everything by the distance that brings row 1 back to StartFirstTop, which restores
    ''' the rows to their starting positions.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowLastAxle.Click
        Dim CurrShift As Integer = StartFirstTop - GrAxleLineLR(1).Top

        Call Do_ShiftTop(CurrShift)

    End Sub

    Private Sub VScrollBarAxlesAll_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBarAxlesAll.Scroll

        ' On the first scroll event only, the rows are first reset to their starting positions.
        ' Later events rely on the tracked values alone.
        If VScrollBarAxlesAllCounter = 0 Then
            Call Do_ShiftTop((StartFirstTop - GrAxleLineLR(1).Top))
        End If
        VScrollBarAxlesAllCounter = VScrollBarAxlesAllCounter + 1

        Call VScrollBarAxlesAll__Scroll()

    End Sub

    ''' <summary>
    ''' Converts the change in the bar's Value into a pixel shift in the opposite direction. For
    ''' example, a value going from 0 to 30 gives a ShiftTop of -30, so the rows move up by 30.
    ''' </summary>
    Public Sub VScrollBarAxlesAll__Scroll()
        Dim ShiftTop As Integer

        PrevScrollvalue = LastScrollvalue
        LastScrollvalue = VScrollBarAxlesAll.Value
        ShiftTop = PrevScrollvalue - LastScrollvalue
        Call Do_ShiftTop(ShiftTop)

    End Sub

    ''' <summary>
    ''' Moves one SmallChange further down the list without reading the bar's Value. The tracked
    ''' value grows by SmallChange and the rows move up by that amount.
    ''' </summary>
    Public Sub VScrollBarAxlesAll___Scroll()
        Dim ShiftTop As Integer

        PrevScrollvalue = LastScrollvalue
        LastScrollvalue = PrevScrollvalue + VScrollBarAxlesAll.SmallChange
        ShiftTop = PrevScrollvalue - LastScrollvalue
        Call Do_ShiftTop(ShiftTop)

    End Sub

    ''' <summary>
    ''' Shown only while the status is idle. It counts, per channel, how often the weight is over
    ''' the threshold. A reading over the threshold adds 1, and a reading not over it takes 1 away,
    ''' but never below 0. The hint stays on until both counts have drained back to 0, so it fades
    ''' out over as many calls as it was over.
    ''' </summary>
    Public Sub Do_Msg_if_UserForgotToClickStart(ByVal fWgt1 As Single, ByVal fWgt2 As Single)

        If LbLStatus.Text = csIDLE Then
            LbLErrorMessage.Text = ""
            LbLErrorMessage.Visible = True

            If fWimThresholdForCh(1) < fWgt1 Then
                iFlagWgt1_is_Great_Threshold1 = iFlagWgt1_is_Great_Threshold1 + 1
            Else
                If iFlagWgt1_is_Great_Threshold1 > 0 Then
                    iFlagWgt1_is_Great_Threshold1 = iFlagWgt1_is_Great_Threshold1 - 1
                End If
            End If

            If fWimThresholdForCh(2) < fWgt2 Then
                iFlagWgt2_is_Great_Threshold2 = iFlagWgt2_is_Great_Threshold2 + 1
            Else
                If iFlagWgt2_is_Great_Threshold2 > 0 Then
                    iFlagWgt2_is_Great_Threshold2 = iFlagWgt2_is_Great_Threshold2 - 1
                End If
            End If

            If iFlagWgt1_is_Great_Threshold1 + iFlagWgt2_is_Great_Threshold2 > 0 Then
                LbLErrorMessage.Text = "First click 'START'..."
                LbLErrorMessage.Visible = True

                ' Adding 3 to an odd Left makes it even, and taking 3 from an even Left makes it
                ' odd, so the label shakes on every call. For example, Left 101 becomes 104 in
                ' red, and on the next call 101 in black.
                If LbLErrorMessage.Left Mod 2 = 1 Then
                    LbLErrorMessage.Left += 3
                    LbLErrorMessage.ForeColor = Color.Red
                Else
                    LbLErrorMessage.Left -= 3
                    LbLErrorMessage.ForeColor = Color.Black
                End If
            Else
                LbLErrorMessage.ForeColor = Color.Black
                LbLErrorMessage.Text = ""

            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the summary form and puts focus on its save button, so the operator can save right
    ''' away. Any exception is logged instead of raised.
    ''' </summary>
    Public Sub CreateFrm_TruckSummary()

        Try
            Frm_TruckSummary.Show()
            Frm_TruckSummary.BringToFront()
            Frm_TruckSummary.btnSaveData.Focus()

        Catch ex As Exception
            Call Print_Log_A2D_Wgt("CreateFrm_TruckSummary() ex " & ex.Message)
        End Try

    End Sub

    Private Sub btnShowTruckSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowTruckSummary.Click

        ' A form that is already visible is restored from minimized rather than shown again.
        If Not Frm_TruckSummary.Visible Then
            Frm_TruckSummary.Show()
            Frm_TruckSummary.BringToFront()
        Else
            Frm_TruckSummary.WindowState = FormWindowState.Normal
            Frm_TruckSummary.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Opens a "Truck Report" window in the first free slot of openPrintReports (its Tag) with the
    ''' car's result: the summary, then one line per axle row and the total row with the axle's
    ''' left and right weight / %, total, speed and error code.
    ''' </summary>
    Public Sub Open_Print_Report()
        ' FindIndex returns -1 when no slot is Nothing or empty, and the later write to
        ' openPrintReports(-1) then throws.
        Dim iSlot As Integer = Array.FindIndex(openPrintReports, AddressOf String.IsNullOrEmpty)
        Dim frmReport As New FrmPrintReport
        Dim sReport As String = Frm_TruckSummary.LbLTrSumName.Text & vbCrLf & vbCrLf
        Dim iAxle As Integer
        With Frm_TruckSummary
            sReport &= .LbLCapID.Text & " " & .LbLTrSumID.Text & vbCrLf & .LbLCapDate.Text & " " & .LbLTrSumDate.Text & vbCrLf
            sReport &= .LbLCapWeight.Text & " " & .LbLTrSumWeight.Text.Trim & " " & Cbx_Unit.Text & vbCrLf & .LbLCapLeft.Text & " " & .LbLTrSumLeft.Text.Trim & vbCrLf
            sReport &= .LbLCapRight.Text & " " & .LbLTrSumRight.Text.Trim & vbCrLf & .LbLCapSpeed.Text & " " & .LbLTrSumSpeed.Text.Trim & sSpeed_Unit_xxxh & vbCrLf & vbCrLf
        End With
        ' The header pads each column name to a fixed width. The rows below join the label and
        ' array texts as they stand, so their alignment depends on those texts already having
        ' fixed-width formatting.
        sReport &= "Axle" & ("Left " & Cbx_Unit.Text & " / %").PadLeft(16) & ("Right " & Cbx_Unit.Text & " / %").PadLeft(16) & "Total".PadLeft(10) & "Speed".PadLeft(7) & " Err" & vbCrLf
        ' Runs to NewAxleCounter inclusive, so the Total row is also printed.
        For iAxle = 1 To NewAxleCounter
            sReport &= LbLAxleSerNumLR(iAxle).Text & LbLAxleLeft2(iAxle).Text & LbLAxleRight(iAxle).Text & fAxleWeightLplusR(iAxle) & fAxleSpeedLAverR(iAxle) & LbLAxleErrorLR(iAxle).Text & vbCrLf
        Next
        ' The slot takes the truck ID, and the report form's Tag holds the slot index, linking the
        ' report window to its slot.
        openPrintReports(iSlot) = txtTruckID.Text
        frmReport.Tag = iSlot
        frmReport.txtResults.Text = sReport
        frmReport.Show()
    End Sub

    ''' <summary>
    ''' Returns an empty string when there are no axle rows or when the ID is usable. Otherwise it
    ''' returns the message for a default or empty ID, highlights the ID box, shows a message box
    ''' and puts focus on the box. Callers test the result for "" rather than for a Boolean.
    ''' </summary>
    Public Function IsTruckIdValid(ByVal truckID As String) As String
        Dim sTmp As String = ""

        If NewAxleCounter <= 0 Then
            Return sTmp
        End If

        If truckID = csTruckIdDefault Then
            sTmp = "Please specify the Car ID, then re-click 'STOP'."
        ElseIf truckID.Length < 1 Then
            sTmp = "Please specify the Car ID, then re-click 'STOP'."
        End If

        If Not sTmp = "" Then
            txtTruckID.Enabled = True
            txtTruckID.ForeColor = Color.Red ' ForeColor -> Black
            txtTruckID.BackColor = Color.Yellow

            Dim Msg As String = "Missing Car ID." & vbCrLf & vbCrLf
            Msg = Msg & sTmp
            MessageBox.Show(Msg, "Attention!!!", MessageBoxButtons.OK, MessageBoxIcon.Error)

            txtTruckID.Focus()
        End If
        Return sTmp

    End Function

End Class
