' Drives a multi-step load-cell calibration form. Input is checked and reverted as the operator
' types. The timer blinks the prompt for the current step, or answers a simulated request when not
' in continue mode. The combo boxes cooperate through shared fields: each GotFocus handler saves
' the current text, and ComboBox_Test restores it when a typed value matches no item, so a
' GotFocus must come before the matching TextChanged. Changes to resolution, unit and mV/V are
' compared with the current values and recorded in the protocol log. Rescaling a resolution also
' rescales the gain.
Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form


#Region "Do_EnDis_able"
    ''' <summary>
    ''' Enables or disables the step-2 inputs and navigation buttons together. The error box is
    ''' enabled and focused whatever FT is, so the operator can still correct the bad value while
    ''' everything else is locked.
    ''' </summary>
    Private Sub Do_EnDis_ableStep2(ByVal FT As Boolean, ByRef ErrorTextBox As System.Windows.Forms.TextBox)

        txtLoadCellsCapacity.Enabled = FT
        txtMaximumLoad.Enabled = FT
        txtCalib_Name.Enabled = FT
        btnNext.Enabled = FT
        btnBack.Enabled = FT
        btnCancel.Enabled = FT
        btnLibrary.Enabled = FT
        Cbx_Unit.Enabled = FT
        CbxLoadCellmV_V.Enabled = FT
        CbxResolution.Enabled = FT
        ChkSave2Library.Enabled = FT
        ErrorTextBox.Enabled = True
        ErrorTextBox.Focus()

    End Sub

    ''' <summary>
    ''' Pairs a prompt label with its control. The label is bold in both cases; the control is bold
    ''' when enabled and regular when disabled. Obj is late bound, so whatever is passed must expose
    ''' Font and Enabled at run time.
    ''' </summary>
    Private Sub Do_EnDis_able(ByVal LbL As Label, ByVal Obj As Object, ByVal FT As Boolean)
        If FT Then
            LbL.Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))

            Obj.Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))
        Else
            LbL.Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))

            Obj.Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(177, Byte))
        End If
        Obj.Enabled = FT

    End Sub
#End Region

    ''' <summary>
    ''' The #If True block is always compiled, so zast2 is shown on every load.
    ''' </summary>
    Private Sub frm_LCIC_WIM_CALIB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
#If True Then
        GlobalConsts.zast2.Show()
#End If
    End Sub


#Region "btnZero_Click2"
    ''' <summary>
    ''' Has no Handles clause, so it runs only when something wires or calls it. Zero must not be
    ''' repeated, so it unlocks the weight entry and the Ready button and disables Zero.
    ''' </summary>
    Private Sub btnZero_Click2(ByVal sender As Object, ByVal e As System.EventArgs)
        LbLZeroA2D.Text = "13"
        Do_EnDis_able(LbLSpecifyWeight, txtSpecifyWeight, True)
        Do_EnDis_able(LbLClickWeight, btnReady, True)
        btnZero.Enabled = False

    End Sub
#End Region

#Region "CbxLoadCellmV_V_TextChanged_1"


#End Region

#Region "ClickWeight22"
    ''' <summary>
    ''' Logs the entered weight and refreshes the password timeout, then lets MaxLoadWeight_Test
    ''' decide. On failure only Invalid_sample_weight_Flag is set and the controls stay as they
    ''' were.
    ''' </summary>
    Public Sub ClickWeight22()


        GlobalConsts.Do_current_protocoll("Sample Weight = " & txtSpecifyWeight.Text)
        GlobalConsts.Do_current_protocoll("Click 'Ready'")
        ParamLockPW.Update_PW_Timeout()


        ' Cleared before the test so a choice left from an earlier weight cannot carry over.
        Weight_SkipTrue_NextFalse_Flag = False
        If (MaxLoadWeight_Test()) Then

            ' Ready turns red and Next is locked while the sample is being averaged.
            btnReady.BackColor = Color.Red
            btnNext.Enabled = False

            ' Average, index and start tick are reset together so averaging starts from an empty
            ' window timed from this click.
            Sample_Weight_A2D_Aver = 0
            Sample_Weight_A2D_Flag = True

            Sample_Weight_A2D_index = 0
            Sample_Weight_A2D_Start = GlobalConsts.GetTickCount()
            LbLNext.Text = LbLNext_Text
            LbLNext.Visible = True

            ' The status advances only from the start state; any other state is left unchanged.
            If iFlag_CurrZeroNLSAStatus = ciFlag_StartZeroNLSAStatus Then _
                iFlag_CurrZeroNLSAStatus = ciFlag_WgtZeroNLSAStatus

            txtSpecifyWeight.Enabled = False
        Else
            Invalid_sample_weight_Flag = True
        End If


    End Sub
