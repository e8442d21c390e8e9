' Writes the parameters edited on this form to a load-cell board over RS485 and manages the form's
' editing state around that save. SaveToBoard_Parameters runs the common steps first (address,
' recovery timeout, filters, auto-zero). It then runs the step for the card type in
' gsSelsCard_version, and finally either resets one board or advances a run over several
' addresses. Write_LCIC_WIM sends a command address and its value as two exchanges, shows the
' board's answer in a control and steps ProgressBar1. txt_Test checks an entry against a range and
' locks the other inputs through Do_txt_enabled while it is wrong, and Timer1_Tick and the mouse
' handlers blink and clear the status messages and keep the password timeout fresh.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Single_Or_All is 0 for a save to the one board shown and nonzero during a run over several
    ''' RS485 addresses; it is passed to the shared steps and decides which reset ends the save.
    ''' </summary>
    Private Sub SaveToBoard_Parameters(ByVal Single_Or_All As Integer)
        SaveToBoard_RS485_Address()
        SaveToBoard_Timeout_Start_GetResultIm(Single_Or_All)
        SaveToBoard_Filters(Single_Or_All)
        SaveToBoard_AutoZero_Parameters(Single_Or_All)

        gsSelsCard_version = gsSelsCard_version

        ' Only the card type's own parameters are written here; versions 4 and 5 add nothing at
        ' this step, and a version string matching no case saves no card-specific values.
        Select Case gsSelsCard_version

            Case gc1FILL_Card_version1
                SaveToBoard_FILL_Parameters(0)
                ' Its read-back enabled the boxes again; as at the click, they stay disabled until the
                ' save with its board reset is over, so no edit (here or in Advanced) is made during it.
                Do_txt_enabled(False)

                ' The Output 4 window, when open, is tinted yellow while its values are saved and
                ' then given the main form's background color.
                If frm_Output4 IsNot Nothing Then
                    frm_Output4.BackColor = Color.Yellow
                    Save2Board_FILL_OUTPUT4_Parameters()
                    frm_Output4.BackColor = BackColor
                End If

            Case gc2COW_Card_version2
                SaveToBoard_COW_Parameters()

            Case gc3WIM_Card_version3
                SaveToBoard_WIM_Parameters()

            Case gc4CATCH_Card_version4

            Case gc5CHECK_Card_version5

            Case gc6CATCH_Card_version6
                SaveToBoard_CATCH_W_Parameters()

            Case gc7SORT_Card_version7
                SaveToBoard_SORT_W_ParametersNew(Single_Or_All)

            Case "9"
                Save_Default_FLW_Parameters()

        End Select

        ' A single save records the address just written as iFirstRS485Address and resets the
        ' board at the current baud rate.
        If Single_Or_All = 0 Then
            iFirstRS485Address = CInt(txtRS485address.Text)

            Do_Board_Reset(iBaudRateCur)
        Else
            ' In a multi-address run the counter counts saves; with iTotalNumber_of_RS485_Adresses
            ' = 3, saves 1 and 2 call Do_Total_Board_Reset, save 3 calls Do_Board_Reset, and a
            ' fourth would call DoStop.
            iRS485_AdressesCounter = iRS485_AdressesCounter + 1
            If iRS485_AdressesCounter <= iTotalNumber_of_RS485_Adresses Then
                If iRS485_AdressesCounter = iTotalNumber_of_RS485_Adresses Then
                    Do_Board_Reset(iBaudRateCur)
                Else

                    Do_Total_Board_Reset()
                End If
            Else
                DoStop()
            End If

        End If

        ' After the reset has been issued, the save button is left disabled and the input boxes
        ' are released for editing.
        Do_btnSaveToBord_Enabled(False)
        Do_txt_enabled(True)

    End Sub

    ''' <summary>
    ''' The address is written and read back only when PARAM_UseAllMachineCard is 0; the recovery
    ''' timeout is written in either case.
    ''' </summary>
    Private Sub SaveToBoard_RS485_Address()

        If PARAM_UseAllMachineCard = 0 Then
            '#RS485_Address
            If_Param_is_New_Then_Save_to_Board(txtRS485address, i_RS485_address, cW_RS485_address)

            Read_RS_485_address()

        End If

        '#ReCovery_Timeout
        If_Param_is_New_Then_Save_to_Board(txtRecoveryTimeout, CInt(i_RecoveryTimeout), cW_RecoveryTimeout)
        ' The read-after-save flag for the recovery timeout is set before ReadSPIRecovery_Timeout
        ' runs, so it is already in place during that read.
        bReadAfterSave_Flag(cA_RecoveryTimeout) = 1

        ReadSPIRecovery_Timeout()

    End Sub

    ''' <summary>
    ''' Passes each WIM value, with its stored copy and board address, to the save helpers, then
    ''' reads all WIM parameters back; ProgressBar1 runs from 0 to 30 and each Write_LCIC_WIM call
    ''' adds 10.
    ''' </summary>
    Private Sub SaveToBoard_WIM_Parameters()
        Do_btnSaveToBord_Enabled(False)

        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 30
        ProgressBar1.Visible = True
        ProgressBar1.Value = 0
        ProgressBar_max = ProgressBar1.Maximum
        ProgressBar1.Value = 10


        '#ModestartsByReSet
        Dim NewValue, CurValue As Integer
        Dim sResponse As String
        ' The checkbox becomes the digit 1 or 0, appended to the command address with a carriage
        ' return so Write_LCIC_WIM can split it into address and value.
        If ChkmodeStartsByReSet.CheckState = CheckState.Checked Then
            NewValue = 1
        Else
            NewValue = 0
        End If

        If NewValue <> CurValue Then
            Write_LCIC_WIM(cW_CowmodeStartsByReSet2 & NewValue.ToString("0") & vbCr, LBLWork, "0", sResponse)
            ' Waits cSR200 milliseconds after this write before the next command is sent.
            System.Threading.Thread.Sleep(cSR200)
        End If


        '#Threshold
        If_fParam_is_New_Then_Save_to_Board(txtThreshold, f_Threshold, getWAddr(42))

        '#ScaleWidth
        If_fParam_is_New_Then_Save_to_Board(txtScaleWidth, f_ScaleWidth, getWAddr(44))

        '#MaxSpeed
        If_fParam_is_New_Then_Save_to_Board(txtMaxSpeed, f_MaxSpeed, "W945" & vbCr)

        '#SpeedCorrectionFactor
        If_fParam_is_New_Then_Save_to_Board(txtSpeedCorrectionFactor, f_SpeedCorrectionFactor, getWAddr(315 + 1))

        ' If nothing has advanced the bar, the wait message is shown and the bar is set to 10;
        ' otherwise the bar is filled to its maximum before the remaining WIM values are saved and
        ' read back.
        If ProgressBar1.Value = 0 Then
            lblErrMessage.Text = CommonMessages.csRS485Please_Wait0
            lblErrMessage.Visible = True
            ProgressBar1.Value = 10
        Else
            ProgressBar1.Value = ProgressBar1.Maximum
        End If

        SavetoBoard_New_wim_param()

        Read_Wim_Parameters()

        ProgressBar1.Visible = False

        Do_btnSaveToBord_Enabled(False)
        ' The form itself is set enabled again at the end, whatever state it was in before the
        ' save.
        MyBase.Enabled = True
    End Sub

    Private Sub SaveDefualtWimParamTranscore()

    End Sub
    Private Sub Save_Defualt_Filters_Parameters()
        Dim sResponse As String

        Dim iWAddr As Integer
        iWAddr = 23
        ' The address is giCurChan * 1000 + 23, so channel 2 gives W2023, a carriage return, then
        ' 100 and CR LF.
        Dim W_Filter_command As String = "W" & CStr(giCurChan * 1000 + iWAddr) & vbCr & "100" & vbCrLf

        Write_LCIC_WIM4(W_Filter_command, LBLWork, "0", sResponse)

    End Sub

    ''' <summary>
    ''' Filter 1 and the three zero-timing values are written, then read back through
    ''' Read_Filters_Parameters2 before Save_StaticModeParams runs.
    ''' </summary>
    Private Sub SaveToBoard_Filters(ByVal Single_Or_All As Integer)
        Do_btnSaveToBord_Enabled(False)

        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 30
        ProgressBar1.Visible = True
        ProgressBar1.Value = 0

        Dim i_CilinderSensorIn_USE As Integer
        Dim iFilter1 As Integer
        Dim iFilter2 As Integer
        ' In a multi-address run the three stored label values are set aside and replaced by "0",
        ' so Filter 1 is compared against 0 rather than against the value read from the previous
        ' board.
        If Single_Or_All = 1 Then
            iFilter1 = CInt(LbLFilter1D_Text)
            iFilter2 = CInt(LbLFilter2D_Text)
            i_CilinderSensorIn_USE = CInt(lblDecimatorD_Text)

            LbLFilter1D_Text = "0"
            LbLFilter2D_Text = "0"
            lblDecimatorD_Text = "0"
        End If


        '#Filter_1
        If_Param_is_New_Then_Save_to_Board(txtFilter1, CInt(LbLFilter1D_Text), getWAddr(23))

        '#AverZeroTime_ms
        If_Param_is_New_Then_Save_to_Board(txtAverZeroTime_ms, CInt(GlobalConsts.fAverZeroTime_ms), "W303" & vbCr)

        '#Input3_ZT_sec
        If_Param_is_New_Then_Save_to_Board(txtInput3_ZT_sec, CInt(GlobalConsts.fInput3_ZT_ms), "W323" & vbCr)

        '#ResetInp4Time
        If_Param_is_New_Then_Save_to_Board(txtResetInp4Time, CInt(GlobalConsts.fResetInp4Time), "W304" & vbCr)

        If ProgressBar1.Value = 0 Then
            lblErrMessage.Text = CommonMessages.csRS485Please_Wait0
            lblErrMessage.Visible = True
            ProgressBar1.Value = 10
        Else
            ProgressBar1.Value = ProgressBar1.Maximum
        End If


        ProgressBar1.Visible = False

        ' Puts back the label values set aside at the start, so the stored copies are unchanged by
        ' the run.
        If Single_Or_All = 1 Then
            LbLFilter1D_Text = CStr(iFilter1)
            LbLFilter2D_Text = CStr(iFilter2)
            lblDecimatorD_Text = CStr(i_CilinderSensorIn_USE)
        End If

        lblErrMessage.Text = CommonMessages.csRS485Please_Wait0
        lblErrMessage.Visible = True

        Read_Filters_Parameters2()

        Save_StaticModeParams()

        Do_btnSaveToBord_Enabled(False)
        btnSaveToBoard.ForeColor = Color.LightGray

    End Sub

    ''' <summary>
    ''' Sends one parameter write in two exchanges: first the address part up to the first carriage
    ''' return, then the value after it. It shows the board's reply in txtControl, formatted with
    ''' sResponseFormat, and returns the combined reply in sResponse.
    ''' </summary>
    Sub Write_LCIC_WIM(ByVal W_command As String, ByVal txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String)

        Dim PosOK, LenSResp, LenW_Command As Integer
        Dim iBadAnswer As Integer = 0
        Dim w_CommandKey As String
        Dim w_CommandFull As String
        Dim iWAddrLenth, CRCode_position As Integer
        Dim W_Command_Parameterr_val As String
        ' For "W945" & vbCr & "12" the CR is at index 4, so w_CommandKey is "945", w_CommandFull
        ' is "W945" plus the CR, and the value part is "12".
        iWAddrLenth = W_command.IndexOf(vbCr)

        If iWAddrLenth >= 1 Then
            w_CommandKey = W_command.Substring(1, iWAddrLenth - 1)
            w_CommandFull = W_command.Substring(0, iWAddrLenth + 1)
            W_Command_Parameterr_val = W_command.Substring(iWAddrLenth + 1)
        End If
        ' LenW_Command, the whole command's length plus one, is passed to both
        ' Get_Response_From_LCIC calls.
        LenW_Command = W_command.Length + 1

