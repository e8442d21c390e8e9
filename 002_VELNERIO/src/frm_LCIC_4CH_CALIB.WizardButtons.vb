' Runs the five-step calibration wizard of the load-cell form. Next and Back move the shared
' CurStep counter and redraw through Show_Step_Number. They also leave skip and validity flags
' that step 5 reads when it lays out the summary and decides whether anything can be saved. Zero
' and Ready start readings, the sample weight is checked against the maximum load before Ready is
' enabled, and closing asks for confirmation. Other routines reopen the serial port to start the
' reading loop and its timer, and collect USB device serial numbers into Serial_Number.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports NineRays.Win.Widgets
Imports VELNERIO.COMport_DirectUSB
Imports Microsoft.VisualBasic.DateAndTime
Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the final review screen. It lays out the groups, chooses which zero and gain to show,
    ''' counts the changed parameters to decide whether saving is possible, and computes calibration
    ''' efficiency from the chosen values.
    ''' </summary>
    Private Sub Show_Step_5()
        CurStep = 5
        ' Setting CurStep first matters because the btnNext caption check further down tests it.
        iCTRL_S_Counter = 0 : btnLibrary.Visible = False : LbLStability.Visible = False
        GrNewCalibration.Visible = True : GrBoxParameters.Visible = True
        GrZero.Visible = False : GrWeight.Visible = False : btnSkip.Enabled = False
        DLED_Weight.Visible = False
        ' The Next hint differs with Flag_PARAM_LOCK_CORRECT_PW, so users without the parameter
        ' password see different guidance.
        If (Flag_PARAM_LOCK_CORRECT_PW) Then
            LbLNext.Text = GlobalConsts.cNext5 + "."
        Else
            LbLNext.Text = GlobalConsts.cNext5_NO_PW + "."
        End If
        LbLWarning.Visible = False

        Do_Weight_visible_status(True) : GrLastCalibration.Visible = False
        GrCurrentReading.Visible = True : GrSteps.Visible = True
        GrCurrentReading.Top = 10 : GrCurrentReading.Left = 10
        ' The parameters box sits 30 px below the current-reading group. For example, a reading
        ' group at Top 10 with Height 200 puts it at Top 240.
        GrBoxParameters.Top = 30 + GrCurrentReading.Top + GrCurrentReading.Height
        GrBoxParameters.Left = 10
        GrSteps.Text = GlobalConsts.GrSteps_Text5_of_5
        btnBack.Visible = True
        If CurStep = 5 Then
            btnNext.Text = GlobalConsts.btnNextSave2Board_Text
        End If

        ' GrSteps is bottom-aligned with the parameters box and right-aligned with the
        ' current-reading group, so the labels placed relative to it follow the same layout.
        GrSteps.Top = GrBoxParameters.Top + GrBoxParameters.Height - GrSteps.Height
        GrSteps.Left = GrCurrentReading.Left + GrCurrentReading.Width - GrSteps.Width

        ' The form is resized to wrap the groups, with 20 px spare width and 50 px spare height.
        Me.Width = 20 + GrCurrentReading.Left + GrCurrentReading.Width
        Me.Height = 50 + GrBoxParameters.Top + GrBoxParameters.Height

        GrNewCalibration.Top = GrBoxParameters.Top - 30 - 30
        GrNewCalibration.Top = GrBoxParameters.Top
        GrNewCalibration.Left = GrSteps.Left
        GrNewCalibration.Width = GrSteps.Width

        ' LbLNext is stacked 10 px above GrSteps and given the same width.
        LbLNext.Top = GrSteps.Top - LbLNext.Height - 10 : LbLNext.Left = GrSteps.Left
        LbLNext.Width = GrSteps.Width
        LbLNext2.Visible = False
        ' A skipped zero step keeps the previous zero from LbLZeroA2D_LC. A zero taken with Next
        ' uses the freshly measured LbLZeroZeroA2D.
        If Zero_SkipTrue_NextFalse_Flag Then
            LbLZeroA2D.Text = LbLZeroA2D_LC.Text
        Else
            LbLZeroA2D.Text = LbLZeroZeroA2D.Text
        End If
        ' Both branches rewrite Gain_Final as a ten-decimal string, which is the form later logged
        ' and converted back with CDbl.
        If Weight_SkipTrue_NextFalse_Flag Then
            Gain_Final = Convert.ToDouble(Gain_Final).ToString("0.0000000000")
        Else
            Gain_Final = Convert.ToDouble(Gain_Final).ToString("0.0000000000")
        End If
        ' The displayed gain is the reciprocal, rounded to a whole number; for example,
        ' 0.0025000000 shows as 400. The positive test skips the division when the gain is zero or
        ' negative.
        If CDbl(Gain_Final) > 0 Then LbLGain_NC.Text = (1 / (CDbl(Gain_Final))).ToString("0")
        DLED_Weight.Visible = False
        LbLCalibEfficiency.Visible = True : lbLCalib_EfficiencyD.Visible = True
        Do_GrBoxParameters_disnable(False) : GrNewCalibration.Enabled = True


        ' Is_new_calibration(1) is treated as a count of changed calibration parameters. The same
        ' count sizes the progress bar and is kept in iFlag_Calib_Param_Changed.
        MaxProgrBar = Is_new_calibration(1)
        iFlag_Calib_Param_Changed = MaxProgrBar
        ' With nothing changed, Next is greyed out so an unchanged calibration cannot be written
        ' to the board.
        If (MaxProgrBar = 0) Then
            LbLNext.Text = Messages.cNo_Calibaration_Changes + "."

            btnNext.BackColor = System.Drawing.SystemColors.Control
            btnNext.Enabled = False
            LbLWeight.Visible = False
            DLED_Weight.Visible = True
        Else
            ' The progress bar gets a base of 50 plus 10 per changed parameter; three changes give
            ' a maximum of 80.
            ProgressBar1.Maximum = 50 + 10 * MaxProgrBar
            If (Flag_PARAM_LOCK_CORRECT_PW) Then
                LbLNext.Text = GlobalConsts.cNext5
            Else
                LbLNext.Text = GlobalConsts.cNext5_NO_PW
            End If
            btnNext.Enabled = True : btnNext.BackColor = Color.Red : LbLWeight.Visible = True
            DLED_Weight.Visible = False
        End If
        LbLNext.Visible = True
        ' Each tooltip appends the previous value, so the old zero, gain and efficiency can be
        ' compared with the new ones on hover.
        toolTip1.SetToolTip(LbLZeroA2D, Tooltips.gsOld_ZeroA2D__Tip + LbLZeroA2D_LC.Text)
        toolTip1.SetToolTip(LbLGain_NC, Tooltips.gsPreviousGain_Tip + LbLGainStep1Val.Text)
        toolTip1.SetToolTip(lbLCalib_EfficiencyD, Tooltips.gsPrevCalibEff_Tip + lbLCalib_EfficiencyDold.Text)
        LbLStabilityComments.Visible = LbLStability.Visible
        GrNewCalibration.Enabled = True
        Weight_SkipTrue_NextFalse_Flag = Weight_SkipTrue_NextFalse_Flag
        Zero_SkipTrue_NextFalse_Flag = Zero_SkipTrue_NextFalse_Flag : Invalid_sample_weight_Flag = Invalid_sample_weight_Flag
        A2D_WGT_Flag = A2D_WGT_Flag
        Weight_defined_flag = Weight_defined_flag
        Sample_Weight_A2D_Flag = Sample_Weight_A2D_Flag
        GrNewCalibration.Visible = False
        btnBack.Focus()
        ' CInt and CSng throw if the zero, maximum load or resolution text is not numeric. At this
        ' step those fields are expected to hold values that earlier steps have already validated.
        Call Show_Calibration_Efficiancy(lbLCalib_EfficiencyD, CInt(LbLZeroA2D.Text), CSng(txtMaximumLoad.Text), CSng(Convert.ToDouble(Gain_Final)), CSng(CbxResolution.Text))

        Call Do_current_protocoll("Gain = " + Gain_Final)
        Call Do_current_protocoll("Wgt = " + LbLWeight.Text)
        ChkSave2Library.Visible = True : ChkSave2Library.Enabled = False
        txtMaximumLoad.BackColor = txtMaximumLoad_BackColor : txtMaximumLoad.ReadOnly = True
        Locate_LbLTimeoutMessage()
        Call Do_Step5_with_PW(Flag_PARAM_LOCK_CORRECT_PW)
        ' This overrides the earlier btnBack focus only when the password is correct and saving is
        ' possible.
        If (Flag_PARAM_LOCK_CORRECT_PW) Then If (btnNext.Enabled) Then btnNext.Focus()
        ChkFast_digital_calibration.Enabled = False : ChkFast_digital_calibration.Visible = False
        Call Do_CTRL_I_switch_Step5()
    End Sub
    ''' <summary>
    ''' Advances the wizard one step. Before moving it runs the zero-range check and field
    ''' validation, then applies per-step side effects keyed on the new CurStep. When called past
    ''' step 5, it arms the save instead of moving on.
    ''' </summary>
    Friend Sub btnNext__Click()
        ' The entry step is saved so the catch block can put CurStep back if anything on the way
        ' throws.
        Dim iStepOnEntry As Integer = CurStep
        Try
            Call Update_PW_Timeout()
            If (CurStep = 2) Then
                ZeroMiniMaxStatus = GetZeroMiniMaxStatus2()
                ' An out-of-range zero status that requires redefinition keeps the wizard on step
                ' 2 with nothing changed.
                If (ZeroMiniMaxStatus = MAP_Zero.RedefineMxApCp) Then
                    Exit Sub
                End If
            End If

            ' A validation failure stops the wizard on every step except 1, where the step still
            ' advances after the text boxes are reset.
            If Validation_test() = False Then
                LbLNext.Visible = True
                Call Do_txt_enabled(False)
                If Flag_PARAM_LOCK_CORRECT_PW Then
                    txtLoadCellsCapacity.Enabled = True
                    txtMaximumLoad.Enabled = True
                End If
                If CurStep <> 1 Then
                    Exit Sub
                End If
            End If

            If CurStep = 2 Then
                First_Bad_Line = MAC_Test()
            End If

            Call DisableContextMenu(False)
            Call Do_current_protocoll("Click 'Next'")
            CurStep = CurStep + 1

            If CurStep = 3 Then
                ' A calibration loaded from the library goes straight from step 2 to the review at
                ' step 5, skipping the zero and weight steps.
                If Calib_From_Library_Flag Then CurStep = 5
            End If

            btnNext.BackColor = System.Windows.Forms.Control.DefaultBackColor
            If CurStep <= 5 Then
                Select Case CurStep


                    Case 2
                        CurStep = CurStep
                    Case 3
                        ' In fast digital mode no measurements are taken. Every path here ends
                        ' with CurStep at 2 and leaves before Show_Step_Number, so the screen
                        ' stays on step 2. The flags only record whether a save attempt is armed.
                        If ChkFast_digital_calibration.Checked Then

                            If Test_CALIBEASY_VALIDATION() Then
                                If Is_new_calibration_Param_S() = False Then
                                    CurStep = 5
                                    GrSteps.Enabled = False
                                    Flag_Try_To_save_Calib = True
                                Else
                                    CurStep = 2
                                    ' If the user cancelled the library dialog, the steps group
                                    ' stays usable and the save request and cancel flag are
                                    ' cleared.
                                    If Flag_User_Clicked_Cancel_Lib Then
                                        GrSteps.Enabled = True
                                        Flag_Try_To_save_Calib = False
                                        Flag_User_Clicked_Cancel_Lib = False
                                    Else
                                        GrSteps.Enabled = False
                                        Flag_Try_To_save_Calib = True
                                    End If
                                End If
                                ' FLag_TMP_Save_Board is always the opposite of
                                ' FLag_Version_Before_Param_Locked.
                                If (FLag_Version_Before_Param_Locked) Then
                                    FLag_TMP_Save_Board = False
                                Else
                                    FLag_TMP_Save_Board = True
                                End If
                                ' Both skip flags are set because in this mode zero and weight
                                ' come from the entered parameters, not from readings.
                                Zero_SkipTrue_NextFalse_Flag = True : Weight_SkipTrue_NextFalse_Flag = True
                                CurStep = 2 : Exit Sub
                            Else
                                CurStep = 2 : Exit Sub
                            End If
                        Else
                            ' The manual path clears both skip flags and the save request, so
                            ' values from an earlier fast-mode attempt are not reused.
                            CurStep = 3 : Zero_SkipTrue_NextFalse_Flag = False
                            Weight_SkipTrue_NextFalse_Flag = False : Flag_Try_To_save_Calib = False
                            If Is_new_calibration_Param_S() = False Then
                                GoTo Rgg101
                            Else
                            End If