#End Region
#Region "CbxLoadCellmV_V gotfocus"
    Private Sub CbxLoadCellmV_V_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CbxLoadCellmV_V.TextChanged
        ' Runs first because it may replace the typed text with a matching item or with the saved
        ' old text before the value is evaluated.
        ComboBox_Test(sender)


        Try
            Activated_form_End_Flag = Me.Activated_form_End_Flag
            ' Do_BackColor compares the text with the current mV/V. When it returns True and the
            ' text is numeric, the value is kept and the flag set. Non-numeric text stores 0.
            If Do_BackColor(sender, fCurLoadCellmV_V) Then
                If GlobalConsts.IsNumeric2(sender.Text) Then
                    fcbxCurLoadCellmV_V_new = sender.Text
                    b_LoadCell_mV_V_Flag = True
                Else
                    fcbxCurLoadCellmV_V_new = 0
                End If
            Else
                b_LoadCell_mV_V_Flag = False
                fcbxCurLoadCellmV_V_new = sender.Text
            End If
        Catch ex As Exception
            ' Any conversion error is logged under the sender's name instead of propagating out of
            ' the event.
            Print_Exceptions(sender.name & " TextChanged", ex.Message)
        End Try

    End Sub
#End Region
#Region "ComboBox_Test"
    ''' <summary>
    ''' Does nothing until both activation flags are set. Otherwise it autocompletes to the first
    ''' item that starts with the typed text. Example: items "0.5","1","2" and text "0." gives a
    ''' length of 2, "0.5".Substring(0,2) = "0.", so the text becomes "0.5". Empty text matches the
    ''' first item, because Substring(0,0) is "".
    ''' </summary>
    Private Sub ComboBox_Test(ByVal Combo_Box As ComboBox)
        If (Activated_form_Flag = False) Then Exit Sub
        If Me.Activated_form_End_Flag = False Then Exit Sub
        Dim cbiMax As Integer
        cbiMax = Combo_Box.Items.Count
        Dim sLB As String
        Dim ArrLB(cbiMax) As String
        Dim i As Integer

        Dim ImpFound As Boolean = False
        Dim LL As Integer
        Dim sTxT_to_test As String
        sTxT_to_test = Combo_Box.Text
        LL = sTxT_to_test.Length
        For i = 0 To cbiMax - 1
            sLB = Convert.ToString((Combo_Box.Items.Item(i)))
            ' Items shorter than the typed text can never match and are skipped.
            If LL <= sLB.Length Then
                If sTxT_to_test = sLB.Substring(0, LL) Then
                    Combo_Box.Text = sLB
                    ImpFound = True
                    Exit Sub
                Else
                    ImpFound = False
                End If
            Else
                ImpFound = False

            End If
        Next

        ' After a full loop i equals cbiMax, so this holds whenever no early exit occurred,
        ' including a box with no items. Typed "3" against the items above reverts to the text
        ' saved on GotFocus.
        If i = cbiMax Then
            If ImpFound = False Then
                ' Reverts by control name; a combo box with any other name keeps the unmatched
                ' text.
                If Combo_Box.Name = "Cbx_Unit" Then
                    Combo_Box.Text = OldCBX_Text_Unit
                ElseIf Combo_Box.Name = "CbxLoadCellmV_V" Then
                    Combo_Box.Text = OldCBX_Text_mV_V
                ElseIf Combo_Box.Name = "CbxResolution" Then
                    Combo_Box.Text = OldCBX_Text_Resol_ind
                End If
            End If
        End If

    End Sub
