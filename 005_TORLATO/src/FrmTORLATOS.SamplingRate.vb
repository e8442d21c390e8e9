' Partial form code that keeps device-parameter controls, the sampling-rate and baud-rate menus
' and a weight-stability check in step with values read from the connected weighing unit. Each new
' A/D reading enters through Do_StabilizationTest, which stores it in DLT_F2 and drives
' Is_Stabilization_True. That function in turn uses Weight_Limits_test and Init_A_T_Stabilization
' over shared min/max, counter and tick-count fields. Read_Calib_Zero_and_Gain fills iCalibZero
' and fCalibGain, which Get_A2D_From_Weight needs, so it must run first. Sampling rates travel as
' small parameter-20 codes: GetNewSampRatePar20 turns a chosen rate into a code, and ReadSampRate
' turns the code read back into a checked, disabled menu item.
Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    Private Sub ChkSave2Library_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkSave2Library.CheckedChanged
        ' Like the other check-box handlers here, this first calls ParamLockPW.Update_PW_Timeout
        ' and only then acts on the change.
        ParamLockPW.Update_PW_Timeout()
        Do_Lib_toolTip()
    End Sub
    '******************************************************************************
    Private Sub ChkLazyFillingActive_Click1(ByVal sender As Object, ByVal e As EventArgs) Handles ChkLazyFillingActive.Click
        ' Password timeout is refreshed before the real work is passed to
        ' ChkLazyFillingActive__Click.
        ParamLockPW.Update_PW_Timeout()
        ChkLazyFillingActive__Click()
    End Sub
    ''' <summary>
    ''' Keeps the auto-zero limit boxes and the change flag in step with chkAutoZeroAct.
    ''' </summary>
    Private Sub ChkAuto2Tare_Click1(ByVal sender As Object, ByVal e As EventArgs)
        ' Clicks before the form is activated are ignored, so setting the check box while loading
        ' neither toggles the boxes nor marks data as changed.
        If (Not Activated_form_Flag) Then Exit Sub
        ParamLockPW.Update_PW_Timeout()
        ' The three auto-zero limit boxes are editable only while chkAutoZeroAct is checked, and
        ' i_AutoZeroAct mirrors that state as 1 or 0.
        If (chkAutoZeroAct.CheckState = System.Windows.Forms.CheckState.Checked) Then
            txtZeroMin.Enabled = True
            txtZeroMax.Enabled = True
            '+++++++++++++++++
            txtAutoZero_TimeLimit.Enabled = True
            '+++++++++++++++++
            i_AutoZeroAct = 1
        Else
            txtZeroMin.Enabled = False
            txtZeroMax.Enabled = False
            '+++++++++++++++++
            txtAutoZero_TimeLimit.Enabled = False
            '+++++++++++++++++
            i_AutoZeroAct = 0
        End If

        ' txt_AutoZeroAct is the value compared against. A difference greys the clicked control,
        ' sets Data1_are_changed_Flag and enables the save-to-board button. A match restores the
        ' form colour, clears the flag and disables that button. sender is late-bound here, so it
        ' must be a control with a BackColor.
        If (i_AutoZeroAct <> txt_AutoZeroAct) Then
            sender.backcolor = System.Drawing.Color.LightGray
            Data1_are_changed_Flag = True
            Do_btnSaveToBord_Enabled(True)
        Else
            Data1_are_changed_Flag = False
            sender.backcolor = Me.BackColor
            Do_btnSaveToBord_Enabled(False)
        End If
    End Sub

    '******************************************************************************
    Private Sub txtStabilizationTimeout_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtStabilizationTimeout.TextChanged
        Txt_box_Changed(sender, f_TareTimeout_Min, f_TareTimeout_Max, f_StabilizationTimeout)
        ' Non-numeric text leaves iSTABILIZATION_TIMEOUT unchanged. A numeric value becomes the
        ' tick limit that Is_Stabilization_True checks before it reports 1500.
        If IsNumeric2(sender.Text) Then
            iSTABILIZATION_TIMEOUT = sender.Text
        End If
    End Sub
    '******************************************************************************
    Private Sub txtDeltaTime_ms_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDeltaTime_ms.TextChanged
        Txt_box_Changed(sender, f_TareTime_Min, f_TareTime_Max, f_DeltaTime)
        ' iDELTA_TIME, updated only from numeric text, is how many ticks readings must stay in
        ' band without a restart before Is_Stabilization_True reports 50.
        If IsNumeric2(sender.Text) Then
            iDELTA_TIME = sender.Text
        End If
    End Sub
    '******************************************************************************
    Private Sub txtExpectedSpeed_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtExpectedSpeed.TextChanged
        ' Validation uses the fixed bounds 0.1 to 999.9, and any exception is swallowed.
        ' f_ExpectedSpeed itself is taken from this text later by ShowActualIntegration.
        If Not Activated_form_Flag Then Exit Sub
        Try
            If Txt_box_Changed(sender, 0.1, 999.9, fExpectedSpeed) Then

            End If
        Catch Ex As Exception
            Exit Sub
        End Try
    End Sub
    '******************************************
    Private Function Get_Time_Limit_ms_format(ByVal Time_Limit_ms As Single) As String
        ' Picks a number format by size: 0.5 gives "0.00", 5 gives "0.0", and 10 or more keeps
        ' "0".
        Get_Time_Limit_ms_format = "0"
        If Time_Limit_ms < 10 Then
            If Time_Limit_ms < 1 Then
                Get_Time_Limit_ms_format = "0.00"
            Else
                Get_Time_Limit_ms_format = "0.0"
            End If
        End If
    End Function

    Private Function Is_Stabilization_True() As Integer

        ' While DLT_F2 still holds 9999999 the function returns at once with 0, the Integer
        ' default, and the call is not counted.
        If DLT_F2 = 9999999 Then Exit Function
        ' iA_T_Counter counts calls since the last Init_A_T_Stabilization.
        iA_T_Counter = iA_T_Counter + 1

        ' The first call after the timeout timer was cleared only records the start tick and
        ' returns 5. StabilizationStatus is left as it was.
        If (iStabilization_Start_Timeout <= 0) Then
            iStabilization_Start_Timeout = GlobalConsts.GetTickCount()
            Is_Stabilization_True = 5
            Exit Function
        ElseIf (GlobalConsts.GetTickCount - iStabilization_Start_Timeout > iSTABILIZATION_TIMEOUT) Then
            iStabilization_Start_Timeout = 0 ' Turn off Timeout timer if it was beyond the limit
            iStabilization_Start_Timeout = 0
            Init_A_T_Stabilization()
            StabilizationStatus = 1500
            Is_Stabilization_True = 1500
            Exit Function
        End If
        ' 1) If Delta_time exceeded than init the test: set iDelta_Time = gettickcounter
        ' 2) If gettickcounter-iDelta_Time > iDELTA_TIME then do tests, else Exit function
        ' 3) If tests true then init Stabilization test

        If (iStabilization_Start_Delta_Time <= 0) Then
            iStabilization_Start_Delta_Time = GlobalConsts.GetTickCount()
            StabilizationStatus = 500
            Is_Stabilization_True = 500
        ElseIf (GlobalConsts.GetTickCount - iStabilization_Start_Delta_Time > iDELTA_TIME) Then

            iStabilization_Start_Delta_Time = 0 ' Turn off Timeout timer if it was beyond the limit
            StabilizationStatus = 50
            iStabilization_Start_Timeout = 0
            Is_Stabilization_True = 50 '====================================
        ElseIf (Not Weight_Limits_test) Then
            Init_A_T_Stabilization()
            StabilizationStatus = 5
            Is_Stabilization_True = 5
        Else
            StabilizationStatus = 5
            Is_Stabilization_True = 5
        End If
    End Function

    ''' <summary>
    ''' Starts a new band with min and max both equal to the current DLT_F2, zero failure count and
    ''' a delta window from the current tick. When DLT_F2 is 9999999 only iA_T_Counter is reset.
    ''' </summary>
    Private Sub Init_A_T_Stabilization()
        iA_T_Counter = 0
        If DLT_F2 = 9999999 Then Exit Sub
        chF_A_T_A2D_MinMaxCount = 0
        iF_A_T_A2D_CurMin = DLT_F2
        iF_A_T_A2D_CurMax = iF_A_T_A2D_CurMin
        iStabilization_Start_Delta_Time = GlobalConsts.GetTickCount()
    End Sub

    ''' <summary>
    ''' Widens the running min/max band with DLT_F2 and passes when its width is at most
    ''' iEND_STABILIZATION_WGT. Only one bound can move per call, since a reading above the max
    ''' cannot also be below the min. Example: min 1000, max 1008 and reading 1012 set max to 1012,
    ''' giving width 12. With a limit of 10 the test fails and chF_A_T_A2D_MinMaxCount rises by one.
    ''' </summary>
    Private Function Weight_Limits_test() As Boolean
        '------------------ Weight Tests of WIMs A/D ------------------
        '                   Test Subroutine
        Dim i_tmp2 As Integer

        If (iF_A_T_A2D_CurMax < DLT_F2) Then
            ' Set new Max
            iF_A_T_A2D_CurMax = DLT_F2
        ElseIf (iF_A_T_A2D_CurMin > DLT_F2) Then
            ' Set new Min
            iF_A_T_A2D_CurMin = DLT_F2
        End If
        i_tmp2 = iF_A_T_A2D_CurMax - iF_A_T_A2D_CurMin
        ' A passing width also resets the count of consecutive failing calls.
        If (i_tmp2 <= iEND_STABILIZATION_WGT) Then
            chF_A_T_A2D_MinMaxCount = 0
            Weight_Limits_test = True
        Else
            chF_A_T_A2D_MinMaxCount = chF_A_T_A2D_MinMaxCount + 1
            If (chF_A_T_A2D_MinMaxCount > 3) Then
                Weight_Limits_test = False
            Else
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads the calibration zero, gain and maximum load from the device addresses given by
    ''' getRAddr(6), getRAddr(7) and getRAddr(4). Each value is taken from the Text of LBLWork or
    ''' txtWork after its Read_LCIC_WIM call. Any failure shows one error box and calls
    ''' End_Application.
    ''' </summary>
    Private Sub Read_Calib_Zero_and_Gain()

        Dim Calib_Wrong As Boolean '
        Dim fCurrent_Resolution As String
        Dim tmp2 As String
        Dim tmp As String
        Dim answer As String

        Calib_Wrong = False
        tmp2 = getRAddr(6)
        tmp = getRAddr(7)
        fCurrent_Resolution = getRAddr(4)

        Try
            Read_LCIC_WIM(tmp2, LBLWork, "0", answer, "-123")
            ' Zero text that CInt cannot convert throws and lands in the outer Catch, marking the
            ' calibration wrong.
            iCalibZero = CInt(LBLWork.Text)
            Read_LCIC_WIM(tmp, LBLWork, "0.000000", answer, "-0.01234")
            ' The gain must be numeric and within 0 to 1 inclusive, so either 1.2 or -0.01 sets
            ' Calib_Wrong.
            If (IsNumeric2(LBLWork.Text)) Then
                Try
                    fCalibGain = Convert.ToSingle(LBLWork.Text)
                    If ((fCalibGain < 0) Or (fCalibGain > 1#)) Then
                        Calib_Wrong = True
                    End If
                Catch excep As Exception
                    Calib_Wrong = True
                End Try
            Else
                Calib_Wrong = True
            End If
            ' The maximum load read here feeds Init_Max_weights_limit2. A non-numeric text makes
            ' CSng throw, which also marks the calibration wrong.
            Read_LCIC_WIM(fCurrent_Resolution, txtWork, "0.0", answer, "100000")
            fMaximumLoad = CSng(txtWork.Text)
            Init_Max_weights_limit2()
        Catch excep As Exception
            Calib_Wrong = True
        End Try

        If (Calib_Wrong) Then
            tmp = "Attention:" & vbNewLine & "No calibration was found! " & vbNewLine & "Please apply the LCIC-4CH-CALIBRATION utility. " & vbNewLine & "Program is terminating."
            MessageBox.Show(tmp, "No calibration found", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End_Application()
        End If
    End Sub

    ''' <summary>
    ''' Converts a weight to raw A/D counts as zero plus weight divided by resolution times gain,
    ''' rounded by CInt. Example: zero 100, weight 50, gfCurResolution 0.5 and gain 0.2 give 100 +
    ''' 50 / 0.1 = 600. If resolution times gain is zero, the Single quotient is infinite or NaN and
    ''' CInt throws OverflowException.
    ''' </summary>
    Private Function Get_A2D_From_Weight(ByVal WGT As Single) As Integer
        Get_A2D_From_Weight = CInt(iCalibZero + (WGT / (gfCurResolution * fCalibGain)))
    End Function

    ''' <summary>
    ''' i_A2D has no declared type, so it arrives as Object and is stored into DLT_F2 by implicit
    ''' conversion.
    ''' </summary>
    Private Sub Do_StabilizationTest(ByVal i_A2D)

        Dim ResuLT As Integer

        ' The first reading after DLT_F2 held 9999999 also starts the band and delta window around
        ' itself. Later readings only replace DLT_F2.
        If DLT_F2 = 9999999 Then
            DLT_F2 = i_A2D
            Init_A_T_Stabilization()
        Else
            DLT_F2 = i_A2D
        End If

        ' The stability check runs only while FraFillingDefinition is visible; otherwise the
        ' reading is just stored.
        If (FraFillingDefinition.Visible) Then
            ResuLT = Is_Stabilization_True()
            If ResuLT = 500 Then
                lblErrMessage.Text = ""
            ElseIf ResuLT = 1500 Then
                ' The 1500 message is written only into an empty label, so an existing error text
                ' is kept. A later 500 result clears it.
                If lblErrMessage.Text = "" Then
                    lblErrMessage.Text = cStabilizationCriterionIsToStrict
                    lblErrMessage.Height = 40
                    lblErrMessage.Visible = True
                End If
            End If
        Else
        End If

    End Sub
    '*********************************************************************
    Private Sub ShowActualIntegration()

        ' Each of the four text boxes must be numeric. The first one that is not ends the method,
        ' leaving the fields assigned before it updated and the tool tip unchanged.
        If Not Activated_form_Flag Then Exit Sub

        If IsNumeric2(txtMaxSpeed.Text) Then
            f_WIM_MAX_SPEED = CSng(txtMaxSpeed.Text)
        Else
            Exit Sub
        End If

        If IsNumeric2(txtScaleWidth.Text) Then
            Weight_width_M = CSng(txtScaleWidth.Text)
        Else
            Exit Sub
        End If

        If IsNumeric2(txtExpectedSpeed.Text) Then
            f_ExpectedSpeed = CSng(txtExpectedSpeed.Text)
        Else
            Exit Sub
        End If

        If IsNumeric2(TxtIntegration.Text) Then
            AccumulatedDelta2 = CInt(TxtIntegration.Text)
        Else
            Exit Sub
        End If

        ' Example: if width is 0.5, cSampling_rate_sec is 0.001 and max speed is 6, then 3.6 × 0.5
        ' / 0.006 = 300 for Min_Ind_Limit.
        Min_Ind_Limit = CInt(3.6 * Weight_width_M / (cSampling_rate_sec * f_WIM_MAX_SPEED))

        ' Continuing the example with TxtIntegration 10 and expected speed 3: 10 + 4 + 2 × 300 ×
        ' (6 / 3) / 500 = 16.4, which CInt rounds to 16. An expected speed of 0 makes the ratio
        ' infinite and CInt throws.
        AccumulatedDelta = CInt(AccumulatedDelta2 + 4 + 2 * Min_Ind_Limit * (f_WIM_MAX_SPEED / f_ExpectedSpeed) / 500)

        Dim tooltip As String
        ' The computed AccumulatedDelta replaces the XXXXX placeholder in the integration tool tip
        ' text.
        tooltip = TooltipsSettings.TipIntegration.Replace("XXXXX", AccumulatedDelta)

        toolTip1.SetToolTip(TxtIntegration, tooltip)

    End Sub
    '*****************************************************************************************
    Private Sub ctmShowSimulatorForm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctmShowSimulatorForm.Click
        ' A simulator form is created only while SimulatorForm is Nothing. The menu entry is then
        ' disabled, so a repeat click from it cannot open another.
        If SimulatorForm Is Nothing Then
            SimulatorForm = New frmWimSimulator
            SimulatorForm.Show()
            ctmShowSimulatorForm.Enabled = False
        End If
    End Sub

    Private Sub MenuSR5000_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR5000.Click
        ' Every sampling-rate menu item, USB and SCI alike, routes to Check_menu_SamplingRate,
        ' passing the clicked item itself as sender.
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR4000_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR4000.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR3000_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR3000.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR2000_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR2000.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR1500_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR1500.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR1000_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR1000.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR800_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR800.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR500_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR500.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR400_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR400.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR300_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR300.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub MenuSR200_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR200.Click
        Check_menu_SamplingRate(sender)
    End Sub
    Private Sub MenuSR17578_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR17578.Click
        Check_menu_SamplingRate(sender)
    End Sub
    Private Sub MenuSR8500_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR8500.Click
        Check_menu_SamplingRate(sender)
    End Sub
    Private Sub MenuSR12500_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR12500.Click
        Check_menu_SamplingRate(sender)
    End Sub
    Private Sub MenuSR10000_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR10000.Click
        Check_menu_SamplingRate(sender)
    End Sub
    ''' <summary>
    ''' Reads the baud rate with command R115 and parses the reply from answer rather than from
    ''' LBLWork. iSPI_Baudrate takes the value only while it is still 0, so the first read is kept.
    ''' An unlisted rate such as 9600 selects the 115200 item, and the chosen item ends checked and
    ''' disabled.
    ''' </summary>
    Private Sub ReadSPIBaudRate()
        Dim tmp As Integer
        Dim answer As String
        Read_LCIC_WIM("R115" & vbCr, LBLWork, "0", answer, "115200")
        Try
            tmp = CInt(answer)
            If iSPI_Baudrate = 0 Then iSPI_Baudrate = tmp
            Select Case tmp
                Case 19200
                    BaudRateSender = MenuBR19200
                Case 28800
                    BaudRateSender = MenuBR28800
                Case 38400
                    BaudRateSender = MenuBR38400
                Case 57600
                    BaudRateSender = MenuBR57600
                Case 115200
                    BaudRateSender = MenuBR115200
                Case Else
                    BaudRateSender = MenuBR115200
            End Select
            BaudRateSender.Enabled = False
            BaudRateSender.Checked = True
        Catch excep As Exception
            ' When the reply cannot be parsed as an integer, 115200 is written back with W115 and
            ' that item is chosen.
            Write_LCIC_WIM("W115" & vbCr & 115200 & vbCr, LBLWork, "0", answer)
            BaudRateSender = MenuBR115200
        End Try
        BaudRateSender.Enabled = False
        BaudRateSender.Checked = True
    End Sub
    '*********************************************************************************************
    Public Sub ReadSPIRecovery_Timeout()
        ' Read_LCIC_WIM_TXTBOX is given both the text box and i_RecoveryTimeout. Int then drops
        ' the fraction so both hold a whole number: 12.7 becomes 12, and -1.5 would become -2
        ' because Int rounds down.
        Read_LCIC_WIM_TXTBOX(cA_RecoveryTimeout, txtRecoveryTimeout, i_RecoveryTimeout, cD_RecoveryTimeout, "0.0")
        txtRecoveryTimeout.Text = CStr(Int(i_RecoveryTimeout))
        i_RecoveryTimeout = CSng(txtRecoveryTimeout.Text)
        txtRecoveryTimeout.BackColor = Color.White
    End Sub
    '*********************************************************************************************
    Private Sub ReadSampRate()
        ' Samp_rate starts at 0, so a non-numeric reply falls to Case Else and checks the 17578
        ' item. The catch block uses the same fallback.
        Dim Samp_rate As Integer
        Dim answer As String
        Read_LCIC_WIM(cR20_SamplingRate, LBLWork, "0", answer, "3")
        Try
            ' The reply is taken from LBLWork.Text, replacing whatever Read_LCIC_WIM left in
            ' answer.
            answer = LBLWork.Text
            If IsNumeric2(answer) Then ' cR20_SamplingRate
                Samp_rate = CInt(Convert.ToDouble(answer))
            Else
            End If
            ' With the parameter password accepted, every USB rate item is first unchecked and
            ' enabled, so afterwards only the item for the current code is checked and disabled.
            ' Without it, earlier check and enable states stay as they were.
            If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then
                Do_SamplingRateMenuUSB()
            End If
            Select Case Samp_rate
                Case 3
                    ' Code 3 checks both the 17578 USB item and the first SCI item, since
                    ' GetNewSampRatePar20 gives code 3 in both tables.
                    MenuSR17578.Checked = True
                    MenuSR17578.Enabled = False
                    MenuSR_sci_3.Checked = True
                    MenuSR_sci_3.Enabled = False
                Case 4
                    MenuSR12500.Checked = True
                    MenuSR12500.Enabled = False
                Case 5
                    MenuSR10000.Checked = True
                    MenuSR10000.Enabled = False
                Case 6
                    MenuSR8500.Checked = True
                    MenuSR8500.Enabled = False
                Case 10
                    MenuSR5000.Checked = True
                    MenuSR5000.Enabled = False
                Case cSR4000_B
                    MenuSR4000.Checked = True
                    MenuSR4000.Enabled = False
                Case cSR3000_B
                    MenuSR3000.Checked = True
                    MenuSR3000.Enabled = False
                Case cSR2000_B
                    MenuSR2000.Checked = True
                    MenuSR2000.Enabled = False
                Case 3
                    MenuSR_sci_3.Checked = True
                    MenuSR_sci_3.Enabled = False
                Case cSR1500_B
                    MenuSR1500.Checked = True
                    MenuSR1500.Enabled = False
                Case cSR1000_B
                    MenuSR1000.Checked = True
                    MenuSR1000.Enabled = False
                Case 50
                    MenuSR_sci_50.Checked = True
                    MenuSR_sci_50.Enabled = False
                Case cSR800_B
                    MenuSR800.Checked = True
                    MenuSR800.Enabled = False
                Case cSR500_B
                    MenuSR500.Checked = True
                    MenuSR500.Enabled = False
                Case 100
                    MenuSR_sci_100.Checked = True
                    MenuSR_sci_100.Enabled = False
                Case cSR400_B
                    MenuSR400.Checked = True
                    MenuSR400.Enabled = False
                Case cSR300_B
                    MenuSR300.Checked = True
                    MenuSR300.Enabled = False
                Case cSR200_B
                    MenuSR200.Checked = True
                    MenuSR200.Enabled = False
                Case Else ' If something wrong no SamplRate Parameter then 
                    MenuSR17578.Checked = True
                    MenuSR17578.Enabled = False
            End Select
        Catch excep As Exception
            MenuSR17578.Checked = True
            MenuSR17578.Enabled = False
        End Try
        Me.Focus()
    End Sub



    ''' <summary>
    ''' Sets Enabled on the 15 USB rate items only; the three SCI items are handled by
    ''' Do_SamplingRateMenuSCI_Enabled.
    ''' </summary>
    Private Sub Do_SamplingRateMenuUSB_Enabled(ByVal FT As Boolean)
        MenuSR17578.Enabled = FT
        MenuSR12500.Enabled = FT
        MenuSR10000.Enabled = FT
        MenuSR8500.Enabled = FT
        MenuSR5000.Enabled = FT
        MenuSR4000.Enabled = FT
        MenuSR3000.Enabled = FT
        MenuSR2000.Enabled = FT
        MenuSR1500.Enabled = FT
        MenuSR1000.Enabled = FT
        MenuSR800.Enabled = FT
        MenuSR500.Enabled = FT
        MenuSR400.Enabled = FT
        MenuSR300.Enabled = FT
        MenuSR200.Enabled = FT
    End Sub

    Private Sub Do_SamplingRateMenuUSB_Checked(ByVal FT As Boolean)
        MenuSR17578.Checked = FT
        MenuSR12500.Checked = FT
        MenuSR10000.Checked = FT
        MenuSR8500.Checked = FT
        MenuSR5000.Checked = FT
        MenuSR4000.Checked = FT
        MenuSR3000.Checked = FT
        MenuSR2000.Checked = FT
        MenuSR1500.Checked = FT
        MenuSR1000.Checked = FT
        MenuSR800.Checked = FT
        MenuSR500.Checked = FT
        MenuSR400.Checked = FT
        MenuSR300.Checked = FT
        MenuSR200.Checked = FT
    End Sub

    ''' <summary>
    ''' Resets the USB rate menu to all unchecked and all selectable, ready for ReadSampRate to mark
    ''' the current item.
    ''' </summary>
    Private Sub Do_SamplingRateMenuUSB()
        Do_SamplingRateMenuUSB_Checked(False)
        Do_SamplingRateMenuUSB_Enabled(True)
    End Sub

    ''' <summary>
    ''' Maps a requested rate to the code written as parameter 20; the USB-table codes are the same
    ''' values ReadSampRate matches to menu items. On a port whose short name lacks "USB" (a
    ''' case-sensitive search), the SCI table runs first. Its result is returned only when
    ''' Flag_Sampling_Rate is "SCI"; otherwise the USB table decides. Example: a request of 1000 on
    ''' a non-USB port gives 50 with that flag, else cSR1000_B. No return type is declared, so the
    ''' Integer comes back as Object.
    ''' </summary>
    Private Function GetNewSampRatePar20(ByVal NewSampRate As Integer)
        Dim NewSampRatePar20_00 As Integer = 0
        If LbLShortPortName.Text.IndexOf("USB") < 0 Then
            Select Case NewSampRate
                Case cSR_sci1900_br115200pc
                    NewSampRatePar20_00 = 3
                Case 1000
                    NewSampRatePar20_00 = 50
                Case 500
                    NewSampRatePar20_00 = 100
                Case Else
                    NewSampRatePar20_00 = 3
            End Select
            If Flag_Sampling_Rate = "SCI" Then Return NewSampRatePar20_00
        End If
        ' Select Case takes the first matching case, so if two rate constants share a value the
        ' earlier entry wins. Unknown rates get code 3.
        Select Case NewSampRate
            Case cSR17578Max
                NewSampRatePar20_00 = 3
            Case cSR12500
                NewSampRatePar20_00 = 4
            Case cSR10000
                NewSampRatePar20_00 = 5
            Case cSR8500
                NewSampRatePar20_00 = 6
            Case cSR5000
                NewSampRatePar20_00 = 10
            Case cSR4000
                NewSampRatePar20_00 = cSR4000_B
            Case cSR3000
                NewSampRatePar20_00 = cSR3000_B
            Case cSR2000
                NewSampRatePar20_00 = cSR2000_B
            Case 1500
                NewSampRatePar20_00 = cSR1500_B
            Case 1000
                NewSampRatePar20_00 = cSR1000_B
            Case cSR800
                NewSampRatePar20_00 = cSR800_B
            Case 500
                NewSampRatePar20_00 = cSR500_B
            Case cSR400
                NewSampRatePar20_00 = cSR400_B
            Case cSR300
                NewSampRatePar20_00 = cSR300_B
            Case cSR200
                NewSampRatePar20_00 = cSR200_B
            Case Else
                NewSampRatePar20_00 = 3
        End Select
        Return NewSampRatePar20_00
    End Function
    ''' <summary>
    ''' Same mapping as GetNewSampRatePar20, except that any port without "USB" in its short name
    ''' always gets the SCI code, whatever Flag_Sampling_Rate holds.
    ''' </summary>
    Private Function GetNewSampRatePar20_OLD(ByVal NewSampRate As Integer)
        Dim NewSampRatePar20_00 As Integer = 0
        If LbLShortPortName.Text.IndexOf("USB") < 0 Then
            Select Case NewSampRate
                Case cSR_sci1900_br115200pc
                    NewSampRatePar20_00 = 3
                Case 1000
                    NewSampRatePar20_00 = 50
                Case 500
                    NewSampRatePar20_00 = 100
                Case Else
                    NewSampRatePar20_00 = 3
            End Select
            Return NewSampRatePar20_00
        End If
        Select Case NewSampRate
            Case cSR17578Max
                NewSampRatePar20_00 = 3
            Case cSR12500
                NewSampRatePar20_00 = 4
            Case cSR10000
                NewSampRatePar20_00 = 5
            Case cSR8500
                NewSampRatePar20_00 = 6
            Case cSR5000
                NewSampRatePar20_00 = 10
            Case cSR4000
                NewSampRatePar20_00 = cSR4000_B
            Case cSR3000
                NewSampRatePar20_00 = cSR3000_B
            Case cSR2000
                NewSampRatePar20_00 = cSR2000_B
            Case 1500
                NewSampRatePar20_00 = cSR1500_B
            Case 1000
                NewSampRatePar20_00 = cSR1000_B
            Case cSR800
                NewSampRatePar20_00 = cSR800_B
            Case 500
                NewSampRatePar20_00 = cSR500_B
            Case cSR400
                NewSampRatePar20_00 = cSR400_B
            Case cSR300
                NewSampRatePar20_00 = cSR300_B
            Case cSR200
                NewSampRatePar20_00 = cSR200_B
            Case Else
                NewSampRatePar20_00 = 3
        End Select
        Return NewSampRatePar20_00
    End Function
    '*******************************************************************************
    Private Sub Do_Menu_Text_SCI_port_SR()
        ' These labels line up with the SCI codes: 1000 and 500 map to 50 and 100 in
        ' GetNewSampRatePar20, and ReadSampRate checks MenuSR_sci_50 and MenuSR_sci_100 for those
        ' codes.
        MenuSR_sci_3.Text = "1900"
        MenuSR_sci_50.Text = "1000"
        MenuSR_sci_100.Text = "500"
    End Sub
    '******************************************************************************
    Private Sub MenuSR_sci_3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR_sci_3.Click
        Check_menu_SamplingRate(sender)
    End Sub
    '******************************************************************************
    Private Sub Do_SamplingRateMenuSCI()
        ' SCI counterpart of Do_SamplingRateMenuUSB: it clears and enables the three SCI items.
        Do_SamplingRateMenuSCI_Checked(False)
        Do_SamplingRateMenuSCI_Enabled(True)
    End Sub

    '******************************************************************************
    Private Sub Do_SamplingRateMenuSCI_Enabled(ByVal FT As Boolean)
        MenuSR_sci_3.Enabled = FT
        MenuSR_sci_50.Enabled = FT
        MenuSR_sci_100.Enabled = FT
    End Sub
    '******************************************************************************
    Private Sub Do_SamplingRateMenuSCI_Checked(ByVal FT As Boolean)
        MenuSR_sci_3.Checked = FT
        MenuSR_sci_50.Checked = FT
        MenuSR_sci_100.Checked = FT
    End Sub
    '******************************************************************************
    Private Sub MenuSR_sci_4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR_sci_50.Click
        Check_menu_SamplingRate(sender)
    End Sub

    Private Sub MenuSR_sci_5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSR_sci_100.Click
        Check_menu_SamplingRate(sender)
    End Sub

    Private Sub MenuSR_sci_6_Click(ByVal sender As Object, ByVal e As EventArgs)
        Check_menu_SamplingRate(sender)
    End Sub

    ''' <summary>
    ''' Polls the device with "?" on m_CommPort directly, not through Read_LCIC_WIM. It returns the
    ''' reading formatted with gsCurResolutionFormat and left-padded with spaces, or "" when no
    ''' usable value is found.
    ''' </summary>
    Private Function Get_Weight_for_LED() As String
        Dim tmp_answ As String
        Dim A2D As Single

        ' Read out the ADC from Wim device
        m_CommPort.WriteCOM("?")
        Delay(50)
        m_CommPort.ReadCOM(cSR3000_B)
        tmp_answ = m_CommPort.InputStreamString
        Dim tmp2_answ As String = tmp_answ
        ' Transpl decimal symbols   ?
        If DecSym <> "." Then
            tmp_answ = tmp_answ.Replace(".", DecSym)
        End If
        A2D = 0 ' default answer if wrong resieved the string

        Dim ind = tmp_answ.IndexOf(vbCr)
        Dim ind3 = -1
        ' The value ends at a carriage return. A leading CR is dropped and the next CR ends the
        ' value. A first CR past index 10 ends it directly. A first CR at index 1 to 10 is taken
        ' as the end of a prefix. Example: in "OK" & vbCr & "1234567.89" & vbCr, the first CR is
        ' at 2, leaving text whose CR at index 10 ends the value 1234567.89.
        If ind = 0 Then
            tmp_answ = tmp_answ.Substring(1)
            ind = tmp_answ.IndexOf(vbCr)
        ElseIf ind > 10 Then

        ElseIf ind >= 0 Then
            tmp_answ = tmp_answ.Substring(ind + 1)
            ind3 = tmp_answ.IndexOf(vbCr)
            If ind3 >= 0 Then
                ' The second CR is used as the end only when it is at index 10 or more; otherwise
                ' no value is taken.
                If ind3 >= 10 Then
                    ind = ind3
                Else
                    ind = 0
                End If

            Else
                ind = 0
            End If
        End If

        ' No carriage return at all, or an end index of 0, returns an empty string.
        If ind > 0 Then
            tmp_answ = tmp_answ.Substring(0, ind)
            If (IsNumeric2(tmp_answ)) Then
                A2D = CSng(tmp_answ)
                tmp_answ = A2D.ToString(gsCurResolutionFormat)
                Dim tmp_st As String = ""
                Dim ln_str As Byte = tmp_answ.Length
                ' Padding brings strings of 7 characters or fewer up to 8: "12.5" gets four spaces
                ' and becomes "    12.5". Strings of 8 or more characters are left as they are.
                If (ln_str <= 7) Then tmp_st = New String(" "c, 8 - ln_str)
                tmp_answ = tmp_st & tmp_answ
            Else
                Return ""
            End If
        Else
            Return ""
        End If

        Return tmp_answ
    End Function

End Class