Rgg101:
                        End If
                    Case 4
                        ' Reaching step 4 through Next means a new zero was accepted rather than
                        ' skipped.
                        Zero_SkipTrue_NextFalse_Flag = False 'NoSkip
                        Call Do_current_protocoll("New_Zero " + LbLZeroZeroA2D.Text)
                    Case 5
                        Weight_SkipTrue_NextFalse_Flag = False
                        ' A non-numeric averaged reading leaves Weight_defined_flag and
                        ' A2D_WGT_AVER unchanged.
                        If IsNumeric2(txtA2D_Wgt_Aver.Text) = True Then
                            Weight_defined_flag = True : A2D_WGT_AVER = CInt((txtA2D_Wgt_Aver.Text))
                        Else
                        End If
                        Call Do_current_protocoll("Sample Weight = " + txtSpecifyWeight.Text)
                End Select
                Call Show_Step_Number(CurStep)
                If CurStep = 5 Then A2D_WGT_Flag = True
            Else ' GEt out Mainloop in Step5 3
                CurStep = 5 : GrSteps.Enabled = False
                If (FLag_Version_Before_Param_Locked) Then
                    FLag_TMP_Save_Board = False
                Else
                    FLag_TMP_Save_Board = True
                End If
                Flag_Try_To_save_Calib = True
            End If
        Catch ex As Exception
            CurStep = iStepOnEntry
            Call Print_Exceptions("btnNext__Click", ex.Message)
            MessageBox.Show(ex.Message, sError, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Friend Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Call btnNext__Click()
    End Sub
    ''' <summary>
    ''' Moves the wizard back one step and restores the normal Next caption. Going below step 1
    ''' snaps back to 1 without redrawing.
    ''' </summary>
    Public Sub btnBack__Click()
        Call Update_PW_Timeout()
        Call Do_current_protocoll("Click 'Back'")
        If CurStep = 5 Then
            Call Do_current_protocoll("Sample Weight Virtual = " + LbLWeight.Text)
        End If
        CurStep = CurStep - 1
        btnNext.Text = GlobalConsts.btnNext_Text
        If CurStep >= 1 Then
            Select Case CurStep
                Case 1
                    ' Returning to step 1 turns fast digital mode off, calling its click handler
                    ' with False so its dependent state is undone too, and re-enables the context
                    ' menu.
                    If ChkFast_digital_calibration.Visible = True Then
                        If (ChkFast_digital_calibration.Checked) Then
                            ChkFast_digital_calibration.Checked = False
                            Call ChkFast_digital_calibration____Click(False)
                        End If
                    End If
                    Call DisableContextMenu(True)
                Case 3
                Case 4
                    ' On returning to step 4, Next stays off until a new sample weight reading is
                    ' taken.
                    btnNext.Enabled = False
            End Select
            Call Show_Step_Number(CurStep)
        Else
            CurStep = 1
        End If
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        btnBack__Click()
    End Sub
    ''' <summary>
    ''' Starts a new zero measurement. The averaging accumulator and index are cleared and the start
    ''' tick is recorded, so the reading loop can average from a clean state and time the sampling.
    ''' </summary>
    Private Sub btnZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZero.Click
        Call Update_PW_Timeout()
        Call Do_current_protocoll("Click 'Zero'")
        btnZero.Enabled = False
        Zero_A2D_Aver = 0 : Zero_A2D_Flag = True : Zero_A2D_index = 0
        Zero_A2D_Start = GetTickCount()

        ' The sample-weight entry and Ready button are opened now, so the weight step can be
        ' prepared while zero averaging runs.
        Call Do_EnDis_able(LbLSpecifyWeight, txtSpecifyWeight, True)
        Call Do_EnDis_able(LbLClickWeight, btnReady, True)

        btnZero.Enabled = False
        btnZero.BackColor = Color.Red
        If (Flag_PARAM_LOCK_CORRECT_PW) Then
            LbLNext.Text = GlobalConsts.cNext3 + " or " + Messages.cClick_Skip_Zero + "."
        Else
            LbLNext.Text = GlobalConsts.cNext3_NO_PW + " or " + Messages.cClick_Skip_Zero + "."
        End If

        LbLZeroZeroA2D.Visible = True
        LbLZeroZeroA2D.Enabled = True : lblNewZero.Visible = True
        Call Do_ZeroA2D_Tip()

    End Sub
    Private Sub btnClickWeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReady.Click
        Call ClickWeight22()
    End Sub
    ''' <summary>
    ''' Returns True only when the user answers Yes. The warning adds a changes-pending paragraph
    ''' when Is_new_calibration(1) reports any change, and the default button is No so pressing
    ''' Enter keeps the form open.
    ''' </summary>
    Private Function WarningBeforeExit() As Boolean
        Call Update_PW_Timeout()
        Dim result As System.Windows.Forms.DialogResult
        Dim sWarning As String = ""
        If (Is_new_calibration(1) > 0) Then
            sWarning = cAreUsureUwant2ExitFromAPP_Yes_changes + vbCr + vbCr + cAreUsureUwant2ExitFromAPP_no_changes
        Else
            sWarning = cAreUsureUwant2ExitFromAPP_no_changes
        End If
        Call Update_PW_Timeout()
        result = MessageBox.Show(sWarning, _
                                       cAttention, _
                                       MessageBoxButtons.YesNo, _
                                       CType(cA_WIM_AUTOZERO_WGT_LO_N, MessageBoxIcon), _
                                       MessageBoxDefaultButton.Button2)
        Me.Refresh()
        Call Update_PW_Timeout()
        If result = DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The form stays open either way. A Yes answer only records ciFlag_StartZeroNLSAStatus in
    ''' iFlag_End_Appl_With_Output7_OFF.
    ''' </summary>
    Private Sub frm_LCIC_WIM_CALIB_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        If (Not WarningBeforeExit()) Then
            e.Cancel = True
        Else
            e.Cancel = True
            iFlag_End_Appl_With_Output7_OFF = ciFlag_StartZeroNLSAStatus

        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Call Update_PW_Timeout()
        Call Do_current_protocoll("Click 'Cancel'")
        ' At step 5 the virtual sample weight is logged before closing, matching what Back logs.
        If CurStep = 5 Then
            Call Do_current_protocoll("Sample Weight Virtual = " + LbLWeight.Text)
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rechecks the sample weight on every edit. It runs the maximum-load comparison and sets the
    ''' Ready and Next buttons from the result.
    ''' </summary>
    Private Sub txtSpecifyWeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSpecifyWeight.TextChanged
        ' oldtxtWeigh is captured when the maximum-load box gains focus. Unchanged weight text
        ' therefore only reruns the maximum-load test, which catches a changed maximum load.
        If oldtxtWeigh <> "" Then
            If oldtxtWeigh = Trim(txtSpecifyWeight.Text) Then
                Invalid_sample_weight_Flag = (Not MaxLoadWeight_Test())
                Exit Sub
            End If
        End If
        ' invalid_wght holds the IsNumeric2 result, so it is True for numeric text.
        Dim invalid_wght As Boolean = IsNumeric2(txtSpecifyWeight.Text)
        If Not invalid_wght Then
            LbLWarning.Visible = invalid_wght
            LbLNext.Visible = (invalid_wght)
            ' Non-numeric text shows the invalid-data message, while an empty box just clears the
            ' label.
            If Trim(txtSpecifyWeight.Text) <> "" Then
                LbLClickWeight.Visible = True
                LbLClickWeight.Text = CommonMessages.csInvalid_Data
                GoTo L22
            End If
            LbLClickWeight.Text = ""
L22:
            btnNext.Enabled = (invalid_wght)
            btnReady.Enabled = False
        Else
            ' Zero or negative weights are rejected before the maximum-load test, which would
            ' otherwise accept them.
            If Convert.ToDouble(txtSpecifyWeight.Text) <= 0 Then
                LbLClickWeight.Text = CommonMessages.csInvalid_Data
                btnReady.Enabled = False
                LbLWarning.Text = CommonMessages.csInvalid_Data : LbLWarning.Visible = True
                Exit Sub
            End If
            ' Ready opens only with the correct parameter password, even for a valid weight.
            btnReady.Enabled = Flag_PARAM_LOCK_CORRECT_PW
            Invalid_sample_weight_Flag = (Not MaxLoadWeight_Test())
            If Invalid_sample_weight_Flag Then
                btnReady.Enabled = False : btnNext.Enabled = False : Exit Sub
            End If
        End If
        ' For every path that reaches here, Next stays off until Ready records a reading.
        btnNext.Enabled = False
    End Sub
    ''' <summary>
    ''' Returns True when the sample weight is acceptable. It is also True before the form is
    ''' activated and on step 5, where the weight is no longer edited.
    ''' </summary>
    Private Function MaxLoadWeight_Test() As Boolean
        Dim SmplWgt, MaxWgt As Double
        If Activated_form_Flag = False Then Return True
        If CurStep = 5 Then Return True
        Dim ppercent As String
        LbLWarning.Visible = False
        If IsNumeric2(txtSpecifyWeight.Text) Then
            Try
                SmplWgt = Convert.ToDouble(txtSpecifyWeight.Text) : MaxWgt = Convert.ToDouble(txtMaximumLoad.Text)
            Catch ex As Exception
                MessageBox.Show(CommonMessages.csInvalid_Data, sError, MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtSpecifyWeight.Focus() : btnReady.Enabled = False
                Return False
            End Try
            ' A sample heavier than the maximum load is refused and Next is disabled.
            If (MaxWgt - SmplWgt) < 0 Then
                txtSpecifyWeight.BackColor = Color.Yellow
                txtMaximumLoad.BackColor = Color.Yellow
                LbLClickWeight.Text = Messages.csMaxAppliedCapacity2 + LbLMaximumLoad.Text
                LbLClickWeight.Visible = True : LbLClickWeight.Visible = True
                txtSpecifyWeight.Focus() : btnNext.Enabled = False
                Return False
            Else
                ' Weights up to 30% of the maximum load are accepted with a warning. With a
                ' maximum of 100, a sample of 25 gives LL = 30 and a warning reading 25.0%, while
                ' a sample of 50 passes silently.
                Dim LL As Double = 0.3 * MaxWgt
                ppercent = (100.0 * (SmplWgt / MaxWgt)).ToString("0.0")
                If LL < SmplWgt Then
                Else
                    LbLWarning.Visible = True
                    txtSpecifyWeight.BackColor = Color.Yellow : txtMaximumLoad.BackColor = Color.Yellow
                    LbLWarning.Text = Messages.csMaxAppliedCapacity3 + ppercent + _
                        "% of " + LbLMaximumLoad.Text + "   [ " + _
                        txtMaximumLoad.Text + " " + LbLMaxUnit.Text + "  ].  " + _
                        vbLf + Messages.csMaxAppliedCapacity4
                    txtMaximumLoad.BackColor = Color.White
                End If
                Return True
            End If
        Else

            txtSpecifyWeight.BackColor = Color.Yellow
            MessageBox.Show(CommonMessages.csInvalid_Data, sError, MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSpecifyWeight.Focus() : btnReady.Enabled = False
            Return False
        End If
    End Function
    Private Sub txtSpecifyWeight_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSpecifyWeight.GotFocus
        txtSpecifyWeight.BackColor = Color.White
        Call Update_PW_Timeout()
    End Sub

    Private Sub LbLSpecifid_Weight_(ByVal FT As Boolean)
    End Sub

    Private Sub txtMaximumLoad_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaximumLoad.GotFocus
        oldtxtWeigh = txtSpecifyWeight.Text
        Call Update_PW_Timeout()
    End Sub
    ''' <summary>
    ''' sender is used late-bound, so it can be any control exposing Text and BackColor. Non-numeric
    ''' text disables Next and marks the control yellow. The return value is the resulting Next
    ''' state.
    ''' </summary>
    Private Function Do_btnNext_EnableStatus(ByVal sender As Object, ByVal CommentText As String) As Boolean
        If (IsNumeric2(sender.text)) = False Then
            btnNext.Enabled = False : LbLNext.Text = CommentText + "."
            sender.backcolor = Color.Yellow
        Else
            btnNext.Enabled = True
            If Flag_PARAM_LOCK_CORRECT_PW Then
                LbLNext.Text = GlobalConsts.cNext2 + "."
            Else
                LbLNext.Text = GlobalConsts.cNext2_NO_PW + "."
            End If
            sender.backcolor = Color.White
        End If
        Return btnNext.Enabled
    End Function
    Private Sub txtSpecifyWeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSpecifyWeight.KeyPress
        Call Update_PW_Timeout()
        ' Enter (character 13) jumps to Ready when it is enabled, so a weight can be typed and
        ' confirmed from the keyboard.
        If e.KeyChar = Convert.ToChar(13) Then
            If btnReady.Enabled Then btnReady.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Starts live reading. The port is closed and reopened at 115200 baud, 8 data bits, no parity,
    ''' 1 stop bit with a 4096 buffer. The A2D output file is emptied, then the main loop runs and
    ''' its timer starts.
    ''' </summary>
    Private Sub do_A2D_WGT()
        Dim zzz, loop_x As Integer
        Dim Sample_Weight As Single
        Dim Weight As Single
        Dim Check_Sum_LSB As Integer
        Dim First_Bad_Line As Integer
        loop_x = 0 : Weight = 0 : Check_Sum_LSB = 0 : Sample_Weight = 0

        Try
            m_CommPort.Close()
            A2D_WGT_Flag = True
            m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            iA2DFile = FreeFile()
            ' Opening for Output and closing at once truncates sA2DFile, so each session's
            ' readings start in an empty file.
            FileOpen(iA2DFile, sA2DFile, OpenMode.Output)
            FileClose(iA2DFile)
            zast2.Visible = False
            Try

                Call Do_A1mainLoop()
                TimerMainLoop.Enabled = True
            Catch ex As Exception
                First_Bad_Line = 30 : sWgt = sWgt
                zzz = zzz
                ' A string-cast failure in the loop is reported as a disconnected controller and
                ' acquisition is stopped. Every inner exception still goes through
                ' CommunicationTest and is logged.
                If ex.Message.IndexOf("Cast from string") >= 0 Then
                    MessageBox.Show(ex.Message + "Controller not connected!!! // Loop_x =" + CStr(loop_x), _
                    CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Call DoStop()
                End If
                Call CommunicationTest(ex)
                Call Print_Exceptions("do_A2D_WGT -3", ex.Message)
            End Try
        Catch ex2 As Exception
            First_Bad_Line = 4
            Call CommunicationTest(ex2)
            ' Failure to open the port is reported as a disconnected controller. The error is
            ' always logged, whatever its message.
            If ex2.Message.IndexOf("Unable to open COM") >= 0 Then
                MessageBox.Show("Controller not connected!!!! ", _
               CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Call Print_Exceptions("do_A2D_WGT -4", ex2.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills Serial_Number by index for each device the device-info list reports. With NumDevs at
    ''' zero the loop does nothing.
    ''' </summary>
    Private Sub GetUSB_Serial_Numbers()
        Dim BufDevs As String
        Dim LocID, iHandle, Flags As Integer
        Dim i As Integer
        Dim ID, status As Integer
        Dim sSerial As String
        ' Both string arguments start as 256 underscores, giving the device-detail call filled
        ' buffers to write into.
        For i = 1 To 256
            sSerial &= "_"
        Next
        BufDevs = sSerial

        Dim DeviceType As Integer
        status = FT_CreateDeviceInfoList(NumDevs)
        ' Device indexes are zero-based, so Serial_Number must hold at least NumDevs entries.
        For i = 0 To (NumDevs - 1)

            status = FT_GetDeviceInfoDetail(i, LocID, DeviceType, Flags, ID, sSerial, BufDevs, iHandle)
            Serial_Number(i) = sSerial
        Next

    End Sub

End Class