#End Region
#Region "CbxResolution"





    Private Sub CbxResolution_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CbxResolution.TextChanged
        ' Ignored until the form is activated, so designer and initial text changes do not rescale
        ' the gain.
        If Activated_form_Flag = False Then Exit Sub

        ComboBox_Test(sender)

        If Do_BackColor(sender, fCurResolution) Then
            fCurResolution_new = sender.Text

            b_Resolution_Flag = True
            Gain_Final = Gain_Final * fCurResolution_old / fCurResolution_new
            ' Rescaled from the saved dGain_old rather than the running Gain_Final, so successive
            ' changes do not compound. Example: dGain_old 2, old resolution 0.01, new 0.02 gives 2
            ' × 0.01 / 0.02 = 1.
            Gain_Final = dGain_old * fCurResolution_old / fCurResolution_new

            GlobalConsts.Do_current_protocoll("Old Resolution = " & fCurResolution_old)
            GlobalConsts.Do_current_protocoll("New Resolution = " & CbxResolution.Text)

        Else
            ' When the text equals the current resolution, the original gain and resolution are
            ' restored and the change flag is cleared.
            Gain_Final = dGain_old
            fCurResolution_new = fCurResolution_old
            b_Resolution_Flag = False
        End If

        ' A zero gain is not logged.
        If Gain_Final <> 0.0 Then GlobalConsts.Do_current_protocoll("Gain = " & Gain_Final)


    End Sub
#End Region
#Region "Cbx_Unit"
    Private Sub Cbx_Unit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbx_Unit.TextChanged

        ParamLockPW.Update_PW_Timeout()

        ComboBox_Test(sender)
        ' All five unit captions follow the combo box text, including text that ComboBox_Test has
        ' just reverted.
        LbLFullUnit.Text = Cbx_Unit.Text
        LbLMaxUnit.Text = Cbx_Unit.Text
        LbLResolutionUnit.Text = Cbx_Unit.Text
        LbLUnitWgt.Text = Cbx_Unit.Text
        LbLUnitZero.Text = Cbx_Unit.Text

        ' sCur_Unit_new takes the text whatever Do_BackColor returns.
        If Do_BackColor(sender, sCur_Unit) Then
            sCur_Unit_new = sender.text
        Else
            sCur_Unit_new = sender.text
        End If

    End Sub


    Private Sub Cbx_Unit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbx_Unit.GotFocus
        ' Saves the text ComboBox_Test restores for this box when the operator types something
        ' that matches no item.
        OldCBX_Text_Unit = (Convert.ToString(sender.text))
        ParamLockPW.Update_PW_Timeout()
    End Sub

#End Region

#Region "CbxResolution GotFocus"
    Private Sub CbxResolution_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CbxResolution.GotFocus

        ' Saved for ComboBox_Test to restore on unmatched resolution input.
        OldCBX_Text_Resol_ind = (sender.text)
        ParamLockPW.Update_PW_Timeout()
    End Sub
#End Region
#Region "CbxLoadCellmV_V gotfocus"
    Private Sub CbxLoadCellmV_V_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CbxLoadCellmV_V.GotFocus
        ' Saved for ComboBox_Test to restore on unmatched mV/V input.
        OldCBX_Text_mV_V = (sender.text)

        ParamLockPW.Update_PW_Timeout()
    End Sub
