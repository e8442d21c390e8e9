' Drives fast digital calibration of a load-cell channel through register-style read and write
' commands to a board. Read_SIM_CALIBRATION loads the board's reference values (registers 31 and
' 34–37) and its last real values (22, 21, 26) into form fields and "_Old" snapshots. The
' fast-calibration checkbox handlers swap the UI between typed real values and the load-cell combo
' box. Do_CALIBEASY_Part1of2 derives a new gain and zero A2D from the reference and real values,
' and Do_CALIBEASY_Part2of2 writes back only what differs from the snapshots, so the read runs
' before both and part 1 before part 2.
Option Strict Off
Option Explicit On
Imports NineRays.Win.Widgets
Imports SDMan
Partial Public Class frm_LCIC_4CH_CALIB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Register 31 decides whether fast calibration is offered at all: a board-default marker or a
    ''' numeric value outside 0.5–3 hides the checkbox and stops before any other register is read.
    ''' Later replies pass through Get_Float_Value_from_board, whose failure results all contain
    ''' "--". A failure in 31, 34, 35, 36 or 37 jumps to the shared labels at the end, which still
    ''' enable the interface; failures in 22, 21 and 26 only blank their fields and reading
    ''' continues.
    ''' </summary>
    Public Sub Read_SIM_CALIBRATION()
        Dim DataToReturn As String
        Read_LCIC_WIM3("R31" & vbCr, "31", LBLWork, "0.000", DataToReturn)
        If DataToReturn.IndexOf(csBoardDefaultValue) >= 0 Then
            Do_Interface_ForSIM_CALIBRATION(False)
            Exit Sub
        End If
        Dim fa2D As Double
        ' A non-numeric reply skips the range test below and is caught next as "---" by
        ' Get_Float_Value_from_board, which jumps to the end.
        If IsNumeric2(DataToReturn) Then fa2D = CDbl(DataToReturn)
        'fa2D = A2D value
        If IsNumeric2(DataToReturn) AndAlso (fa2D < 0.5 Or fa2D > 3) Then
            Do_Interface_ForSIM_CALIBRATION(False)
            Exit Sub
        End If
        Dim sA2D As String = Get_Float_Value_from_board(DataToReturn)
        If sA2D.IndexOf("--") < 0 Then
            ' The one reply feeds the text field, fLoadCellOutput_SIM and the mV/V snapshot.
            txtCL_mV_V_SIM_Text = CStr(System.Convert.ToDouble(sA2D))
            fLoadCellOutput_SIM = CSng(System.Convert.ToDouble(sA2D))
            ftxtCurLoadCellmV_V_old = CSng(System.Convert.ToDouble(sA2D))
            txtLoadCellOutput_SIM.Text = CStr(ftxtCurLoadCellmV_V_old)
        Else
            ' With no usable reference output the field falls back to 1.111 and all remaining
            ' reads are skipped.
            txtLoadCellOutput_SIM.Text = CStr(1.111)
            fLoadCellOutput_SIM = 1.111
            GoTo A2D_SIM_Skipped
        End If

        Read_LCIC_WIM3("R34" & vbCr, "34", LBLWork, sResolution_Format, DataToReturn)
        sA2D = Get_Float_Value_from_board(DataToReturn)
        If sA2D.IndexOf("--") < 0 Then
            txtMaximumLoad_SIM_Text = CStr(System.Convert.ToDouble(sA2D))
        Else
            GoTo MaximumLoadSkipped
        End If

        Dim iResolution As Integer
        Read_LCIC_WIM3("R35" & vbCr, "35", LBLWork, "00", DataToReturn)
        sA2D = Get_Float_Value_from_board(DataToReturn)
        If sA2D.IndexOf("--") < 0 Then
            ' The board holds an index, not a resolution; ResolutionCalib turns it into the text
            ' that Do_CALIBEASY_Part1of2 later parses.
            iResolution = CInt(System.Convert.ToDouble(sA2D))
            txtResolution_SIM_Text = ResolutionCalib(iResolution)
        Else
            GoTo Resolution_Skipped
        End If

        Read_LCIC_WIM3("R36" & vbCr, "36", LBLWork, "00", DataToReturn)
        sA2D = Get_Float_Value_from_board(DataToReturn)
        If sA2D.IndexOf("--") < 0 Then
            txtZIRO_A2D_SIM_Text = CStr(System.Convert.ToDouble(sA2D))
            ' iZERO_A2D_REAL_old is the snapshot Do_CALIBEASY_Part2of2 compares with before
            ' rewriting the zero A2D.
            iZERO_A2D_REAL_old = CInt(txtZIRO_A2D_SIM_Text)
        Else
            GoTo ZIRO_A2D_SIM_Skipped
        End If

        Read_LCIC_WIM3("R37" & vbCr, "37", LBLWork, "00", DataToReturn)
        sA2D = Get_Float_Value_from_board(DataToReturn)
        If sA2D.IndexOf("--") < 0 Then
            txtGAIN_SIM_Text = CStr(System.Convert.ToDouble(sA2D))
            ' txtGAIN_Text_Old is the snapshot Do_CALIBEASY_Part2of2 compares with Gain_Final
            ' before writing the gain.
            txtGAIN_Text_Old = CSng(txtGAIN_SIM_Text)
        Else
            GoTo GAIN_SIM_Skipped
        End If

        Read_LCIC_WIM3("R22" & vbCr, "22", LbLLastTypeCalib, "0.00", DataToReturn)
        sA2D = Get_Float_Value_from_board(DataToReturn)
        ' The caption is reset first, so only a type-22 reply replaces it.
        GrLastCalibration.Text = GrLastCalibration_Text
        If sA2D.IndexOf("--") < 0 Then
            LbLLastTypeCalib.Text = System.Convert.ToDouble(sA2D).ToString("0")
            ' With Option Strict Off the label text is compared numerically; this branch only runs
            ' after a numeric reply, so the conversion succeeds.
            If LbLLastTypeCalib.Text = 22 Then
                GrLastCalibration.Text = csLastFastDigitalCalibration
                LbLLoadCellmV_V_S1_D.Text = txtCL_mV_V_Text & "  " & LbLmV_V.Text
            Else
                If LbLLastTypeCalib.Text = 22 Then
                    GrLastCalibration.Text = csLastFastDigitalCalibration
                Else
                End If
            End If
        Else
            LbLLastTypeCalib.Text = "<=>"
        End If

        ' "<=>" is tested first because comparing that text numerically with 11 would throw. Type
        ' 11 also clears both real fields.
        If LbLLastTypeCalib.Text = "<=>" Then
            txtLoadCellmV_V_REAL.Text = ""
            txtZeroBalance_REAL.Text = ""
        Else
            If LbLLastTypeCalib.Text = 11 Then
                txtLoadCellmV_V_REAL.Text = ""
                txtZeroBalance_REAL.Text = ""
            Else
            End If
        End If
        Read_LCIC_WIM3("R21" & vbCr, "21", LbLCounterD, "0.00", DataToReturn)
        sA2D = Get_Float_Value_from_board(DataToReturn)
        If sA2D.IndexOf("--") < 0 Then
            txtCL_mV_V_Text = CStr(System.Convert.ToDouble(sA2D))
            txtLoadCellmV_V_REAL.Text = txtCL_mV_V_Text
            ' The mV/V goes to fLoadCellmV_V_REAL either way; only type 22 checks the box and sets
            ' all three mV/V snapshots, which later change checks compare against.
            If IsNumeric2(LbLLastTypeCalib.Text) Then
                If LbLLastTypeCalib.Text = 22 Then
                    ChkFast_digital_calibration.Checked = True
                    LbLLoadCellmV_V_S1_D.Text = txtCL_mV_V_Text & "  " & LbLmV_V.Text
                    fLoadCellmV_V_REAL = CSng(txtCL_mV_V_Text)
                    txtLoadCellmV_V_REAL.BackColor = Color.White
                    ftxtCurLoadCellmV_V_old = fLoadCellmV_V_REAL
                    ftxtCurLoadCellmV_V_new = fLoadCellmV_V_REAL
                    fLoadCellmV_V_REAL_Old = fLoadCellmV_V_REAL
                Else
                    fLoadCellmV_V_REAL = CSng(txtCL_mV_V_Text)
                    ChkFast_digital_calibration.Checked = False
                End If
            Else
            End If
        Else
            txtLoadCellmV_V_REAL.Text = ""
        End If

        Read_LCIC_WIM3("R26" & vbCr, "26", LbLCounterD, "0.00", DataToReturn)
        sA2D = Get_Float_Value_from_board(DataToReturn)
        If sA2D.IndexOf("--") < 0 Then
            txtZeroBalance_Text = CStr(System.Convert.ToDouble(sA2D))
            txtZeroBalance_REAL.Text = txtZeroBalance_Text
            ' fZeroBalance_REAL_Old is the snapshot Do_CALIBEASY_Part2of2 compares with before
            ' writing register 26.
            fZeroBalance_REAL = CSng(txtZeroBalance_Text)
            fZeroBalance_REAL_Old = CSng(fZeroBalance_REAL)
            txtZeroBalance_REAL.BackColor = Color.White
        Else
            txtZeroBalance_REAL.Text = ""
        End If

A2D_SIM_Skipped:
MaximumLoadSkipped:
Resolution_Skipped:
ZIRO_A2D_SIM_Skipped:
GAIN_SIM_Skipped:
        ' All five skip labels land here, so even a partial read leaves fast calibration allowed
        ' and the checkbox shown, with btnNext disabled.
        Flag_IMS_allows_FastDigCalib = True
        Do_Interface_ForSIM_CALIBRATION(True)
        btnNext.Enabled = False
    End Sub

    ''' <summary>
    ''' FT only controls the checkbox; the other controls follow its current Checked state, so a
    ''' hidden but checked box still shows the real-value fields.
    ''' </summary>
    Public Sub Do_Interface_ForSIM_CALIBRATION(ByVal FT As Boolean)
        ChkFast_digital_calibration.Visible = FT
        LbLZeroBalance.Visible = ChkFast_digital_calibration.Checked
        txtZeroBalance_REAL.Visible = ChkFast_digital_calibration.Checked
        txtLoadCellmV_V_REAL.Visible = ChkFast_digital_calibration.Checked
        CbxLoadCellmV_V.Visible = Not (ChkFast_digital_calibration.Checked)
    End Sub


    ''' <summary>
    ''' Show_Msgbx True comes from the user click handler; False applies the same layout silently.
    ''' Answering No resets the checkbox and leaves before any layout change or Do_GrSteps2.
    ''' </summary>
    Public Sub ChkFast_digital_calibration____Click(ByVal Show_Msgbx As Boolean)
        Dim iResponse As System.Windows.Forms.DialogResult
        Dim msg As String = "DlgTextCheck"
        Dim msg1 As String = "DlgTextUnCheck"
        Try
            If ChkFast_digital_calibration.Checked = True Then
                If Show_Msgbx = True Then
                    msg = FDC_chekText1 & vbNewLine
                    msg = msg & FDC_chekText2 & vbNewLine
                    msg = msg & FDC_chekText3 & vbNewLine
                    msg = msg & FDC_chekText4 & vbNewLine
                    msg = msg & FDC_chekText5 & vbNewLine
                    msg = msg & FDC_chekText6 & vbNewLine
                    msg = msg & FDC_chekText7 & vbNewLine
                    msg = msg & FDC_chekText8 & vbNewLine & vbNewLine
                    msg = msg & FDC_chekText9 & vbNewLine

                    iResponse = MessageBox.Show(msg, CommonMessages.cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)

                    If iResponse = System.Windows.Forms.DialogResult.No Then
                        ChkFast_digital_calibration.Checked = False
                        Exit Sub
                    End If
                Else
                End If
                CbxLoadCellmV_V.Visible = False
                ShowFastCalibParam(True)
                ' The real mV/V text box takes the combo box's place on the form.
                txtLoadCellmV_V_REAL.Top = CbxLoadCellmV_V.Top
                txtLoadCellmV_V_REAL.Left = CbxLoadCellmV_V.Left
                Flag_Vibration_for_txt_OutputLoadcell = True
                ' Status ciFlag_StartZeroNLSAStatus clears both real fields, marks them yellow and
                ' keeps btnNext disabled. Otherwise btnNext is enabled only if a field differs
                ' from the value loaded from the board: zero balance "0.5" loaded and still "0.5",
                ' with mV/V unchanged, leaves it disabled.
                If LbLLastTypeCalib.Text = CStr(ciFlag_StartZeroNLSAStatus) Then
                    txtZeroBalance_REAL.Text = ""
                    txtLoadCellmV_V_REAL.Text = ""
                    txtZeroBalance_REAL.BackColor = System.Drawing.Color.Yellow
                    txtLoadCellmV_V_REAL.BackColor = System.Drawing.Color.Yellow
                    ChkFast_digital_calibration.Enabled = True
                    btnNext.Enabled = False
                Else
                    If txtZeroBalance_Text = txtZeroBalance_REAL.Text And txtLoadCellmV_V_REAL.Text = txtCL_mV_V_Text Then
                        btnNext.Enabled = False
                    Else
                        btnNext.Enabled = True
                    End If
                End If
                btnNext.Text = btnNextSave2Board_Text
                LbLNext.Text = PlsSpecAllParam
                toolTip_Big.SetToolTip(ChkFast_digital_calibration, TipUncheckTomakeManualcalibration)
                If LbLLastTypeCalib.Text = CStr(ciFlag_StartZeroNLSAStatus) Then
                End If
            Else
                If Show_Msgbx = True Then
                    msg1 = FDCunchekText1
                    msg1 = msg1 & FDCunchekText2 & vbNewLine
                    msg1 = msg1 & FDCunchekText3 & vbNewLine
                    msg1 = msg1 & FDCunchekText4 & vbNewLine & vbNewLine
                    msg1 = msg1 & FDCunchekText5 & vbNewLine
                    iResponse = MessageBox.Show(msg1, CommonMessages.cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                    If iResponse = System.Windows.Forms.DialogResult.No Then
                        ChkFast_digital_calibration.Checked = True
                        Exit Sub
                    End If
                Else
                End If
                ' Unchecking restores the combo box and the default next-button caption and color.
                ShowFastCalibParam(False)
                CbxLoadCellmV_V.Visible = True
                btnNext.Enabled = True
                btnNext.Text = btnNext_Text
                btnNext.BackColor = btnCancel.BackColor
                btnNext.Refresh()
                LbLNext.Text = cNext1
                toolTip_Big.SetToolTip(ChkFast_digital_calibration, TipCheckTomakeManualcalibration)
                Flag_Vibration_for_txt_OutputLoadcell = False
                ' Under the same status an empty mV/V field is given 1.
                If LbLLastTypeCalib.Text = CStr(ciFlag_StartZeroNLSAStatus) Then
                    If txtLoadCellmV_V_REAL.Text = "" Then txtLoadCellmV_V_REAL.Text = 1
                End If
            End If
            Do_GrSteps2()
        Catch ex As Exception
            Stop
        End Try
    End Sub

    ''' <summary>
    ''' Writes the reference set in a fixed register order, each command being "W", the register
    ''' number, CR, value, CR, with the register number also passed separately. The checkbox is
    ''' green while writing and then takes the serial-number group's color. ProgressCounter, the
    ''' counter Show_ProgressBar advances, is zeroed first.
    ''' </summary>
    Public Sub Do_CALIB_SIM(ByVal Progress_Bar1 As System.Windows.Forms.ProgressBar)
        Dim fCurLoadCellOutput As Single = 0
        Dim DataToReturn As String
        ProgressCounter = 0
        ChkSIM_CALIB.BackColor = Color.Green
        fCurLoadCellOutput = CSng(txtLoadCellOutput_SIM.Text)
        Write_LCIC_WIM_6("W31" & vbCr & fCurLoadCellOutput.ToString("0.000") & vbCr, "31", txtLoadCellOutput_SIM, "0.000", DataToReturn, Progress_Bar1)

        ' The unit is sent as its position in Cbx_Unit's items; a unit not in the list gives
        ' IndexOf -1, and "-1" is sent.
        Write_LCIC_WIM_6("W32" & vbCr & Cbx_Unit.Items.IndexOf(sCur_Unit_new).ToString & vbCr, "32", LBLWork, "0", DataToReturn, Progress_Bar1)

        Write_LCIC_WIM_6("W33" & vbCr & CStr(fCurLoadCellsCapacity_new.ToString("0.0000")) & vbCr, "33", txtLoadCellsCapacity, sResolution_Format, DataToReturn, Progress_Bar1)


        Write_LCIC_WIM_6("W34" & vbCr & CStr(fCurMaximumLoad_new.ToString("0.0000")) & vbCr, "34", txtMaximumLoad, sResolution_Format, DataToReturn, Progress_Bar1)

        ' Resolution goes as an index, matching how Read_SIM_CALIBRATION maps register 35 back
        ' with ResolutionCalib.
        Write_LCIC_WIM_6("W35" & vbCr & CStr(Get_Resolution_Index(fCurResolution_new)) & vbCr, "35", LBLWork, "00", DataToReturn, Progress_Bar1)

        Write_LCIC_WIM_6("W36" & vbCr & Zero_A2D_Final.ToString & vbCr, "36", LbLZeroZeroA2D, "00000000", DataToReturn, Progress_Bar1)
        Write_LCIC_WIM_6("W37" & vbCr & Gain_Final & vbCr, "37", LBLWork, "0.0000000000", DataToReturn, Progress_Bar1)
        Write_LCIC_WIM_6("W38" & vbCr & fNew_Date_calib.ToString("000000") & vbCr, "38", LBLWork, "000000", DataToReturn, Progress_Bar1)
        Write_LCIC_WIM_6("W39" & vbCr & SimNext_calib_counter & vbCr, "39", LbLCounterD, "000000", DataToReturn, Progress_Bar1)
        Write_LCIC_WIM_6("W41" & vbCr & fNew_Time_calib.ToString("0000") & vbCr, "41", LBLWork, "000000", DataToReturn, Progress_Bar1)
        ChkSIM_CALIB.BackColor = Gr_SerialNumber.BackColor
    End Sub

    ''' <summary>
    ''' On the first click (iCTRL_S_Counter 0) the label text and next-button state are saved; later
    ''' clicks restore the label from that copy before the rest overrides it. A checked box always
    ''' ends with an empty simulated-output field and btnNext disabled; unchecked leaves btnNext as
    ''' set by the iFlag_Calib_Param_Changed test.
    ''' </summary>
    Private Sub ChkSIM_CALIB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSIM_CALIB.Click
        Dim bChkSIM_CALIB_Checked As Boolean = ChkSIM_CALIB.Checked
        If bChkSIM_CALIB_Checked = True Then
            Show_Step_5()
            btnNext.Enabled = bChkSIM_CALIB_Checked

            If AfterCalibration_flag = True Then
                AfterCalibration_flag = False
            End If
        Else
            btnNext.Enabled = btnNext.Enabled
            LbLNext.Text = LbLNext__Text
        End If

        If iCTRL_S_Counter = 0 Then
            LbLNext__Text = LbLNext.Text
            btnNext_Enabled = btnNext.Enabled
        Else
            LbLNext.Text = LbLNext__Text
        End If
        iCTRL_S_Counter = iCTRL_S_Counter + 1
        ' With no recorded parameter change the next button follows the checkbox and the label
        ' reports no changes; otherwise the label depends on whether the parameter-lock password
        ' was entered.
        If iFlag_Calib_Param_Changed <= 0 Then
            btnNext.Enabled = bChkSIM_CALIB_Checked
            LbLNext.Text = cNo_Calibaration_Changes & "."
        Else
            btnNext.Enabled = True
            If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True Then
                LbLNext.Text = cNext5
            Else
                LbLNext.Text = cNext5_NO_PW
            End If
        End If
        txtLoadCellOutput_SIM.Visible = bChkSIM_CALIB_Checked
        LbLLoadCellOutput_SIM.Visible = bChkSIM_CALIB_Checked
        LbLmV_V.Visible = Not bChkSIM_CALIB_Checked
        LbLLoadCellmV_V.Visible = Not bChkSIM_CALIB_Checked
        CbxLoadCellmV_V.Visible = Not bChkSIM_CALIB_Checked

        If bChkSIM_CALIB_Checked = True Then
            txtLoadCellOutput_SIM.Text = ""
            btnNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Text set while Activated_form_Flag is False is ignored; afterwards it goes to
    ''' Txt_box_Changed with the field's limits and fLoadCellmV_V_REAL, and the next-button state is
    ''' rechecked.
    ''' </summary>
    Private Sub txtLoadCellmV_V_REAL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLoadCellmV_V_REAL.TextChanged
        If Activated_form_Flag = False Then Exit Sub
        Txt_box_Changed(sender, fLoadCellmV_V_REAL_Min, fLoadCellmV_V_REAL_Max, fLoadCellmV_V_REAL)
        Do_btnNext_Disabled()
    End Sub

    ''' <summary>
    ''' Steps by 10 on ProgressCounter, not on the bar's value; a step past Maximum drops the bar to
    ''' 10% of Maximum. With Maximum 100: counter 90 becomes 100; next call, value 100 plus 10
    ''' exceeds 100, so the bar shows 10 and the counter stays 100; then the counter reaches 110,
    ''' past Maximum, so the bar stays at 10 until ProgressCounter is reset.
    ''' </summary>
    Public Sub Show_ProgressBar(ByVal Progress_Bar1 As System.Windows.Forms.ProgressBar)
        Dim iVol_Prc As Integer
        ' Integer assignment rounds: Maximum 55 gives 5.5, stored as 6.
        iVol_Prc = 0.1 * Progress_Bar1.Maximum
        If Progress_Bar1.Value + 10 <= Progress_Bar1.Maximum Then
            ProgressCounter = ProgressCounter + 10
            If ProgressCounter <= Progress_Bar1.Maximum Then
                Progress_Bar1.Value = ProgressCounter
            Else
                Progress_Bar1.Value = iVol_Prc
            End If
        Else
            Progress_Bar1.Value = iVol_Prc
        End If
    End Sub

    ''' <summary>
    ''' Returns 123 on success and -123 on exception or A2D overflow. Results go to txtGAIN_Text and
    ''' txtZERO_A2D_REAL_Text and the title bar; Do_CALIBEASY_Part2of2 reads txtZERO_A2D_REAL_Text,
    ''' so this runs first.
    ''' </summary>
    Public Function Do_CALIBEASY_Part1of2() As Integer
        Dim iFlag As Integer = 123
        lblErrMessage.Text = ""
        Try
            txtResolution_Text = Me.CbxResolution.Text

            txtZeroBalance_Text = txtZeroBalance_REAL.Text()

            txtCL_mV_V_Text = txtLoadCellmV_V_REAL.Text

            Dim fCurLoadCellmV_V_SIM As Single
            Dim fCurMaximumLoad_SIM As Single
            Dim fCurResolution_SIM As Single
            Dim fCurA2D_DEAD_LOAD_SIM As Single
            Dim fCurSensitivity_SIM As Single
            Dim fCurLoadCellmV_V As Single
            Dim fCurMaximumLoad As Single
            Dim fCurResolution As Single
            Dim fCurLoadCellsCapacity As Single
            Dim fCurLoadCellsZeroBalance As Single

            Dim fOffset As Single
            Dim fNet As Single
            Dim fMax_A2D As Single
            Dim fA2D_DEAD_LOAD As Single
            Dim fA2D_Final As Single
            Dim fGain As Single

            ' Reference ("_SIM") values come from fields filled by Read_SIM_CALIBRATION; any
            ' non-numeric field makes CSng throw, which the Catch turns into -123.
            fCurLoadCellmV_V_SIM = CSng(txtCL_mV_V_SIM_Text)

            fCurMaximumLoad_SIM = CSng(txtMaximumLoad_SIM_Text)
            fCurResolution_SIM = CSng(txtResolution_SIM_Text)
            fCurA2D_DEAD_LOAD_SIM = CSng(txtZIRO_A2D_SIM_Text)
            fCurSensitivity_SIM = CSng(txtGAIN_SIM_Text)

            fCurLoadCellmV_V = CSng(txtCL_mV_V_Text)
            fCurMaximumLoad = CSng(txtMaximumLoad.Text)
            fCurResolution = CSng(txtResolution_Text)
            fCurLoadCellsCapacity = CSng(txtLoadCellsCapacity.Text)
            ' Zero balance is a percentage: 1 becomes 0.01.
            fCurLoadCellsZeroBalance = CSng(txtZeroBalance_Text) / 100

            ' A2D counts across the reference maximum load: maximum load 1000, resolution 1, gain
            ' 0.5 give 2000.
            fNet = fCurMaximumLoad_SIM / fCurResolution_SIM / fCurSensitivity_SIM
            ' Scaled by the mV/V and maximum-load ratios: 2 mV/V on both sides and the same
            ' maximum load keep 2000.
            fOffset = fCurLoadCellmV_V / fCurLoadCellmV_V_SIM * (fCurMaximumLoad / fCurMaximumLoad_SIM) * fNet

            ' Capacity 2000 against maximum load 1000 doubles it to 4000; dead load is reference
            ' zero 100000 plus 0.01 × 4000, so 100040, and the final 102040 stays under 2^23
            ' (8388608).
            fMax_A2D = fCurLoadCellsCapacity / fCurMaximumLoad * fOffset
            fA2D_DEAD_LOAD = fCurA2D_DEAD_LOAD_SIM + fCurLoadCellsZeroBalance * fMax_A2D

            fA2D_Final = fA2D_DEAD_LOAD + fOffset
            Dim iMax_A2D As Integer = 2 ^ 23
            ' Overflow only sets the message and flag; gain and zero are still computed and
            ' stored.
            If fA2D_Final > iMax_A2D Then
                lblErrMessage.Text = "Max A2D = " & fA2D_Final.ToString("0") & " > " & iMax_A2D
                iFlag = -123
            End If
            ' Example: 1/1 × 2/2 × 0.5 gives gain 0.5. A zero resolution or maximum load gives
            ' infinity or NaN in Single division instead of throwing; an infinite dead load then
            ' makes CInt throw, returning -123.
            fGain = fCurResolution_SIM / fCurResolution * (fCurLoadCellmV_V_SIM / fCurLoadCellmV_V) * fCurSensitivity_SIM
            txtGAIN_Text = fGain.ToString("0.0000000000")
            ' CInt rounds to nearest, halves to even.
            txtZERO_A2D_REAL_Text = CInt(fA2D_DEAD_LOAD).ToString
            Me.Text = "GAIN=" & txtGAIN_Text & "    ZERO = " & txtZERO_A2D_REAL_Text
        Catch ex As Exception
            Add_to_LogFile("Do_CALIBEASY_Part1of2() ex=" & ex.Message)
            iFlag = -123
        End Try
        Return iFlag
    End Function

    ''' <summary>
    ''' Each write is guarded by a comparison with the snapshots taken in Read_SIM_CALIBRATION, so
    ''' unchanged values are not sent; a changed mV/V goes to both register 21 and 31. Zero A2D and
    ''' gain use per-channel commands indexed by giCurChan. The save flag and Get_Right_To_Save
    ''' precede any write, and exceptions are logged and rethrown to the caller.
    ''' </summary>
    Public Sub Do_CALIBEASY_Part2of2()
        Dim DataToReturn As String
        Try
            Zero_A2D_Final = CInt(txtZERO_A2D_REAL_Text)
            ParamLockPW.FLag_TMP_Save_Board = True
            Get_Right_To_Save()
            If fLoadCellmV_V_REAL_Old <> CSng(txtLoadCellmV_V_REAL.Text) Then Write_LCIC_WIM_6("W21" & vbCr & txtLoadCellmV_V_REAL.Text & vbCr, "21", LbLZeroZeroA2D, "0.00", DataToReturn, ProgressBar1)

            If fLoadCellmV_V_REAL_Old <> CSng(txtLoadCellmV_V_REAL.Text) Then Write_LCIC_WIM_6("W31" & vbCr & txtLoadCellmV_V_REAL.Text & vbCr, "31", LbLZeroZeroA2D, "0.00", DataToReturn, ProgressBar1)

            If fZeroBalance_REAL_Old <> CSng(txtZeroBalance_REAL.Text) Then Write_LCIC_WIM_6("W26" & vbCr & txtZeroBalance_REAL.Text & vbCr, "26", LbLZeroZeroA2D, "0.00", DataToReturn, ProgressBar1)

            If iZERO_A2D_REAL_old <> Zero_A2D_Final Then
                Write_LCIC_WIM_4(sW6_Zero_A2D_CH(giCurChan), Zero_A2D_Final.ToString & vbCr, "00000000", DataToReturn)
            End If
            If txtGAIN_Text_Old <> CSng(Gain_Final) Then Write_LCIC_WIM_6(sW7_Gain_CH(giCurChan) & Gain_Final & vbCr, sA7_Gain_CH(giCurChan), LBLWork, "0.0000000000", DataToReturn, ProgressBar1)
        Catch ex As Exception
            Add_to_LogFile(" Do_CALIBEASY_Part2of2() ex" & ex.Message)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Returns the reply unchanged when numeric, otherwise a marker: "--" for the board default,
    ''' "---" for non-numeric, "----" on exception. Every marker contains "--", the single test
    ''' callers apply.
    ''' </summary>
    Public Function Get_Float_Value_from_board(ByVal sResponse As String) As String
        Dim a2D As Double
        Try
            If sResponse.IndexOf(csBoardDefaultValue) >= 0 Then
                Return "--"
            Else
                If IsNumeric2(sResponse) Then
                    a2D = System.Convert.ToDouble(sResponse)
                Else
                    Return "---"
                End If
                Return CStr(sResponse)
            End If
        Catch ex As Exception
            Return "----"
        End Try
    End Function

	''' <summary>
	''' Returns 1 when the file opens for input and -2 when it does not exist; when opening fails,
	''' Yes gives 2 and No gives -1. Every path overwrites the initial 0.
	''' </summary>
	Public Function Is_Access_to_File_Free(ByVal AccessFileName As String) As Integer
		Is_Access_to_File_Free = 0
		Dim msg As String
		Dim fn As Integer = FreeFile
		Dim iResponse As System.Windows.Forms.DialogResult
		If System.IO.File.Exists(AccessFileName) Then
			Try
				' The file is opened and closed at once only to probe access; the FreeFile handle
				' is closed in the Catch as well.
				FileOpen(fn, AccessFileName, OpenMode.Input)
				FileClose(fn)
				Is_Access_to_File_Free = 1
			Catch Exception_err As Exception
				FileClose(fn)
                msg = (ErrAccessLibFile0 & AccessFileName & ".") & vbCr & vbCr & (ErrAccessLibFile1) & vbCr & vbCr & (ErrAccessLibFile2) & vbCr & (ErrAccessLibFile3) & vbCr
                ' The password timeout is refreshed before and after the modal dialog.
                ParamLockPW.Update_PW_Timeout()
                ParamLockPW.Update_PW_Timeout()
                iResponse = MessageBox.Show(msg, CommonMessages.cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                ParamLockPW.Update_PW_Timeout()
                If iResponse = DialogResult.Yes Then
                    Is_Access_to_File_Free = 2
                Else
                    Is_Access_to_File_Free = -1
                End If
            End Try
        Else
            Is_Access_to_File_Free = -2
        End If
    End Function


    ''' <summary>
    ''' User clicks always pass True, so the confirmation dialog is shown.
    ''' </summary>
    Private Sub ChkFast_digital_calibration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkFast_digital_calibration.Click
        ChkFast_digital_calibration____Click(True)
    End Sub


End Class
