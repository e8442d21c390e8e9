' Runs the calibration form's periodic work and checks the auto-zero limits. Each timer tick makes
' one pass of Do_A1mainLoop. The pass first serves pending requests signalled through shared
' flags: the board greeting, saving the calibration, the serial number, library calibration and
' the two-tick shutdown. It then reads the A2D value with Read_A2D and the weight by sending "?"
' over m_CommPort, and updates the displays, the stability figure and the weighing-step controls
' chosen by CurStep. Read failures jump to the Next_Channel label, where leftover port input is
' drained and logged. GetZeroMiniMaxStatus2 compares the limits stored by
' Read_Auto_ZeroMinMax_Parameters against 60% of the maximum load.
Option Strict Off
Option Explicit On

Imports System
Imports System.Threading
Imports System.ComponentModel


Partial Public Class frm_LCIC_4CH_CALIB

    Inherits System.Windows.Forms.Form

#Region "     Autozero Min/Max check     "
    '==========================================
    '===  This part of the code is used    ====
    '=== to check AutoZero Min/Max values ====
    '=== before change of these values.    ====
    '==========================================

    Public Enum MAP_Zero
        ''' <summary>
        ''' NotDefined is never returned by GetZeroMiniMaxStatus2; the other three values are its
        ''' possible results.
        ''' </summary>
        NotDefined = 0
        Valid = 1
        RedefineMxApCp = 2
        DefaultValue = 3
    End Enum

    ''' <summary>
    ''' Compares the stored auto-zero limits with a band of ±60% of txtMaximumLoad. For example, a
    ''' maximum load of 1000 gives rMAP = 600, so an upper limit of 700 or a lower limit of -650
    ''' opens the dialog. OK returns DefaultValue and Cancel returns RedefineMxApCp; within the band
    ''' the result is Valid with no prompt. The limits come from the fields that
    ''' Read_Auto_ZeroMinMax_Parameters fills, so they are only as current as its last call. A
    ''' non-numeric maximum load makes the CType conversion throw.
    ''' </summary>
    Public Function GetZeroMiniMaxStatus2() As MAP_Zero
        Dim message As String
        Dim Temp_DR As System.Windows.Forms.DialogResult
        Dim rMAP As Single

        rMAP = 0.6 * CType(txtMaximumLoad.Text, Single)
        If fWIM_AUTOZERO_WGT_UP > rMAP Or fWIM_AUTOZERO_WGT_LO < -rMAP Then

            message = Messages.MAP_AZ_param1 & vbCrLf
            message = message & Messages.MAP_AZ_param2 & vbCrLf
            message = message & Messages.MAP_AZ_param3 & vbCrLf
            message = message & Messages.MAP_AZ_param4 & vbCrLf
            message = message & Messages.MAP_AZ_param5 & vbCrLf
            message = message & Messages.MAP_AZ_param6 & vbCrLf
            message = message & vbCrLf
            message = message & Messages.MAP_AZ_param7 & vbCrLf
            message = message & Messages.MAP_AZ_param8 & vbCrLf

            ' Button2 (Cancel) is the default, so pressing Enter chooses RedefineMxApCp rather
            ' than DefaultValue.
            Temp_DR = MessageBox.Show(message, CommonMessages.cAttention, MessageBoxButtons.OKCancel, _
                                                                    MessageBoxIcon.Question, _
                                                                    MessageBoxDefaultButton.Button2)
            If Temp_DR = DialogResult.OK Then
                GetZeroMiniMaxStatus2 = MAP_Zero.DefaultValue
            Else
                GetZeroMiniMaxStatus2 = MAP_Zero.RedefineMxApCp
            End If

        Else
            GetZeroMiniMaxStatus2 = MAP_Zero.Valid
        End If
    End Function