#End Region

    ''' <summary>
    ''' In continue mode each tick blinks the prompt for the current step. Otherwise it answers the
    ''' pending request once and stops itself.
    ''' </summary>
    Private Sub TmrLCIC_ResponceSimulator_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TmrLCIC_ResponceSimulator.Tick

        Dim i As Double
        If GlobalConsts.ContinueMode Then
            Timer_counter = Timer_counter + 1
            ' The counter wraps from 10001 to 0, so the modulo blinking keeps its rhythm.
            If Timer_counter > 10000 Then Timer_counter = 0


            If ParamLockPW.FLag_TMP_Save_Board Then lblErrMessage.Text = CommonMessages.WaitPlease_

            If Board_isBuzy_by_another_Application Then 'flash next
                ' The colour flips every five ticks: 5 red, 10 black, 15 red, 20 black.
                If (Timer_counter Mod 10 = 0) Then
                    LbLNext.ForeColor = Color.Black
                ElseIf (Timer_counter Mod 5 = 0) Then
                    LbLNext.ForeColor = Color.Red
                End If
            End If

            If CurStep = 2 Then

                ' Once the step-2 Next prompt ends with a period, it stays black and the rest of
                ' the tick is skipped.
                If LbLNext.Text = GlobalConsts.cNext2 & "." Then
                    LbLNext.ForeColor = Color.Black
                    Exit Sub
                End If

                If (Timer_counter Mod 10 = 0) Then
                    LbLNext.ForeColor = Color.Black
                ElseIf (Timer_counter Mod 5 = 0) Then
                    LbLNext.ForeColor = Color.Red
                End If


                If Flag_Vibration_for_txt_OutputLoadcell Then
                    Do_Vibration(txtLoadCellmV_V_REAL)
                    ' The output box keeps vibrating until the zero-balance box becomes enabled.
                    If txtZeroBalance_REAL.Enabled Then Flag_Vibration_for_txt_OutputLoadcell = False
                End If
                If Flag_Vibration_for_TimeoutMessage Then
                    Do_Vibration(LbLTimeoutMessage)
                    ' The timeout message vibrates until its text is cleared; then the form is
                    ' enabled again.
                    If LbLTimeoutMessage.Text = "" Then
                        Flag_Vibration_for_TimeoutMessage = False
                        Me.Enabled = True

                    End If

                End If

                ' Step 2 never reaches the overflow, step 3/4 or weight-entry handling below.
                Exit Sub
            End If

            If Overflow_Flag Then
                If (Timer_counter Mod 10 = 0) Then
                    LbLWeight.ForeColor = Color.Black
                ElseIf (Timer_counter Mod 5 = 0) Then
                    LbLWeight.ForeColor = Color.Red
                End If
            End If

            ' Step 5 only blinks Next; the weight-entry handling is skipped.
            If CurStep = 5 Then
                LbLNext.Visible = LbLNext.Visible
                If (Timer_counter Mod 10 = 0) Then
                    LbLNext.ForeColor = Color.Black
                ElseIf (Timer_counter Mod 5 = 0) Then
                    LbLNext.ForeColor = Color.Red
                End If
                Exit Sub
            End If


            GlobalConsts.SpecifyWeight_counter = GlobalConsts.SpecifyWeight_counter + 1
            ' This counter wraps to 1 rather than 0, and it drives the step 3 and 4 blinking
            ' separately from Timer_counter.
            If GlobalConsts.SpecifyWeight_counter > 10000 Then GlobalConsts.SpecifyWeight_counter = 1

            i = 0.01 * Rnd()


            If CurStep = 3 Then
                If (GlobalConsts.SpecifyWeight_counter Mod 10 = 0) Then
                    LbLClickZero.ForeColor = Color.Black

                ElseIf (GlobalConsts.SpecifyWeight_counter Mod 5 = 0) Then
                    LbLClickZero.ForeColor = Color.Red

                End If
            End If

            ' The weight prompt blinks only while its label is visible.
            If CurStep = 4 And LbLClickWeight.Visible Then
                If (GlobalConsts.SpecifyWeight_counter Mod 10 = 0) Then
                    LbLClickWeight.ForeColor = Color.Black
                ElseIf (GlobalConsts.SpecifyWeight_counter Mod 5 = 0) Then
                    LbLClickWeight.ForeColor = Color.Red
                End If
            End If

            If txtSpecifyWeight.Text <> "" Then
                ' A numeric weight restores normal colours. A non-numeric one flashes yellow and
                ' white only in step 4.
                If GlobalConsts.IsNumeric2(txtSpecifyWeight.Text) Then
                    i = Convert.ToDouble(txtSpecifyWeight.Text) + i
                    txtSpecifyWeight.BackColor = Color.White
                    LbLSpecifyWeight.ForeColor = Color.Black
                Else
                    If CurStep = 4 Then
                        If (GlobalConsts.SpecifyWeight_counter Mod 10 = 0) Then
                            txtSpecifyWeight.BackColor = Color.Yellow
                            LbLSpecifyWeight.ForeColor = Color.Black
                        ElseIf (GlobalConsts.SpecifyWeight_counter Mod 5 = 0) Then
                            txtSpecifyWeight.BackColor = Color.White
                            LbLSpecifyWeight.ForeColor = Color.Red
                        End If
                    End If
                End If
            Else
                ' Filled with two spaces, so on later ticks the text is no longer empty and goes
                ' through the numeric check.
                txtSpecifyWeight.Text = "  "
            End If

        Else
            ' Outside continue mode, the current request is answered through Data_Arraval. The
            ' timer is then disabled, so each enabling produces one response.
            Select Case LCIC_WIM_CurrentRequest
                Case "R001" & Chr(13)
                    Data_Arraval("R001" & Chr(13))
                Case "R002" & Chr(13)
                    Data_Arraval("R002" & Chr(13))
                Case Else
            End Select
            TmrLCIC_ResponceSimulator.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Maps each known carriage-return-terminated request to its reply; any other string gives
    ''' "ERR" with a carriage return.
    ''' </summary>
    Private Sub Data_Arraval(ByVal Arraval_String As String)
        Select Case Arraval_String
            Case "R001" & Chr(13)
                LCIC_WIM_CurrentResponse = "OK1" & Chr(13)
            Case "R002" & Chr(13)
                LCIC_WIM_CurrentResponse = "OK2" & Chr(13)
            Case Else
                LCIC_WIM_CurrentResponse = "ERR" & Chr(13)
        End Select
    End Sub

    Private Sub Init_Labels()
        LbLClickWeight.Text = ""
        LbLSpecifyWeight.Text = Messages.sLbL_Put_a_Known_Weight
        LbLClickZero.Text = Messages.sClickZero