Read_Next:
        ' A reply must hold a carriage return after at least one character; otherwise the address
        ' is sent again, up to five sends in all, after which the last reply is kept as it stands.
        If Get_Response_From_LCIC(w_CommandFull, LenW_Command, sResponse) Then
            CRCode_position = sResponse.IndexOf(vbCr)
            If CRCode_position >= 1 Then
                sResponse = sResponse.Substring(0, CRCode_position)
            Else
                iBadAnswer = iBadAnswer + 1

                If iBadAnswer < 5 Then
                    GoTo Read_Next
                End If
            End If

            ' When the reply equals the key, it replaces w_CommandFull, so the text built below
            ' starts with the key alone, without the leading W and trailing CR.
            If sResponse = w_CommandKey Then

                w_CommandFull = sResponse

            Else

            End If

        End If


        ' The value is always sent with a point as decimal separator, so with a comma locale "1,5"
        ' goes out as "1.5".
        If DecSym <> "." Then
            If W_Command_Parameterr_val.IndexOf(DecSym) > 0 Then
                W_Command_Parameterr_val = W_Command_Parameterr_val.Replace(DecSym, ".")
            End If
        End If
        If Get_Response_From_LCIC(W_Command_Parameterr_val, LenW_Command, sResponse) Then
        End If

        ' The reply is rebuilt as address, carriage return, then the value exchange's answer; this
        ' is the text searched for OK below.
        sResponse = w_CommandFull & vbCr & sResponse

        Dim S_Buffer As String = sResponse

        LenSResp = sResponse.Length
        LenW_Command = w_CommandKey.Length

        'Find OK answer
        PosOK = S_Buffer.IndexOf("OK")

        ' The value is cut out between the key and OK. With "945" & vbCr & "12.0" & vbCr & "OK",
        ' PosOK is 9, so the cut starts at index 4 and is 9 - 3 - 2 = 4 long, giving "12.0";
        ' format "0" then shows "12".
        If PosOK > 2 Then
            S_Buffer = S_Buffer.Substring(LenW_Command + 1, PosOK - LenW_Command - 2)
            If GlobalConsts.IsNumeric2(S_Buffer) Then
                txtControl.Text = Convert.ToSingle(S_Buffer).ToString(sResponseFormat)
            Else
                txtControl.Text = S_Buffer
            End If

        End If
        ' Each call advances ProgressBar1 by 10 but never past its maximum, so at 30 of 30 the bar
        ' is left unchanged.
        If ProgressBar1.Value + 10 <= ProgressBar1.Maximum Then
            ProgressBar1.Value = ProgressBar1.Value + 10
        End If

    End Sub
    ''' <summary>
    ''' The password timeout is refreshed before the shared closing routine receives the event
    ''' arguments.
    ''' </summary>
    Private Sub FrmLCIC_WIM_FILTERS_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ParamLockPW.Update_PW_Timeout()
        FrmLCIC_Closing(e)
    End Sub

    ''' <summary>
    ''' Returns True only when the box holds a number within min..max inclusive. For non-numeric or
    ''' out-of-range text it marks the box red on yellow, shows the reason in lblErrMessage and the
    ''' tooltip, records the box in Ctrl_InvalidParamControl and disables the other inputs.
    ''' </summary>
    Private Function txt_Test(ByVal txtBox As TextBox, ByVal min As Single, ByVal max As Single) As Boolean

        Dim sMax As String
        Dim sMin As String
        Dim Buffer As Single

        ' Whole-number bounds are shown without decimals, so 5.0 appears as 5, while 0.5 keeps its
        ' fraction in the range message.
        If min = Int(min) Then
            sMin = min.ToString("0")
        Else
            sMin = CStr(min)
        End If

        If max = Int(max) Then
            sMax = max.ToString("0")
        Else
            sMax = CStr(max)
        End If

        Dim fVal As Single
        Dim s_Buffer As String = txtBox.Text
        Try

            If GlobalConsts.IsNumeric2(s_Buffer) Then
                Try
                    Buffer = Convert.ToSingle(s_Buffer)

                Catch ex As Exception
                    txtBox.ForeColor = Color.Red
                    lblErrMessage.Visible = True
                    lblErrMessage.Text = CommonMessages.csInvalid_Data
                    toolTip1.SetToolTip(txtBox, CommonMessages.csInvalid_Data)
                    txtBox.BackColor = Color.Yellow
                    Ctrl_InvalidParamControl = txtBox
                    Do_txt_enabled(False)
                    Return False

                End Try


                fVal = Convert.ToSingle(Buffer)

                If (min <= fVal And fVal <= max) Then


                    ' A red foreground means the box was flagged earlier, so only then are its
                    ' colors, message, tooltip and the other inputs restored.
                    If txtBox.ForeColor.Equals(Color.Red) Then
                        txtBox.BackColor = StartSender_BackColor
                        txtBox.ForeColor = StartSender_ForeColor
                        lblErrMessage.Text = ""
                        lblErrMessage.Visible = False
                        toolTip1.SetToolTip(txtBox, "")
                        Do_txt_enabled(True)
                        Restore_Forecolor_4_textbox()
                    End If
                    Ctrl_InvalidParamControl = Nothing
                    Return True
                Else

                    lblErrMessage.Visible = True

                    txtBox.ForeColor = Color.Red
                    txtBox.BackColor = Color.Yellow
                    lblErrMessage.Text = "" & CommonMessages.csValue_out_of_range & " [" & sMin & ", " & sMax & " ]"
                    toolTip1.SetToolTip(txtBox, lblErrMessage.Text)
                    ' txtFilter1 is disabled here whichever box failed, and Do_txt_enabled(False)
                    ' then disables the rest.
                    txtFilter1.Enabled = False
                    Ctrl_InvalidParamControl = txtBox
                    Do_txt_enabled(False)
                    ' Values above one million lose their last digit by integer division, so
                    ' 12345678 becomes 1234567.
                    If fVal > 1.0E+06F Then
                        txtBox.Text = CStr(CLng(fVal) \ 10)

                    End If
                    Return False

                End If
            Else
                txtBox.ForeColor = Color.Red
                lblErrMessage.Visible = True
                lblErrMessage.Text = CommonMessages.csInvalid_Data
                toolTip1.SetToolTip(txtBox, CommonMessages.csInvalid_Data)
                txtBox.BackColor = Color.Yellow
                Do_txt_enabled(False)
                Ctrl_InvalidParamControl = txtBox
                Return False

            End If

        Catch ex As Exception
            ' Any other exception returns False without touching the box's colors or the message.
            Return False
        End Try

    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The counter wraps to 0 after 30000 ticks. The mouse handlers also set it to 0 when they
        ' show a message, which starts the delay of more than 50 ticks before the "not changed"
        ' text is hidden.
        Timer_counter = Timer_counter + 1

        If Timer_counter > 30000 Then Timer_counter = 0
        If lblErrMessage.Visible Then
            ShowLBLErrorMessage(GlobalConsts.ErrorHiControl)
            ShowLBLErrorMessage(GlobalConsts.ErrorLoControl)

            If lblErrMessage.Text = GlobalConsts.cData_not_changed Then
                If Timer_counter > 50 Then
                    lblErrMessage.Text = ""
                    lblErrMessage.Visible = False
                End If
            End If

            ' At multiples of 20 the weight label is bold italic and the message red, and at other
            ' multiples of 10 both are regular and green, so the style flips every 10 ticks.
            If Timer_counter Mod 20 = 0 Then
                LbLWeight.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                lblErrMessage.ForeColor = Color.Red
            ElseIf Timer_counter Mod 10 = 0 Then
                LbLWeight.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Regular), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                lblErrMessage.ForeColor = Color.Green
            End If
        Else

        End If

        ' The weight label's color flips every 5 ticks: red on multiples of 10, green on the other
        ' multiples of 5.
        If LbLWeight.Visible Then
            If Timer_counter Mod 10 = 0 Then
                LbLWeight.ForeColor = Color.Red
            ElseIf Timer_counter Mod 5 = 0 Then
                LbLWeight.ForeColor = Color.Green
            End If
        Else

        End If


    End Sub
    ''' <summary>
    ''' The fill-mode option controls are always set to FT. The limit and timeout boxes change only
    ''' when _OptFillingBy_1 is checked, and otherwise keep their current state.
    ''' </summary>
    Public Sub Do_txt_enabled_Fill_Mode(ByVal FT As Boolean)
        txtSetpoint1.Enabled = FT
        txtSetpoint2.Enabled = FT
        txtSetpoint3.Enabled = FT
        cbxSetPointIndex.Enabled = FT
        txtSlowSpeedAmount.Enabled = FT

        txtDeltaTime_ms.Enabled = FT
        TxtStabilizationTime.Enabled = FT
        txtSortStabilizationTimeout.Enabled = FT
        txtStableDeltaWeight.Enabled = FT


        If (_OptFillingBy_1.Checked) Then
            txtHiLimit.Enabled = FT
            txtStartFromNumber.Enabled = FT

            txtTareHiLimit.Enabled = FT
            txtTareLoLimit.Enabled = FT
            ' The buffer size box can only be enabled while auto correction is checked.
            If Not ChkAutoCorrection.Checked Then
                txtBufferSize.Enabled = False
            Else
                txtBufferSize.Enabled = FT
            End If

            txtStabilizationTimeout.Enabled = FT
            txtFill_Timeout.Enabled = FT
            txtWeightInterval.Enabled = FT
            txtWim_Timeout.Enabled = FT
            ChkWithPC.Enabled = FT
            chkAutoZeroAct.Enabled = FT

        End If
        _OptFillingBy_1.Enabled = FT
        _OptFillingBy_2.Enabled = FT
        _Option1_1.Enabled = FT
        _Option1_2.Enabled = FT
        ChkAutoCorrection.Enabled = FT
        chkSplitted_1st_Batch.Enabled = FT
        ChkAutoTare.Enabled = FT
        ChkLazyFillingActive.Enabled = FT
        GrLibrary.Enabled = FT
        ChkGetResultsimmediately.Enabled = FT
        ChkmodeStartsByReSet.Enabled = FT

    End Sub
    Public Sub Do_txt_enabled_WIm_Mode(ByVal FT As Boolean)
        cbxInput3xStatus.Enabled = FT
        cbxInput4Status.Enabled = FT
        txtMaxSpeed.Enabled() = FT
        txtScaleWidth.Enabled() = FT
        txtThreshold.Enabled() = FT
        txtMaxZeroShift.Enabled() = FT
        txtWim_Timeout.Enabled() = FT
        txtSpeedCorrectionFactor.Enabled() = FT
        ChkGetResultsimmediately.Enabled = FT
        RB_Starts_by_PC.Enabled = FT
        RB_Starts_Ends_by_input1_on_input2_on.Enabled = FT
        RB_Starts_Ends_by_input1_on_off.Enabled = FT
        TxtThreshold_In.Enabled = FT
        TxtThreshold_Out.Enabled = FT
        txtSampleRate.Enabled = FT
        txtTime_Limit_ms.Enabled = FT
        txtStartNoise.Enabled() = FT
        TxtIntegration.Enabled() = FT
        txtMainReadings.Enabled() = FT
        txtExpectedSpeed.Enabled = FT
        ChkWiMmodeStartByReset.Enabled = FT

        ' While the correction-factor table form exists, its button follows the password flag
        ' instead of FT.
        If GlobalConsts.frm_CorrFactorTable Is Nothing Then
            btnWeightCorrFactor.Enabled = FT

        Else
            btnWeightCorrFactor.Enabled = ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW

        End If
        RB_Fixed.Enabled = FT
        RB_Floating.Enabled = FT
        RB_SemiFloating.Enabled = FT

        btnMore.Enabled = FT
        LbLCloseManualZero.Enabled = FT
        txtMinTimeOnScaleMs.Enabled = FT
        txtMaxTimeBTW_LR.Enabled = FT


    End Sub
    ''' <summary>
    ''' Enables or disables the editable inputs on this form and on the open helper forms. The
    ''' card-specific boxes are set by the mode routine for gsSelsCard_version, and an unrecognised
    ''' version calls DoStop.
    ''' </summary>
    Public Sub Do_txt_enabled(ByVal FT As Boolean)
        txtFilter1.Enabled = FT
        txtRecoveryTimeout.Enabled = FT

        MenuSetToDefaultParameters.Enabled() = FT

        txtKoeff.Enabled() = FT

        txtAverZeroTime_ms.Enabled() = FT

        txtInput3_ZT_sec.Enabled() = FT
        txtResetInp4Time.Enabled() = FT
        txtRS485address.Enabled = FT
        chkAutoZeroAct.Enabled() = FT
        ' The auto-zero time limit can only be enabled while auto zero is checked.
        If chkAutoZeroAct.CheckState = CheckState.Unchecked Then
            txtAutoZero_TimeLimit.Enabled = False
        Else
            txtAutoZero_TimeLimit.Enabled = FT
        End If
        Select Case gsSelsCard_version

            Case gc1FILL_Card_version1
                Do_txt_enabled_Fill_Mode(FT)
            Case gc2COW_Card_version2

            Case gc3WIM_Card_version3
                Do_txt_enabled_WIm_Mode(FT)

            Case gc4CATCH_Card_version4

            Case gc5CHECK_Card_version5
            Case gc6CATCH_Card_version6
            Case gc7SORT_Card_version7
            Case "8"

            Case "9"
                Do_txt_enabled_FLW_Mode(FT)
            Case Else
                DoStop()

        End Select
        txtThreshold_In_CW.Enabled = FT
        txtImpactLevel_CW.Enabled = FT
        txtSamplingRate_CW.Enabled = FT
        txtMinTimeMS_onScale.Enabled = FT

        ' The optic sensor timeout starts disabled. When enabling with its checkbox visible, it
        ' follows that checkbox; when the checkbox is hidden, it follows FT directly.
        txtOpticSensorTimeout.Enabled = False
        chkCW_modeStartsByReSet.Enabled = FT
        ChkOpticSensorInUse.Enabled = FT
        If FT Then
            If ChkOpticSensorInUse.Visible Then
                txtOpticSensorTimeout.Enabled = (ChkOpticSensorInUse.CheckState = CheckState.Checked)

            End If
        End If
        btnSortRange.Enabled = FT
        txtRangeSize.Enabled = FT
        If Not ChkOpticSensorInUse.Visible Then
            txtOpticSensorTimeout.Enabled = FT
        End If
        btnSortRange.Enabled = FT
        ChkGroup.Enabled = FT

        ' Helper forms are changed only when their reference is not Nothing.
        If Frm_Sensors IsNot Nothing Then
            Frm_Sensors.RBNormalyClose.Enabled = FT
            Frm_Sensors.RBNormalyOpen.Enabled = FT
            Frm_Sensors.txtSensorSensitivity.Enabled = FT
            Frm_Sensors.txtSensorsIN_USE.Enabled = FT
            Frm_Sensors.TxtSensorPolarityIndex.Enabled = FT
            Frm_Sensors.chkSensorsIN_USE.Enabled = FT

        End If

        If frm_Output4 IsNot Nothing Then
            frm_Output4.txtOutput4onAfterEndFiLL.Enabled() = FT
            frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms.Enabled() = FT

            frm_Output4.txtDelay_before_picking_up_the_Result.Enabled() = FT
        End If
        MenuBR_Enabled(FT)
        Do_SamplingRateMenuUSB_Enabled(FT)
        Do_SamplingRateMenuSCI_Enabled(FT)
        If GlobalConsts.SetpointForm IsNot Nothing Then
            GlobalConsts.SetpointForm.Enabled = FT
        End If
        If GlobalConsts.frm_CorrFactorTable IsNot Nothing Then
            GlobalConsts.frm_CorrFactorTable.Enabled = FT
        End If
    End Sub

    ''' <summary>
    ''' Keeps the highest and lowest A/D reading seen; while Stability_Flag is False the next
    ''' reading sets both. Readings 100, 104 and 98 leave Max_A2D at 104 and Min_A2D at 98.
    ''' </summary>
    Private Sub Get_StAbility(ByVal s_A2D As Integer)
        Dim s_A2DLong As Long = s_A2D
        If Not Stability_Flag Then
            Max_A2D = s_A2DLong
            Min_A2D = s_A2DLong
            Stability_Flag = True
        End If
        If Max_A2D < s_A2DLong Then
            Max_A2D = s_A2DLong
        ElseIf Min_A2D > s_A2DLong Then
            Min_A2D = s_A2DLong
        End If

    End Sub

    Private Sub FrmLCIC_WIM_FILTERS_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        MouseXprev = MouseX
        MouseYprev = MouseY
        MouseX = e.X
        MouseY = e.Y
        ' A move of more than 10 pixels since the last event refreshes the password timeout: dx 6
        ' and dy 9 give 36 + 81 = 117, above 100.
        If (MouseXprev - MouseX) ^ 2 + (MouseYprev - MouseY) ^ 2 > 100 Then
            Update_PW_Timeout()
        End If
        Cursor_X = e.X
        Cursor_Y = e.Y

        ' The first move after a mouse-down checks the click once. When Cursor_out_of_Button is
        ' true, it clears the "not changed" text; otherwise a negative Are_data_changed result
        ' without a valid password asks for one, and zero shows the "not changed" text.
        If User_Clicked_on_Form_Flag Then
            User_Clicked_on_Form_Flag = False
            If Cursor_out_of_Button() Then
                If lblErrMessage.Text = GlobalConsts.cData_not_changed Then
                    lblErrMessage.Text = ""
                End If

            Else
                Dim Res As Integer = Are_data_changed()
                If Res <> 0 Then

                    If Res < 0 Then
                        ' Data are changed but password is absent
                        If Not ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then
                            If ParamLockPW.iStartTimeCurrentPassword = 0 Then
                                lblErrMessage.Text = "To change data you should type password."
                                lblErrMessage.Visible = True
                                Timer_counter = 0
                            End If
                        End If

                    End If
                Else
                    lblErrMessage.Text = GlobalConsts.cData_not_changed
                    lblErrMessage.Visible = True
                    ' Setting Timer_counter to 0 lets Timer1_Tick hide this text after more than
                    ' 50 ticks.
                    Timer_counter = 0
                    User_Clicked_on_Form_Flag = False

                End If

            End If
        End If

    End Sub

    Private Sub FrmLCIC_WIM_FILTERS_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' The flag makes the next MouseMove run the click check once.
        User_Clicked_on_Form_Flag = True
        Update_PW_Timeout()

    End Sub

    Private Sub FrmLCIC_WIM_FILTERS_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Calling MouseMove here runs the click check on release, even if the mouse did not move
        ' after going down.
        FrmLCIC_WIM_FILTERS_MouseMove(sender, e)
        Update_PW_Timeout()

    End Sub

End Class
