' Drives the step-by-step load-cell calibration screen for one channel: skip handling, the check
' that a sampled weight plausibly matches the entered reference weight, and the count of how many
' calibration parameters differ between old and new values. CurStep is the shared state: Skip, key
' handling and Is_new_calibration each branch on it, and step 5 is where the change count decides
' whether Next is enabled. Helpers format packed date and time integers, advance a progress bar,
' grow the welcome form, and swap which label sets are shown for the current board. Most user
' actions first call ParamLockPW.Update_PW_Timeout and many log to the protocol.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Skip acts only in steps 3 and 4; in any other step the click is logged and nothing changes.
    ''' </summary>
    Private Sub btnSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSkip.Click
        Dim ua As Byte
        ParamLockPW.Update_PW_Timeout()
        GlobalConsts.Do_current_protocoll("Click 'Skip'")
        Select Case CurStep

            Case 3

                ' In step 3 the zero shown in LbLZeroA2D_LC becomes Zero_A2D_Final, so that text
                ' must hold an integer. The weight-entry controls are then enabled and the wizard
                ' moves to step 4.
                Zero_SkipTrue_NextFalse_Flag = True

                Zero_A2D_Final = CInt(LbLZeroA2D_LC.Text)
                Do_EnDis_able(LbLSpecifyWeight, txtSpecifyWeight, True)
                Do_EnDis_able(LbLClickWeight, btnReady, True)
                CurStep += 1
                btnNext.BackColor = System.Windows.Forms.Control.DefaultBackColor
                Show_Step_Number(CurStep)

            Case 4

                ' Step 4 does not advance CurStep. It restarts weight sampling from index 0 with a
                ' fresh start tick, clears the entered weight and records that the step was
                ' skipped rather than confirmed.
                Sample_Weight_A2D_Flag = True
                Sample_Weight_A2D_index = 0
                Sample_Weight_A2D_Start = GlobalConsts.GetTickCount()
                Sample_Weight_A2D_Flag = True
                txtSpecifyWeight.Text = ""
                Weight_defined_flag = Weight_defined_flag
                Weight_defined_flag = False
                Weight_SkipTrue_NextFalse_Flag = True
        End Select
    End Sub
    ''' <summary>
    ''' Returns how many calibration parameters differ between the stored old values and the new
    ''' ones, so 0 means nothing changed. Gen1_Lib2 = 1 takes the new gain and zero from this form's
    ''' results. Any other value takes them from the GlobalConsts library values and also checks the
    ''' REAL fields of the library form.
    ''' </summary>
    Public Function Is_new_calibration(ByVal Gen1_Lib2 As Integer) As Integer
        '
        Dim ibool As Integer
        '
        Dim sZeroG7 As String
        Dim sZeroG6 As String


        ' On any exception the error is logged and the count reached so far is returned. A
        ' non-numeric REAL text box is one such case.
        Try
            ibool = 0
            If Gen1_Lib2 = 1 Then
                dGain_new = CDbl(Gain_Final)
                iZeroA2D_new = Zero_A2D_Final
            Else
                dGain_new = CDbl(GlobalConsts.Library_Gain)
                iZeroA2D_new = GlobalConsts.Library_Zero_A2D
            End If

            ' The gain is compared only when the new gain, formatted with sZero7String, gives text
            ' other than sZero7String itself. If both gains are positive, they count as changed
            ' only when they differ by more than fMinDeltaGain. If either gain is zero or
            ' negative, they count as one change.
            sZeroG6 = dGain_old.ToString(sZero7String)
            sZeroG7 = dGain_new.ToString(sZero7String)
            If sZeroG7 <> sZero7String Then

                If dGain_old > 0 And dGain_new > 0 Then
                    If dGain_old <> dGain_new Then
                        If Math.Abs(dGain_old - dGain_new) > fMinDeltaGain Then
                            ibool += 1
                        Else

                        End If
                    End If
                Else
                    ibool += 1
                End If
            End If

            ' A new zero of 0 is treated as not set and is never counted.
            If iZeroA2D_new <> 0 Then
                If iZeroA2D_Old <> iZeroA2D_new Then
                    ibool += 1
                Else
                End If
            End If

            If (sCur_Calib_Name_old <> sCur_Calib_Name_New) Then
                ibool += 1
            End If
            If fCurMaximumLoad_old <> fCurMaximumLoad_new Then
                ibool += 1
            End If
            If fCurResolution_old <> fCurResolution_new Then
                ibool += 1
            End If
            If fCurLoadCellsCapacity_old <> fCurLoadCellsCapacity_new Then
                ibool += 1
                Else
                End If
            ' The load-cell mV/V source depends on the mode: fast digital calibration compares the
            ' typed values, otherwise the combo-box values.
            If ChkFast_digital_calibration.Checked Then
                If ftxtCurLoadCellmV_V_old <> ftxtCurLoadCellmV_V_new Then
                    ibool += 1
                Else

                End If
            Else
                If fcbxCurLoadCellmV_V_old <> fcbxCurLoadCellmV_V_new Then
                    ibool += 1
                End If
            End If

            If (sCur_Unit_old <> sCur_Unit_new) Then
                ibool += 1
            End If
            If (sCur_Calib_Serial_Number_Old <> sCur_Calib_Serial_Number_New) Then
                ibool += 1
            End If
            If (sCur_Board_Serial_Number_Old <> sCur_Board_Serial_Number_New) Then
                ibool += 1
            End If

            ' Library mode checks the REAL zero-balance and mV/V values only while the library
            ' form shows its REAL field.
            If Gen1_Lib2 = 2 Then
                If GlobalConsts.Lib_Calib_Form.txtZeroBalance_REAL.Visible Then
                    If fZeroBalance_REAL_New <> GlobalConsts.Lib_Calib_Form.fZeroBalance_REAL_Old Then
                        ibool += 1
                    End If
                    If fLoadCellmV_V_REAL_New <> _
                       GlobalConsts.Lib_Calib_Form.fLoadCellmV_V_REAL_old Then
                        ibool += 1
                    End If
                Else
                End If
            End If

            ' In fast digital mode the REAL text boxes are parsed with CSng and compared with the
            ' stored singles. Each mismatch adds one change.
            If ChkFast_digital_calibration.CheckState = CheckState.Checked Then
                If CSng(txtZeroBalance_REAL.Text) <> fZeroBalance_REAL Then
                    ibool += 1
                End If
                If CSng(txtLoadCellmV_V_REAL.Text) <> fLoadCellmV_V_REAL Then
                    ibool += 1
                End If
            End If

            ' Only generated calibration at step 5 touches the UI. Changes turn Next red and
            ' enable it, unless the label already holds the after-calibration text. With no
            ' changes Next is disabled and the label reports that nothing changed.
            If Gen1_Lib2 = 1 Then
                If CurStep = 5 Then
                    If ibool > 0 Then
                        If LbLNext.Text <> Messages.csAfterCalibration Then
                            btnNext.Enabled = True
                            btnNext.BackColor = Color.Red
                        End If
                    Else
                        btnNext.Enabled = False
                        'STEP 5
                        LbLNext.Text = Messages.cNo_Calibaration_Changes & "."


                        btnNext.BackColor = SystemColors.Control


                    End If
                End If
            End If


        Catch ex As Exception
            GlobalConsts.App_To_ErrorLogFile("sub:Is_new_calibration() ex=" & ex.Message, 0)
        End Try

        Return ibool
    End Function 'Is_new_calibration

    ''' <summary>
    ''' Decides whether the averaged A2D reading A2D_WGT_AVER can belong to the weight typed in
    ''' txtSpecifyWeight. It returns False with a message when the reading is still inside the zero
    ''' band or below it, and otherwise compares an estimated weight with a tolerance window.
    ''' </summary>
    Private Function Expected_Weight(ByVal A2D_WGT As Single) As Boolean

        Dim iMin As Integer
        Dim iMmax As Integer
        Dim Lab_weight As Single ' этикетка образца на контрольном грузе
        Dim Delta_Lab_weight As Single
        Dim Gained_Weight As Single
        Dim Gross_Ratio As Single

        ' The zero band is Zero_A2D_Final ± Delta_Zero_A2D. For example, zero 100000 and delta 500
        ' give [99500, 100500].
        iMin = Zero_A2D_Final - Delta_Zero_A2D
        iMmax = Zero_A2D_Final + Delta_Zero_A2D

        If (iMin <= A2D_WGT_AVER And A2D_WGT_AVER <= iMmax) Then
            ParamLockPW.Update_PW_Timeout()
            MessageBox.Show(Messages.cError_Still_Zero & _
            Messages.csZero_A2D_range & " [" & CStr(iMin) & ", " & CStr(iMmax) & "].)", Messages.cError_Still_Zero_Title, _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            ParamLockPW.Update_PW_Timeout()
            GlobalConsts.Do_current_protocoll( _
                                "Sub Expected__Weight  ->  MessageBox: " & Messages.cError_Still_Zero & _
                                Messages.csZero_A2D_range & " [" & CStr(iMin) & ", " & CStr(iMmax) & "].)")
            txtSpecifyWeight.Focus()
            btnReady.Enabled = False
            Return (False)
        End If
        ' A reading under the band's lower edge means the load produced a negative change from
        ' zero.
        If iMin > A2D_WGT_AVER Then
            ParamLockPW.Update_PW_Timeout()
            MessageBox.Show(Messages.cNegative_Weight & " [" & CStr(iMin) & ", " & CStr(iMmax) & "]", Messages.cNegative_Weight_Title, _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            ParamLockPW.Update_PW_Timeout()
            GlobalConsts.Do_current_protocoll( _
                                "Sub Expected__Weight  ->  MessageBox: " & Messages.cNegative_Weight & " [" & CStr(iMin) & ", " & CStr(iMmax) & "]")
            Return (False)
        End If

        ' The tolerance is 30% of the load-cell capacity around the entered weight, so both text
        ' boxes must parse as numbers.
        Lab_weight = Convert.ToSingle(txtSpecifyWeight.Text)
        Delta_Lab_weight = 0.3F * Convert.ToSingle(txtLoadCellsCapacity.Text)
        ' Worked example: zero 100000, average 200000 and capacity 1000 give a ratio of 100000 /
        ' 8288608 ≈ 0.01206 and an estimated weight of ≈ 12.06. An entered weight of 10 gives the
        ' window [-290, 310], so the result is True.
        Gross_Ratio = Convert.ToSingle(A2D_WGT_AVER - Zero_A2D_Final) / Convert.ToSingle(8388608 - Zero_A2D_Final)
        Gained_Weight = Gross_Ratio * CDbl(txtLoadCellsCapacity.Text)
        iMin = CInt(Lab_weight - Delta_Lab_weight)
        iMmax = CInt(Lab_weight + Delta_Lab_weight)
        ' btnReady turns green before the window test, whatever the result.
        btnReady.BackColor = System.Drawing.Color.Green
        If iMin <= Gained_Weight And Gained_Weight <= iMmax Then
            Return (True)
        Else
            Return (False)
        End If
    End Function 'Expected_Weight

    ''' <summary>
    ''' Converts a packed month-day-year integer into "MonthName d, 20yy" text. Values of 10000 or
    ''' less are returned as their plain digits.
    ''' </summary>
    Private Function Get_Date_as_Month_DD_Year(ByVal MMDDYY As Integer) As String
        ' * Slide 6 [For this slide and all future slides, the date should be in the form month_dd_yyyy]

        Dim ssssMMDDYY As String

        ssssMMDDYY = CStr(MMDDYY)
        If (MMDDYY > 10000) Then

            Dim iDay As Integer
            Dim iMonth As Integer
            Dim ip As Integer


            ' The split for 31524 is: iDay = 15 (digits 3–4 from the right), iMonth = 3 (the leading
            ' part), and year 2000 + 24 = 2024.
            iDay = CInt(Left_VB7((Right_VB7(ssssMMDDYY, 4)), 2))


            iMonth = CInt(MMDDYY / 10000)
            ' The last two digits are always read as a year in the 2000s.
            ip = CInt(2000 + CDbl(Right_VB7(ssssMMDDYY, 2)))
            ssssMMDDYY = MonthName(iMonth) & " " & iDay & ", " & CStr(ip)
        End If
        Return (ssssMMDDYY)
    End Function
    ''' <summary>
    ''' Formats a packed hour-minute integer as "HH:mm". For example, 945 gives "09:45" and 1530
    ''' gives "15:30".
    ''' </summary>
    Private Function Get_Time_as_HH_mm(ByVal HH_mm As Integer) As String

        Dim ssss As String
        Dim iMMmm As Integer
        Dim Min_n As Integer
        ssss = CStr(HH_mm)
        Try
            If (HH_mm > 100) Then

                iMMmm = CInt(Right_VB7(ssss, 2))


                Min_n = Int(CDbl(ssss) / 100)

                ssss = Min_n.ToString("00") & ":" & iMMmm.ToString("00")

            Else
                ' Values up to 100 go through integer division and Mod. For example, 5 gives
                ' "00:05" and 100 gives "01:00".
                ssss = (HH_mm \ 100).ToString("00") & ":" & (HH_mm Mod 100).ToString("00")
            End If
        Catch ex As Exception
            Stop
        End Try
        Return (ssss)
    End Function
    ''' <summary>
    ''' Each call adds 10 to the shared GlobalConsts.ProgressCounter and then pauses via
    ''' GlobalConsts.Delay(500).
    ''' </summary>
    Public Sub Do_ProgressBar1()

        GlobalConsts.ProgressCounter += 10
        ' Only the displayed value is capped at Maximum; the counter itself keeps growing.
        If GlobalConsts.ProgressCounter > ProgressBar1.Maximum Then
            ProgressBar1.Value = ProgressBar1.Maximum
        Else
            ProgressBar1.Value = GlobalConsts.ProgressCounter
        End If

        GlobalConsts.Delay(500)
    End Sub

    ''' <summary>
    ''' Builds the suspected-weight warning from five message fragments. It includes the capacity
    ''' and the expected weight with the unit from Cbx_Unit, proc followed by " %", and xx2 with two
    ''' decimals.
    ''' </summary>
    Public Function Get_Warning_Suspected_Weight(ByVal xx2 As Single, ByVal proc As Single) As String
        Dim ret As String
        Dim LoadCellsCap As String
        Dim ExpectedWeight As String
        LoadCellsCap = txtLoadCellsCapacity.Text & " " & Cbx_Unit.Text
        ExpectedWeight = txtSpecifyWeight.Text & " " & Cbx_Unit.Text
        Try
            ret = Messages.cWarning_Suspected_Weight1 & LoadCellsCap & _
                    Messages.cWarning_Suspected_Weight2 & proc.ToString & " %" & _
                    Messages.cWarning_Suspected_Weight3 & xx2.ToString("0.00") & " " & _
                    Cbx_Unit.Text & Messages.cWarning_Suspected_Weight4 & ExpectedWeight & _
                    Messages.cWarning_Suspected_Weight5
        Catch ex As Exception
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Grows the welcome form in steps of k while the wizard is at step 1 or earlier. In later
    ''' steps it returns without doing anything.
    ''' </summary>
    Private Sub ChangeFormSize(ByVal frm As frmWelcome, ByVal k As Integer)
        Dim a As Integer
        Dim Step_change As Single

        Step_change = 1.02
        If CurStep <= 1 Then
            a = CInt(k / 25)
            a = k
            Try
                If a = 2 Then
                    frm.ProgressBar1.Visible = True
                End If

                ' LbLAutoSize0 is set to the longer of a fixed sentence and gsFirst_WarningMaxStr.
                ' Its width is the threshold that decides when the form is large enough for the
                ' warning.
                frm.LbLAutoSize0.Font = New Font("Microsoft Sans Serif", 11, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))
                frm.LbLAutoSize0.Text = "* The current calibration (= the calibration that  resides on"
                If GlobalConsts.gsFirst_WarningMaxStr.Length > frm.LbLAutoSize0.Text.Length Then
                    frm.LbLAutoSize0.Text = GlobalConsts.gsFirst_WarningMaxStr
                End If

                Dim t As String
                t = frm.LbLWelcome.Text

                Dim Ratio As Single
                ' Ratio scales the growth by the start aspect. For example, 400×200 gives Ratio
                ' 20, so k = 3 adds 177 to the width and 120 to the height, and the autosize font
                ' becomes 14 + 6 = 18 pt.
                Ratio = 10 * fStarWelcomeWidth / fStarWelcomeHeight

                If frm.LbLWelcome.Visible = False Then
                    frm.Width = fStarWelcomeWidth + 2.95 * k * Ratio
                    frm.Height = fStarWelcomeHeight + 2.0 * k * Ratio

                    frm.LbLAutosize.Font = New Font("Microsoft Sans Serif", 12 + 2 * k, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))
                    frm.Do_Labels()
                    frm.Refresh()
                    ' Once the welcome label is wider than the threshold label, the intro labels
                    ' are hidden. The first warning replaces them, with the progress bar placed
                    ' directly under it. Because LbLWelcome is now visible, later calls make no
                    ' further size changes.
                    If frm.LbLWelcome.Width > frm.LbLAutoSize0.Width Then
                        frm.LbL_ELRELIO_WIM.Visible = False
                        frm.LbLWelcomTo.Visible = False
                        frm.LbLCalib.Visible = False
                        frm.LBLClick.Visible = False
                        frm.LBLFoot.Visible = False
                        frm.LbLWelcome.Text = GlobalConsts.gsFirst_Warning
                        frm.LbLWelcome.Visible = True
                        frm.ProgressBar1.Top = frm.LbLWelcome.Top + frm.LbLWelcome.Height
                        frm.ProgressBar1.Left = frm.LbLWelcome.Left
                        frm.ProgressBar1.Width = frm.LbLWelcome.Width
                        frm.LbLWelcome.Font = New Font("Microsoft Sans Serif", 11, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))
                        frm.LbLWelcome.BackColor = Color_Data_Changed
                        frm.LbLWelcome.ForeColor = System.Drawing.Color.Black
                        frm.Refresh()

                        Dim gyh As Single
                        Dim htt As Integer
                        gyh = frm.LbLWelcome.Font.GetHeight()
                        htt = frm.LbLWelcome.Font.Height
                    End If
                End If
            Catch ex As Exception
            End Try
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' FT selects which label set the board summary shows. True shows zero, efficiency and serial
    ''' number. False shows load-cell mV/V, capacity, maximum load and resolution.
    ''' </summary>
    Private Sub Init_Current_Board_Parameteters2(ByVal FT As Boolean)

        Dim ua As Single
        Dim MoveL_ast As Single
        Dim TT As Integer
        Dim NewWidth As Single

        ' The last-calibration group is always half the form's width.
        NewWidth = CSng(Me.Width * 0.5)

        TT = LbLZeroA2D_C_LC.Left

        GrLastCalibration.Width = NewWidth

        LbLZeroA2D_C_LC.Visible = FT
        LbLZeroA2D_LC.Visible = FT
        LbLCalibEfficiencyOld.Visible = FT
        lbLCalib_EfficiencyDold.Visible = FT
        LBLCalib_SerialNumber.Visible = FT
        LbLSerialNumberD.Visible = FT

        LbLLoadCellmV_V_S1.Visible = Not FT
        LbLLoadCellmV_V_S1_D.Visible = Not FT

        LbLLoadCellsCapacity_S1.Visible = Not FT
        LbLLoadCellsCapacity_S1_D.Visible = Not FT

        LbLMaximumLoad_S1.Visible = Not FT
        LbLMaximumLoad_S1_D.Visible = Not FT

        LbLResolution_S1.Visible = Not FT
        LbLResolution_S1_D_unit.Visible = Not FT

        ' The serial-number labels always take the resolution labels' position, so the two sets
        ' share one slot.
        LBLCalib_SerialNumber.Top = LbLResolution_S1.Top
        LBLCalib_SerialNumber.Left = LbLResolution_S1.Left


        LbLSerialNumberD.Top = LbLResolution_S1_D_unit.Top
        LbLSerialNumberD.Left = LbLResolution_S1_D_unit.Left

        ' With FT False, the load-cell captions take the slots of the hidden zero, gain and
        ' efficiency labels. Their values are right-aligned to the right edge of LbLDate.
        If Not FT Then
            LbLLoadCellmV_V_S1.Top = LbLZeroA2D_C_LC.Top
            LbLLoadCellmV_V_S1_D.Top = LbLZeroA2D_C_LC.Top
            LbLLoadCellmV_V_S1.Left = LbLZeroA2D_C_LC.Left
            MoveL_ast = LbLLoadCellmV_V_S1.Left + LbLLoadCellmV_V_S1.Width
            MoveL_ast += 160
            MoveL_ast = LbLDate.Left + LbLDate.Width
            LbLLoadCellmV_V_S1_D.Left = MoveL_ast - LbLLoadCellmV_V_S1_D.Width

            LbLLoadCellsCapacity_S1.Top = LbLGainStep1Capt.Top
            LbLLoadCellsCapacity_S1_D.Top = LbLGainStep1Val.Top
            LbLLoadCellsCapacity_S1.Left = LbLGainStep1Capt.Left
            LbLLoadCellsCapacity_S1_D.Left = LbLDate.Left

            LbLLoadCellsCapacity_S1_D.Left = MoveL_ast - _
                LbLLoadCellsCapacity_S1_D.Width

            LbLMaximumLoad_S1.Top = LbLCalibEfficiencyOld.Top
            LbLMaximumLoad_S1_D.Top = lbLCalib_EfficiencyDold.Top

            LbLMaximumLoad_S1.Left = LbLCalibEfficiencyOld.Left
            LbLMaximumLoad_S1_D.Left = MoveL_ast - LbLMaximumLoad_S1_D.Width

        End If
    End Sub
    ''' <summary>
    ''' Shows one label pair or the other, chosen by FT, and puts the load-cell caption where the
    ''' zero/gain caption is. Its value label starts at the right edge of that caption.
    ''' </summary>
    Private Sub L_ocate(ByVal ZeroGain As Label, ByVal LoadCell As Label, _
                        ByVal ZeroGain_d As Label, ByVal LoadCell_d As Label, ByVal FT As Boolean)
        ZeroGain.Visible = FT
        ZeroGain_d.Visible = FT

        LoadCell.Visible = Not FT
        LoadCell_d.Visible = Not FT

        LoadCell.Top = ZeroGain.Top
        LoadCell.Left = ZeroGain.Left
        LoadCell_d.Top = ZeroGain_d.Top
        LoadCell_d.Left = ZeroGain.Left + ZeroGain.Width
    End Sub

    ''' <summary>
    ''' Enter anywhere on the form moves focus to btnReady, but only while it is enabled.
    ''' </summary>
    Private Sub frm_LCIC_WIM_CALIB_KeyPress(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        If e.KeyChar = Convert.ToChar(13) Then
            If btnReady.Enabled Then btnReady.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The order of the branches matters: Alt enables hot keys, and Ctrl+Shift+A is tested before
    ''' the plain Ctrl keys, so it never reaches the Ctrl key cases.
    ''' </summary>
    Private Sub Control_KeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        ParamLockPW.Update_PW_Timeout()
        Dim ua As System.Windows.Forms.Keys

        Dim mbxR As DialogResult
        Dim IsVisible As Boolean

        If e.Alt Then
            Make_Hot_Keys(True)
        ElseIf e.Control And _
               e.Shift And _
                e.KeyCode = Keys.A Then

            ' The board can be found through the application only when Allow_Find_Board_Using_AppL
            ' allows it. Firmware versions 3116–3999 and 1220–1999 always qualify; any other
            ' version qualifies only if the parameter-lock version flag is off.
            Flag_Allow_Find_Board_Using_AppL = _
                Allow_Find_Board_Using_AppL() '

            If Flag_Allow_Find_Board_Using_AppL Then
                If ((iCard_version_EX >= 3116) And (iCard_version_EX < 4000)) Or _
                        ((iCard_version_EX >= 1220) And (iCard_version_EX < 2000))  _
                           Then ' Allows Find board using Application to Board LCIC4-1220-08
                    Flag_Version_APPL = True
                Else
                    Flag_Version_APPL = Not (ParamLockPW.FLag_Version_Before_Param_Locked)
                End If

                If Flag_Version_APPL Then
                    lblErrMessage.Text = "APPL----"
                    lblErrMessage.Visible = True
                    Flag_Apllication_Send_to_board_Hello = True
                End If

            End If
        ElseIf e.Control _
            Then
            Select Case e.KeyCode
                Case Keys.P
                    ' Ctrl+P opens the password form only in lock status 3. If that changes the
                    ' status to 2, the text boxes are enabled and handling ends here.
                    If ParamLockPW.iPARAM_LOCK_Status = 3 Then
                        Show__Password__Form()
                        If ParamLockPW.iPARAM_LOCK_Status = 2 Then
                            Do_txt_enabled(True)
                            Exit Sub
                        End If
                    End If
                Case Keys.L
                    CommonMessages.Do_CTRL_L(btnLang, lblErrMessage)
                    btnLang.Location = New Point(ClientSize.Width - btnLang.Width, ClientSize.Height - btnLang.Height)
                Case Keys.O

                ' Ctrl+E asks for confirmation with Cancel as the default. OK stops A2D sampling,
                ' closes the nonlinear adjustment form if it is open and reruns Calib_ACtivate for
                ' a new channel choice.
                Case Keys.E
                    mbxR = MessageBox.Show("Current channel is " & GlobalConsts.giCurChan & ". " & _
                                    "Click 'Ok' to select another channel.", CommonMessages.cAttention, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, _
                                                MessageBoxDefaultButton.Button2)

                    If mbxR = DialogResult.OK Then
                        A2D_WGT_Flag = False
                        Activated_form_Flag = False
                        IsVisible = GlobalConsts.zast2.Visible
                        If FlagOpenNonLinearScaleAdjustment Then
                            frm_NonLinearScaleAdjustment.Dispose()
                            FlagOpenNonLinearScaleAdjustment = False
                        End If
                        Calib_ACtivate()

                    End If
                Case Keys.D1
                    Show_Selected_Channel(1)
                Case Keys.D2
                    Show_Selected_Channel(2)
                Case Keys.D3
                    Show_Selected_Channel(3)
                Case Keys.D4
                    Show_Selected_Channel(4)

            End Select

            If CurStep > 1 And CurStep < 5 Then
                Exit Sub
            End If
            If e.Control Then
                If e.KeyCode = Keys.I Then
                    Do_CTRL_I_switch_Step1(Control_I)
                    Control_I = Not Control_I
                    If CurStep = 5 Then
                        GrNewCalibration.Visible = Control_I
                    End If
                    If btnSuspendResume.Visible Then
                        If btnSuspendResume.Text = CommonMessages.csResume Then
                            ParamLockPW.Update_PW_Timeout()
                            MessageBox.Show(Messages.TheBoardIsInStatus, CommonMessages.cAttention, MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                            ParamLockPW.Update_PW_Timeout()
                        Else
                            btnSuspendResume.Visible = False
                        End If
                    Else
                        btnSuspendResume.Visible = Control_I
                    End If
                Else
                    ' At step 5 with a serial number set, Ctrl+S toggles the serial-number board
                    ' setup and turns off simulated calibration. At other steps the serial-number
                    ' group is hidden.
                    If CurStep = 5 Then
                        If Set_Serial_Number() Then
                            If e.KeyCode = Keys.S Then
                                Init_Board_For_Seral_number(Not Control_S)
                                ChkSIM_CALIB.Checked = False
                                txtLoadCellOutput_SIM.Visible = False
                                LbLLoadCellOutput_SIM.Visible = False
                                Control_S = Not Control_S
                            Else
                            End If
                        End If
                    Else
                        Gr_SerialNumber.Visible = False
                    End If
                End If
            End If
        End If
    End Sub 'Control_KeyUp
End Class