#If True Then
        ' Two tooltip objects differ only in how long the tip stays up: 5 s for toolTip1 and 10 s
        ' for toolTip_Big, which carries the longer texts.
        toolTip1 = New ToolTip
        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 100
        toolTip1.ReshowDelay = 50

        toolTip_Big = New ToolTip
        toolTip_Big.AutoPopDelay = 10000
        toolTip_Big.InitialDelay = 100
        toolTip_Big.ReshowDelay = 50


        toolTip1.ShowAlways = True

        toolTip1.SetToolTip(CbxLoadCellmV_V, Tooltips.TipCbxLoadCellmV_V)
        toolTip1.SetToolTip(txtLoadCellmV_V_REAL, Tooltips.TipCbxLoadCellmV_V)
        toolTip1.SetToolTip(txtCalib_Name, Tooltips.TipCalibName)
        toolTip1.SetToolTip(Cbx_Unit, Tooltips.TipCbx_Unit)
        toolTip_Big.SetToolTip(txtLoadCellsCapacity, Tooltips.csTip_Full_Load_Cell_Capacity_for_Step_2)
        toolTip1.SetToolTip(txtMaximumLoad, Tooltips.TiptxtMaximumLoad)
        toolTip1.SetToolTip(CbxResolution, Tooltips.TipCbxResolution)
        toolTip_Big.SetToolTip(LbLCalibEfficiencyOld, GlobalConsts.clbLCalib_Efficiency_Tip)
        toolTip1.SetToolTip(LbLGainStep1Capt, Messages.csTip_Gain_for_Step_1)
        toolTip_Big.SetToolTip(LbLCalibEfficiency, GlobalConsts.clbLCalib_Efficiency_Tip)
        toolTip1.SetToolTip(LbLGainC_NC, Messages.csTip_Gain_for_Step_1)
        toolTip1.SetToolTip(btnSuspendResume, CommonMessages.csClickSuspend2runOtherAppl)
        toolTip1.SetToolTip(GrCurrentReading, "Press CTRL + x to switch to channel x")
#End If

        Dim sFNum As Integer
        ' Marker positions at 20, 40, 60 and 80 percent of half the display width. Example: width
        ' 200 gives a half of 100, so 20, 40, 60 and 80.
        DLED_A2D_Width_0_5 = 0.5 * DLED_A2D.Width
        iE_X1 = 0.2 * DLED_A2D_Width_0_5
        iE_X2 = 0.4 * DLED_A2D_Width_0_5
        iE_X3 = 0.6 * DLED_A2D_Width_0_5
        iE_X4 = 0.8 * DLED_A2D_Width_0_5


        sFNum = FreeFile()
        ' Output mode truncates the log, so each call starts a fresh file whose first line is the
        ' file's own name.
        FileOpen(sFNum, GlobalConsts.sFileNameLog, OpenMode.Output)
        PrintLine(sFNum, GlobalConsts.sFileNameLog)
        FileClose(sFNum)


        ' Places the real-value text box exactly over the mV/V combo box so that one of them can
        ' stand in for the other.
        txtLoadCellmV_V_REAL.Top = CbxLoadCellmV_V.Top
        txtLoadCellmV_V_REAL.Left = CbxLoadCellmV_V.Left

    End Sub

End Class