#End Region

    ''' <summary>
    ''' Scratch text box that Read_Auto_ZeroMinMax_Parameters uses as the target of each read before
    ''' converting the text to Single.
    ''' </summary>
    Public WithEvents txtWork As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The timer is stopped while the pass runs because Do_A1mainLoop calls Application.DoEvents
    ''' and waits on the port; with the timer left running, a new Tick could start a nested pass in
    ''' the middle of the current one.
    ''' </summary>
    Private Sub TimerMainLoop_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMainLoop.Tick
        TimerMainLoop.Enabled = False
        Do_A1mainLoop()
        TimerMainLoop.Enabled = True
    End Sub
    Public Sub Do_A1mainLoop()
        Const iNBad As Integer = -2
        Dim err As System.Exception
        Dim iKK_read0 As Integer
        Dim iCR_W As Integer
        Dim iErrCount_W As Integer
        Dim iETransitiveF_W As Integer
        Dim iE_W As Integer
        Dim iPnt_W As Integer

        Dim ReadText As String
        Dim FLAG01 As Integer
        Dim sA2D_GOOD As String
        Dim ssA2D_GOOD As String

        Dim iWeightLen As Integer
        Dim sFiller As String
        Dim iReadCountCalib As Integer
        Dim Hello_answer As String
        Dim Tmp_Str_For_One_Parameters As String

        FLAG01 = 0
        ' iCalibCounter counts passes; later steps use it to recompute stability on every tenth
        ' pass and to tag log lines.
        iCalibCounter = iCalibCounter + 1
        FLAG01 = 10

        If iFlag_Channel_Changed > 0 Then SelectChannel()
        If ChkFast_digital_calibration.Visible Then
            If ChkFast_digital_calibration.Checked Then btnNext.Enabled = (Are_data_changed_For_New_Calib() > 0)
        End If

        FLAG01 = ciFlag_StartZeroNLSAStatus

        If FlagOpenNonLinearScaleAdjustment = True Then
            frm_NonLinearScaleAdjustment.LbLStability.Text = LbLStability.Text
            frm_NonLinearScaleAdjustment.LbLStabilityComments.Text = LbLStabilityComments.Text
        End If


        FLAG01 = 12
        ' The board is expected to echo "/" followed by a carriage return; any other reply stops
        ' via DoStop. The request flag is cleared either way, so the check runs once per request.
        If Flag_Apllication_Send_to_board_Hello = True Then
            Do_High_Speed_LCIC_WIM_Command("/", Hello_answer)
            If Hello_answer.IndexOf("/" + vbCr) < 0 Then
                DoStop()
            End If

            lblErrMessage.Text = ""
            lblErrMessage.Visible = False
            Flag_Apllication_Send_to_board_Hello = False
        End If
        FLAG01 = 13
        Password_Timeout_Test()
        Get_Right_To_Save()

        FLAG01 = 14
        If Flag_Try_To_save_Calib = True Then
            ' The save result is compared with ciFlag_StartZeroNLSAStatus; only on that value does
            ' the application end. The flag is cleared in both cases, so a failed save is not
            ' retried automatically.
            iReadCountCalib = Try_Save_To_Bord(1, btnNext, ProgressBar1)
            If iReadCountCalib = ciFlag_StartZeroNLSAStatus Then
                Flag_Try_To_save_Calib = False
                Do_End_Application()

            Else
            End If
            Flag_Try_To_save_Calib = False
        End If

        FLAG01 = 15
        If Flag_Try_To_save_Calib_From_Library = True Then
            ' The library form's buttons and sort group are disabled for the whole library
            ' calibration and re-enabled afterwards, so the user cannot delete or save again while
            ' it runs.
            Lib_Calib_Form.btnDelete.Enabled = False
            Lib_Calib_Form.btnSaveToBoard.Enabled = False
            Lib_Calib_Form.GrSort.Enabled = False
            Get_Right_To_Save()
            Lib_Calib_Form.Do_Calibration_From_library()
            Flag_Try_To_save_Calib_From_Library = False
            Master_M_Form.btnBack.Enabled = True
            Lib_Calib_Form.ProgressBar1.Visible = False
            Lib_Calib_Form.btnDelete.Enabled = True
            Lib_Calib_Form.btnSaveToBoard.Enabled = True
            Lib_Calib_Form.GrSort.Enabled = True
        End If


        ' While suspended, the pass waits 100 ms and skips every reading, going straight to
        ' Next_Channel.
        If Do_Suspend_Resune() Then
            Delay(100)
            GoTo Next_Channel
        End If

        ReadWeightOfAllChanals()
        Do_Timing(CInt(iCalibCounter))

        FLAG01 = 17
        PrevTime_ms = CurTime_ms
        CurTime_ms = GetTickCount
        ' Shutdown is split over two passes: the first calls End_Application and moves the state
        ' to 22, the next calls Do_End_Application and resets it to 0.
        If (iFlag_End_Appl_With_Output7_OFF = ciFlag_StartZeroNLSAStatus) Then
            End_Application()
            iFlag_End_Appl_With_Output7_OFF = 22
        Else
            If (iFlag_End_Appl_With_Output7_OFF = 22) Then
                Do_End_Application()
                iFlag_End_Appl_With_Output7_OFF = 0
            End If
        End If


        ' At step 2, or while a calibration save is running, no readings are taken in this pass.
        If CurStep = 2 Then GoTo Next_Channel
        If Save_Calibration_Flag Then GoTo Next_Channel

        Dim s As String

        s = ReadCurrentChannel2(CInt(iCalibCounter))
        If s <> "" Then
        End If



        ' Serial-number sequence: the board is opened, parameter R965 is read into LBLWork, the
        ' number is saved, and the board is closed. The delays space the port commands. The group
        ' box stays blue until the sequence ends.
        If Save_SerialNumber_Flag Then
            GrCurrentReading.BackColor = Color.Blue
            FLag_TMP_Save_Board = True
            Get_Right_To_Save()
            Update_PW_Timeout()
            OpenSerial_number()
            Delay(100)
            Read_LCIC_WIM2("R965" + vbCr, _
                           LBLWork, _
                           "0", _
                           Tmp_Str_For_One_Parameters, 1)
            txtSerialNumber.BackColor = Color.Yellow
            Save_SerialNumber()
            Delay(150)
            CloseSerial_number()
            LbLSerialNumberD.Text = txtSerialNumber.Text
            Update_CalibrationNnumber()

            Save_SerialNumber_Flag = False
            FLag_TMP_Save_Board = True
            btnSerialNumber.Enabled = True
            GrCurrentReading.BackColor = System.Drawing.SystemColors.Control
        End If

        sA2D_GOOD = ""
        ReadText = ""
        Try
            If New_address_Flag = True Then
                New_address_Flag = False
                GoTo Next_Channel
            End If

            'Main A2d reading?
            FLAG01 = 20
            ' A return of 0 from Read_A2D skips the filtering and stability updates and goes
            ' straight to the weight read.
            iA2D_GOOD = Read_A2D()
            If iA2D_GOOD = 0 Then
                GoTo Skip_A2D_reading
            End If
        Catch X2 As Exception
            FLAG01 = 30
            ' Only this exact exception text makes the loop close and reopen the port at 115200
            ' baud, 8 data bits, no parity, 1 stop bit and a 4096 buffer. Any other exception is
            ' reported through CommunicationTest and logged.
            If X2.Message = "Please initialize and open port before using this method" Then
                m_CommPort.Close()
                A2D_WGT_Flag = True
                m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            Else
                CommunicationTest(X2)
                Print_Exceptions("do_A2D_WGT -2", "")
            End If
            iKK_read0 = 20
            Exit Try
        End Try

        FLAG01 = 40
        ReadText = CStr(iA2D_GOOD)

        If IsNumeric2(ReadText) Then
            FLAG01 = 41
            ' Running sum over a ring buffer: the new sample is added and the sample at
            ' oldest_index is subtracted, so the sum is updated without re-adding the buffer. Both
            ' indices wrap from 10 back to 0, which gives 11 slots.
            samples(youngest_index) = CInt(ReadText)
            adc_filtered = adc_filtered_previous + samples(youngest_index) - samples(oldest_index)
            'Change to filtered life ADC value
            iA2D_Counter = iA2D_Counter + 1
            youngest_index = youngest_index + 1
            oldest_index = oldest_index + 1

            FLAG01 = cA_WIM_THRESHOLD_N

            If youngest_index > 10 Then youngest_index = 0
            If oldest_index > 10 Then oldest_index = 0

            adc_filtered_previous = adc_filtered
        End If


        FLAG01 = 43
        Dim DispA2d_Temp As Integer
        DispA2d_Temp = -8888888


        ' After every ten accepted samples the displayed A2D value becomes the running sum divided
        ' by 10, and the counter restarts.
        If iA2D_Counter >= 10 Then
            DispA2d_Temp = adc_filtered / 10
            Set_DLED_A2D_Text(CStr(DispA2d_Temp))
            iA2D_Counter = 0
        Else

        End If

        FLAG01 = A2D_Stability_buffer

        ' On every tenth pass the stability is recomputed from the Max_A2D/Min_A2D spread. For
        ' example, a spread of 16777 gives 1 - 16777/16777216 ≈ 0.999, and 0.999^30 ≈ 0.9704,
        ' which shows as about 97.04%. On the other passes the raw value is displayed and passed
        ' to Get_StAbility.
        If (iCalibCounter Mod 10) = 0 Then

            Stability = 1 - CType(Max_A2D - Min_A2D, Double) / 16777216.0
            Stability = 100.0 * Stability ^ 30
            Stability_Flag = False
        Else
            FLAG01 = 45
            sA2D_GOOD = CStr(iA2D_GOOD)
            If iA2D_GOOD <> 0 Then
                Set_DLED_A2D_Text(sA2D_GOOD)
                Get_StAbility(iA2D_GOOD)
            Else
                GoTo Skip_A2D_reading
            End If
            FLAG01 = 46

        End If

Skip_A2D_reading:
        FLAG01 = 50
        ' All weight-parse positions start at -2, so log lines can tell an unset position from
        ' IndexOf's -1.
        iETransitiveF_W = iNBad
        iCR_W = iNBad
        iErrCount_W = 0
        iE_W = iNBad
        iPnt_W = iNBad
        iE_W = iNBad
        ssA2D_GOOD = ""
        ssA2D_GOOD = ""

        Try
            If New_address_Flag = True Then
                New_address_Flag = False
                GoTo Next_Channel
            End If
            FLAG01 = 60
            m_CommPort.ClearInputBuffer()
            iErrCount_W = 0
            ssA2D_GOOD = ""

            ' A "?" request is sent and the reply is collected in chunks with a 30 ms read
            ' timeout. The reply is complete only when it holds a ".", an "e" and a carriage
            ' return. All three checks share one counter, so five misses in total log the text,
            ' set Flag_ReadError and abandon the pass. A read that returns no bytes ends the loop
            ' with whatever has been collected.
            m_CommPort.WriteCOM("?")
            Delay(30)

            Try
                Do
                    iETransitiveF_W = m_CommPort.ReadCOM(30)
                    If iETransitiveF_W <= 0 Then Exit Do

                    Dim TEMP_STR As String
                    TEMP_STR = m_CommPort.InputStreamString
                    ssA2D_GOOD += TEMP_STR.Substring(0, iETransitiveF_W)
                    iPnt_W = ssA2D_GOOD.IndexOf(".")
                    If (iPnt_W = -1) Then
                        iErrCount_W += 1
                        If (iErrCount_W < 5) Then
                            Delay(10)
                            Print_Log_A2D_Wgt("#" & CStr(iCalibCounter) & " ErrW_PT " & ssA2D_GOOD + vbLf & vbCr + " iPnt_W1  " & CStr(iPnt_W))
                        Else
                            Print_Log_A2D_Wgt("#" & CStr(iCalibCounter) & " PErrW_PT " & ssA2D_GOOD + vbLf & vbCr + "  iPnt_W2 " & CStr(iPnt_W))
                            Flag_ReadError = True
                            GoTo Next_Channel
                        End If
                    Else
                        iE_W = ssA2D_GOOD.IndexOf("e")
                        If iE_W >= 0 Then
                            iCR_W = ssA2D_GOOD.IndexOf(vbCr)
                            If iCR_W >= 0 Then
                                If (DecSym <> ".") Then
                                    ' The board sends "." as the decimal point. It is swapped for
                                    ' DecSym so that Convert.ToSingle, which parses with the
                                    ' current culture, reads the number correctly.
                                    ssA2D_GOOD = ssA2D_GOOD.Replace(".", DecSym)
                                End If
                                Exit Do
                            Else
                                iErrCount_W += 1
                                If iErrCount_W < 5 Then
                                    Delay(10)
                                Else
                                    Print_Log_A2D_Wgt("#" & CStr(iCalibCounter) & " PErrW11 " & ssA2D_GOOD + vbLf & vbCr + " iCR_W " & CStr(iCR_W))
                                    Flag_ReadError = True
                                    GoTo Next_Channel
                                End If
                            End If
                        Else
                            iErrCount_W += 1
                            If iErrCount_W < 5 Then
                                Delay(10)
                            Else
                                Print_Log_A2D_Wgt("#" & CStr(iCalibCounter) & " PErrW22 " & ssA2D_GOOD + vbLf & vbCr + " iE_W " & CStr(iE_W))
                                Flag_ReadError = True
                                GoTo Next_Channel
                            End If
                        End If

                    End If

                Loop
            Catch err
                CommunicationTest(err)
            End Try

            FLAG01 = 70
            If IsNumeric2(ssA2D_GOOD) Then
                ' Numeric text without a "." is logged and not displayed.
                If ssA2D_GOOD.IndexOf(".") = -1 Then
                    Print_Log_A2D_Wgt("#" & CStr(iCalibCounter) & " ErrWWW<<....>> " & ssA2D_GOOD & vbLf & vbCr)
                    GoTo Next_Channel
                End If

                Dim fInSingleFormat As Single = System.Convert.ToSingle(ssA2D_GOOD)
                Dim sTempWTInResolutionFormat As String = Get_WeightInReosolutionFormat(fInSingleFormat, CByte(NewResolution_Index))
                iWeightLen = sTempWTInResolutionFormat.Length
                ' The weight is left-padded to eight characters. For example, "12.5" gets four
                ' spaces; a text of eight or more characters is shown as is.
                If iWeightLen <= 7 Then
                    sFiller = New String(" "c, 8 - iWeightLen)
                Else
                    sFiller = ""
                End If

                DLED_Weight.Text = sFiller + sTempWTInResolutionFormat

                Application.DoEvents()
                ' The first weight shown after calibration is written once to the protocol, and
                ' AfterCalibration_flag_protocoll stops it from being repeated.
                If AfterCalibration_flag = True Then
                    If AfterCalibration_flag_protocoll = False Then
                        Protocoll_String = LbLWeight_C.Text + " controller. = " + DLED_Weight.Text + vbCrLf
                        Do_current_protocoll(Protocoll_String)
                        AfterCalibration_flag_protocoll = True
                    End If
                End If
            Else

            End If
            FLAG01 = 80
        Catch er As Exception
            iKK_read0 = 10
            CommunicationTest(er)
        End Try
        If iA2D_GOOD <> 0 Then
            FLAG01 = 90
            ' The steps below use the A2D value only when the last Read_A2D returned a non-zero
            ' value.
            Do_New_zero(iA2D_GOOD)

            If FlagOpenNonLinearScaleAdjustment = True Then
                If Flag_AverA2D Then
                    Dim iPointIndex As Integer
                    Dim Aver As Integer
                    iPointIndex = frm_NonLinearScaleAdjustment.WgtPointIndex

                    ' Do_AverA2D is given each new value. When it reports an average, that average
                    ' is stored for the current point of the non-linear adjustment form, its gain
                    ' is updated, and averaging stops until Flag_AverA2D is set again.
                    If Do_AverA2D(1000, iA2D_GOOD, Aver) Then
                        frm_NonLinearScaleAdjustment.LbLA2Dpoints(iPointIndex).Text = CStr(Aver)
                        frm_NonLinearScaleAdjustment.LbLA2Dpoints(iPointIndex).BackColor = Color.Yellow
                        Application.DoEvents()
                        frm_NonLinearScaleAdjustment.Do_WgtPointsGain(iPointIndex)

                        Flag_AverA2D = False
                    End If

                End If

                If Flag_SaveToBoard_NLCParameters Then
                    Call SaveToBoard_NonLinearScaleParameters()
                    Flag_SaveToBoard_NLCParameters = False
                    frm_NonLinearScaleAdjustment.Flag_No_MsgBoxDuringSave2Board = False
                End If


            End If

            FLAG01 = 100
            Overflow_test(iA2D_GOOD)

        End If

        If (CurStep = 4) Or (CurStep = 5) Then
            FLAG01 = 110
            If (iA2D_GOOD <> 0) Then
                sA2D_GOOD = CStr(iA2D_GOOD)
                ' At steps 4 and 5 each non-zero value is passed to Do_Sample_Weight along with
                ' Zero_A2D_Final.
                Do_Sample_Weight(CInt(sA2D_GOOD), Zero_A2D_Final)

            End If

            FLAG01 = 1101
            ' A weight counts as on the scale when the displayed A2D exceeds Zero_A2D_Final by
            ' more than 838860 and neither overflow flag is set.
            If CDbl(DLED_A2D.Text) - Zero_A2D_Final > 838860 Then
                FLAG01 = 1102

                If Overflow_Flag Then
                    FLAG01 = 1103
                    WGT_on_scale_Flag = False
                Else
                    FLAG01 = 1104
                    If (Overflow_Sample_Weight_Flag = False) Then
                        FLAG01 = 1105
                        WGT_on_scale_Flag = True
                    Else
                        FLAG01 = 1106
                        WGT_on_scale_Flag = False

                    End If
                End If

                FLAG01 = 1107
                If (CurStep = 4) Then
                    FLAG01 = 1108
                    If Not Weight_SkipTrue_NextFalse_Flag Then
                        LbLNext2.Visible = Not Overflow_Sample_Weight_Flag
                    Else
                        LbLNext2.Visible = False
                    End If

                Else
                    FLAG01 = 1109
                    LbLNext2.Visible = False
                End If


            Else
                FLAG01 = 11010
                WGT_on_scale_Flag = False
                LbLClickWeight.Visible = True

                If (CurStep = 4) Then
                    FLAG01 = 11011
                    If Not Weight_SkipTrue_NextFalse_Flag Then
                        LbLNext2.Visible = True
                    Else
                        FLAG01 = 11012
                        LbLNext2.Visible = False
                    End If

                Else
                    FLAG01 = 11013
                    LbLNext2.Visible = False
                End If

            End If


            FLAG01 = 120
            ' This block sets LbLNext2 on every path, overriding the earlier settings. In effect
            ' the label shows only at step 4 with no overflow flag set and no weight on the scale.
            If Overflow_Flag Then
                LbLNext2.Visible = False
            Else
                If Overflow_Sample_Weight_Flag Then
                    LbLNext2.Visible = False
                Else
                    If (CurStep = 4) Then
                        LbLNext2.Visible = Not WGT_on_scale_Flag
                    Else
                        LbLNext2.Visible = False
                    End If
                End If
            End If

            FLAG01 = 130
            If IsNumeric2(txtSpecifyWeight.Text) = True Then
                If Sample_Weight_A2D_Flag = False Then

                    If Overflow_Flag Then

                        btnReady.Enabled = False
                    Else

                    End If
                End If
            End If
        End If
        ' CLng throws if DLED_A2D holds text that is not a number.
        Cur_ind = Cur_ind + 1
        Cur_A2D = CLng(DLED_A2D.Text)

        FLAG01 = cA_NLC_MaxSlope
        ' At steps 1, 3 and 4 a negative stability is left off the label. btnZero first needs no
        ' overflow, and its final state then follows Flag_PARAM_LOCK_CORRECT_PW, which replaces
        ' the True set just before it.
        If CurStep = 1 Or CurStep = 3 Or CurStep = 4 Then 'Stability Calculating
            If Stability < 0 Then
            Else
                LbLStability.Text = CommonMessages.LbLStability_Text & Stability.ToString("0.000000") & "%"
            End If

            If Overflow_Flag Then
                btnZero.Enabled = False
            Else
                If Overflow_Zero_Flag Then
                    btnZero.Enabled = False
                Else
                    btnZero.Enabled = True
                    btnZero.Enabled = Flag_PARAM_LOCK_CORRECT_PW
                End If
                LbLWeight.Visible = False
            End If
        End If


        FLAG01 = 150
        Try
            ' The average A2D comes from txtA2D_Wgt_Aver when it is numeric, otherwise from the
            ' display. If Show_Example_Weight returns False, the weight is marked undefined. At
            ' step 5 the example is shown whatever the result.
            If Weight_defined_flag = True Then
                If IsNumeric(txtA2D_Wgt_Aver.Text) = True Then
                    A2D_WGT_AVER = CInt(txtA2D_Wgt_Aver.Text)
                Else
                    A2D_WGT_AVER = CInt(DLED_A2D.Text)
                End If

                If Show_Example_Weight(CDbl(Gain_Final)) Then
                Else
                    Weight_defined_flag = False
                End If
            Else
                If CurStep = 5 Then
                    Show_Example_Weight(CDbl(Gain_Final))
                End If
            End If
        Catch err2 As Exception

            CommunicationTest(err2)
        End Try
' Every early exit in the pass lands here. After a read error, any bytes still waiting within 100
' ms are read and logged, so they do not end up at the start of the next reply.
Next_Channel:
        Application.DoEvents()
        If (Flag_ReadError) Then
            Dim sTmpStr As String
            Dim iTmpI As Integer
            sTmpStr = CStr(iKK_read0)
            Try
                iTmpI = m_CommPort.ReadCOM(100)
                If iTmpI > 0 Then
                    sTmpStr = m_CommPort.InputStreamString

                    Print_Log_A2D_Wgt("#" & CStr(iCalibCounter) & " ErrsTmp " & sTmpStr + vbLf & vbCr + " iKM " & CStr(iTmpI))
                End If
            Catch Temp_Ex As Exception
                CommunicationTest(Temp_Ex)
            End Try


        End If

    End Sub
    Public Sub Set_DLED_A2D_Text(ByVal sA2D As String)

        DLED_A2D.Text = sA2D
        ' A breakpoint fires when the display is given "-8888888", the value Do_A1mainLoop puts in
        ' DispA2d_Temp before any average is computed.
        If sA2D = "-8888888" Then
            Debugger.Break()
        End If
    End Sub

    Public Structure LCIC_WIM_PARAM
        Public Address As Integer
        Public MinValue As Single
        Public MaxValue As Single
        Public DefaultValue As Single
        Public R_Command As String
        Public W_Command As String

        ''' <summary>
        ''' Sets only the address and the three limits; R_Command and W_Command stay Nothing until
        ''' they are assigned separately.
        ''' </summary>
        Public Sub New(ByVal Address_p As Integer, ByVal MinValue_p As Single, ByVal MaxValue_p As Single, ByVal DefaultValue_p As Single)
            Address = Address_p
            MinValue = MinValue_p
            MaxValue = MaxValue_p
            DefaultValue = DefaultValue_p
        End Sub
    End Structure


    ''' <summary>
    ''' Reads the upper and lower auto-zero limits and the threshold, one after another, through
    ''' txtWork, and stores them as Single. GetZeroMiniMaxStatus2 checks the two auto-zero fields
    ''' filled here. A non-numeric reply makes CSng throw.
    ''' </summary>
    Public Sub Read_Auto_ZeroMinMax_Parameters()
        Dim WIM_Param As String
        Dim Tmp_Str_For_One_Parameters As String


        Read_LCIC_WIM(getRAddr(cA_WIM_AUTOZERO_WGT_UP_N), txtWork, sResolution_Format, Tmp_Str_For_One_Parameters, "-10")
        fWIM_AUTOZERO_WGT_UP = CSng(txtWork.Text)
        Read_LCIC_WIM(getRAddr(cA_WIM_AUTOZERO_WGT_LO_N), txtWork, sResolution_Format, Tmp_Str_For_One_Parameters, "-10")
        fWIM_AUTOZERO_WGT_LO = CSng(txtWork.Text)
        Read_LCIC_WIM(getRAddr(cA_WIM_THRESHOLD_N), txtWork, sResolution_Format, Tmp_Str_For_One_Parameters, "-10")
        fWIM_THRESHOL = CSng(txtWork.Text)

    End Sub
#Region "  NON LINEAR DIGITAL CALIBRATION  "
#End Region

End Class
