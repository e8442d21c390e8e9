' Manages the zero-limit, input-4, speed and date/time parameter controls of the settings form,
' and builds the address strings used to talk to the board. The three limitation-type radio
' buttons and two numeric text boxes are kept in step: a radio choice writes a fixed value pair
' into the boxes through txtMinMaxLimitationType_Text, and ReadBoardMinMaxLimitType maps a pair
' read from the board back to a radio button. Do_backColorForMinMaxLimType compares the chosen
' type with MinMaxLimitationTypeBRD and grays the buttons that differ. Edits refresh the password
' timeout through ParamLockPW.Update_PW_Timeout, and most text boxes hand their value to
' Txt_box_Changed with their bounds and backing field. Board reads and writes go through getRAddr
' and getWAddr, which add the channel times 1000 to a base address.
Imports Microsoft.Win32

Imports NineRays.Win.Widgets

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    Public Sub Show_No_response_from_address()
        ' The template holds an "XXXXX" placeholder that is replaced by the first RS485 address
        ' before the follow-up hint is appended.
        Dim sText As String = CommonMessages.NoResponseFromAddress
        sText = sText.Replace("XXXXX", sFirstRS485Address)
        sText = sText & vbNewLine & CommonMessages.PleaseSelectAnotherAddress

        System.Windows.Forms.MessageBox.Show(sText, CommonMessages.cAttention, System.Windows.Forms.MessageBoxButtons.OK)

    End Sub

    '-- not used in  UpDateProgressBar1
    Public Sub Show_CorrFactorTable_with_Lang()
        Try
            frm_CorrFactorTable.Text = Messages.WCFT_Me_Txt
            frm_CorrFactorTable.LbLTableSize.Text = Messages.WCFT_LbLTableSize_Txt
            frm_CorrFactorTable.LbLPleaseWait.Text = Messages.WCFT_LbLPleaseWait_Txt
            frm_CorrFactorTable.txtCorrectionFactor.Text = Messages.WCFT_txtCorrFactor_Txt
            ' Speed unit index 1 selects the mph caption; every other index falls back to km/h.
            If iSpeedUnitIndex = 1 Then
                frm_CorrFactorTable.txtSpeed.Text = Messages.WCFT_txtSpeed_mph
            Else
                frm_CorrFactorTable.txtSpeed.Text = Messages.WCFT_txtSpeed_kmh
            End If
            frm_CorrFactorTable.btnSave.Text = Messages.btnSaveToBoard_Txt

        Catch ex As Exception
            Debugger.Break()
            '-- not found for following language
        End Try
    End Sub

    Public Sub UpDate_ProgressBar1(ByVal Delta As Integer)

        Dim New_ProgressBar1_Value As Integer = SetpointForm.ProgressBar1.Value + Delta
        ' The bar is clamped at its maximum, so a large Delta leaves it full instead of raising an
        ' out-of-range error.
        If New_ProgressBar1_Value > SetpointForm.ProgressBar1.Maximum Then
            SetpointForm.ProgressBar1.Value = SetpointForm.ProgressBar1.Maximum
        Else
            SetpointForm.ProgressBar1.Value += Delta
        End If

    End Sub

    Private Sub Menu_SetToDefaultParameters()

        Dim sText As String

        ' The lines are joined with Lf then Cr, and the indented heading comes first.
        sText = "        " & CommonMessages.PleaseNote
        sText = sText & ControlChars.Lf & ControlChars.Cr & Messages.DefaultParamMsg1
        sText = sText & ControlChars.Lf & ControlChars.Cr & Messages.DefaultParamMsg2
        sText = sText & ControlChars.Lf & ControlChars.Cr & Messages.DefaultParamMsg2a
        sText = sText & ControlChars.Lf & ControlChars.Cr & Messages.DefaultParamMsg2b
        sText = sText & ControlChars.Lf & ControlChars.Cr & Messages.DefaultParamMsg3

        Dim resp As DialogResult
        ' The timeout is refreshed before and after the modal question, so it restarts once the
        ' user answers.
        ParamLockPW.Update_PW_Timeout()
        ' Button2 makes No the default, so pressing Enter does not reset the parameters.
        resp = MessageBox.Show(sText, CommonMessages.cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        ParamLockPW.Update_PW_Timeout()
        If resp = DialogResult.Yes Then
            ' Only a Yes answer sets the flags; closing the manual-zero group afterwards returns
            ' the More/Less button to its "more" state.
            Flag_SaveDefaultParamExitWimMode = True

            SetToDefaultParameters2()

            If GrManualZero.Visible Then
                CloseGrManualZero()
            End If
        End If

    End Sub

    Private Sub SetToDefaultParameters2()

        ' Only flags are raised here; the values are written elsewhere when these flags are seen.
        ' The correction-factor form is closed only if it exists.
        FLAG_Save_Default_Parameters = True
        ParamLockPW.FLag_TMP_Save_Board = True
        If Not frm_CorrFactorTable Is Nothing Then
            frm_CorrFactorTable.Close()
        End If


    End Sub

    Private Sub GrAutoZero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrAutoZero.Click
        ShowHideAutoManualZero(True)
    End Sub 'GrAutoZero_Click

    Private Sub GrManualZero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrManualZero.Click
        ShowHideAutoManualZero(False)
    End Sub 'GrManualZero_Click

    Public Sub ShowHideAutoManualZero(ByVal FT As Boolean)
        Exit Sub

    End Sub

    Private Sub LbLZeroMax_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLZeroMax.Click
        ShowHideAutoManualZero(True)
    End Sub

    Private Sub LbLZeroMin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLZeroMin.Click
        ShowHideAutoManualZero(True)
    End Sub

    Private Sub LbLAutoTare_TimeLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLAutoTare_TimeLimit.Click
        ShowHideAutoManualZero(True)
    End Sub

    Private Sub LbLMaxZeroShift_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLMaxZeroShift.Click
        ShowHideAutoManualZero(False)
    End Sub

    Private Sub txtMaxZeroShift_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxZeroShift.TextChanged
        ParamLockPW.Update_PW_Timeout()
        ' The text is accepted only within fMaxZeroShift_Min..fMaxZeroShift_Max; the resolution
        ' display is refreshed only when Txt_box_Changed returns True.
        Dim Do_ShowWeightWithResolution As Boolean = Txt_box_Changed(sender, fMaxZeroShift_Min, fMaxZeroShift_Max, fMaxZeroShift)
        If Do_ShowWeightWithResolution Then
            ShowWeightWithResolution(sender)
        End If
    End Sub 'txtMaxZeroShift_TextChanged

    Private Sub btnMore__Click()
        Dim Vis_txtAllowByMZ_ChangeAZLimits As Boolean = txtAllowByMZ_ChangeAZLimits.Visible
        Dim Vis_txtAllowChangeAZ_Limits As Boolean = txtAllowChangeAZ_Limits.Visible
        Dim Vis_txtMinMaxLimitationType As Boolean = txtMinMaxLimitationType.Visible

        ' The button caption doubles as the toggle state: the "more" caption opens the manual-zero
        ' group directly below the auto-zero group, and any other caption closes it.
        If btnMore.Text = Messages.btnMoreMore Then
            GrManualZero.Top = GrAutoZero.Top + GrAutoZero.Height
            GrManualZero.Visible = True
            btnMore.Text = Messages.btnMoreLess
            Do_A_Z_LimitationTypeEnamble()
        Else
            CloseGrManualZero()
        End If
        ' Zero-shift controls are shown for Floating and SemiFloating and hidden for Fixed, on
        ' both open and close.
        ShowHideZeroShiftInFixed(Not RB_Fixed.Checked)
    End Sub

    Private Sub btnMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMore.Click
        btnMore__Click()
    End Sub

    Public Sub CloseGrManualZero()
        GrManualZero.Visible = False
        btnMore.Text = Messages.btnMoreMore
    End Sub

    Private Sub LbLCloseManualZero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLCloseManualZero.Click
        CloseGrManualZero()
    End Sub

    Public Sub Do_A_Z_LimitationTypeEnamble()

        If chkAutoZeroAct.Checked = False Then
            ' The limitation-type tooltip appears only while auto zero is unchecked; otherwise it
            ' is cleared with an empty string.
            toolTip_Big.SetToolTip(GrMinMaxLimitationType, TooltipsSettings.gTipEnabledMinMaxZeroLimits)
        Else
            toolTip_Big.SetToolTip(GrMinMaxLimitationType, "")
        End If
    End Sub

    Public Sub txtMinMaxLimitationType_Text()

        ' Skipped until the form is activated, so setting radio buttons during loading does not
        ' overwrite the values read from the board.
        If Not Activated_form_Flag Then
            Exit Sub
        End If


        ' CheckedChanged fires on both the button being unchecked and the one being checked, so
        ' this runs twice per switch; both runs read the same current state.
        ShowHideZeroShiftInFixed(Not RB_Fixed.Checked)

        If RB_Fixed.Checked Then
            ' Each choice writes a type code and a value pair: Fixed gives 1, 170 and 0; Floating
            ' gives 2, 85 and the board's stored second value; SemiFloating gives 3, 170 and 1.
            ' Writing the boxes raises their TextChanged handlers, which normalise the values
            ' again.
            txtMinMaxLimitationType.Text = 1
            txtAllowChangeAZ_Limits.Text = 170
            txtAllowByMZ_ChangeAZLimits.Text = 0
            Do_backColorForMinMaxLimType()
        Else
            If RB_Floating.Checked Then
                txtMinMaxLimitationType.Text = 2
                txtAllowChangeAZ_Limits.Text = 85
                txtAllowByMZ_ChangeAZLimits.Text = i_AllowByMZ_ChangeAZLimitsBRD
                Do_backColorForMinMaxLimType()
            Else
                If RB_SemiFloating.Checked Then
                    txtMinMaxLimitationType.Text = 3
                    txtAllowChangeAZ_Limits.Text = 170
                    txtAllowByMZ_ChangeAZLimits.Text = 1
                    Do_backColorForMinMaxLimType()
                Else
                End If
            End If
        End If

    End Sub

    Private Sub RB_Fixed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Fixed.CheckedChanged
        txtMinMaxLimitationType_Text()
    End Sub

    Private Sub RB_Floating_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Floating.CheckedChanged
        txtMinMaxLimitationType_Text()
    End Sub

    Private Sub RB_SemiFloating_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_SemiFloating.CheckedChanged
        txtMinMaxLimitationType_Text()
    End Sub

    '--Reads Byte 6
    Public Sub ReadBoardMinMaxLimitType()

        ' Expects both boxes to hold integers, since the text is converted implicitly to Integer.
        Dim i85_or_170 As Integer
        Dim i0_or_1 As Integer
        i85_or_170 = txtAllowChangeAZ_Limits.Text
        i0_or_1 = txtAllowByMZ_ChangeAZLimits.Text

        ' Mapping back: 170 with 0 is Fixed, 85 is Floating whatever the second value, and 170
        ' with 1 is SemiFloating. Any other pair leaves the type and the radio buttons unchanged.
        If i85_or_170 = 170 Then
            If i0_or_1 = 0 Then
                txtMinMaxLimitationType.Text = 1
                RB_Fixed.Checked = True
                Exit Sub
            End If
        End If

        If i85_or_170 = 85 Then
            txtMinMaxLimitationType.Text = 2
            RB_Floating.Checked = True
            Exit Sub
        End If

        If i85_or_170 = 170 Then
            If i0_or_1 = 1 Then
                txtMinMaxLimitationType.Text = 3
                RB_SemiFloating.Checked = True
                Exit Sub
            End If
        End If

    End Sub

    '--Save Byte 6
    Public Sub Save2BoardMinMaxLimitType()

        Dim iMinMaxLimitType As Integer
        iMinMaxLimitType = txtMinMaxLimitationType.Text

        '-- No need to save because of Uplaod parameters from board 
        Select Case iMinMaxLimitType
            Case 1
                'Fixed
            Case 2
                'Floating
            Case 3
                'Semi_Floating
        End Select

    End Sub

    Private Sub txtAllowChangeAZ_Limits_TextChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAllowChangeAZ_Limits.TextChanged
        ParamLockPW.Update_PW_Timeout()
        ' Any numeric value other than 85 is forced to 170. Setting Text raises this handler
        ' again, and that second pass sees 170 and keeps it. Non-numeric text is passed on to
        ' Txt_box_Changed untouched.
        If IsNumeric2(txtAllowChangeAZ_Limits.Text) Then
            If CDbl(txtAllowChangeAZ_Limits.Text) = 85 Then
            Else
                txtAllowChangeAZ_Limits.Text = 170
            End If
        End If

        Txt_box_Changed(sender, i_AllowChangeAZ_Limits_Min, i_AllowChangeAZ_Limits_Max, i_AllowChangeAZ_LimitsBRD)
    End Sub 'txtAllowChangeAZ_Limits_TextChanged

    Private Sub txtAllowByMZ_ChangeAZLimits_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAllowByMZ_ChangeAZLimits.TextChanged
        ParamLockPW.Update_PW_Timeout()
        ' Same rule with 1 and 0: any numeric value other than 1 becomes 0.
        If IsNumeric2(txtAllowByMZ_ChangeAZLimits.Text) Then
            If CDbl(txtAllowByMZ_ChangeAZLimits.Text) = 1 Then
            Else
                txtAllowByMZ_ChangeAZLimits.Text = 0
            End If
        End If

        Txt_box_Changed(sender, i_AllowByMZ_ChangeAZLimits_Min, i_AllowByMZ_ChangeAZLimits_Max, i_AllowByMZ_ChangeAZLimitsBRD)

    End Sub

    Public Sub Do_backColorForMinMaxLimType()

        ' All three buttons are first reset to the group colour, so an earlier highlight never
        ' lingers.
        RB_Fixed.BackColor = GrMinMaxLimitationType.BackColor
        RB_Floating.BackColor = GrMinMaxLimitationType.BackColor
        RB_SemiFloating.BackColor = GrMinMaxLimitationType.BackColor

        Dim iMinMaxLimTyp_txt As Integer = txtMinMaxLimitationType.Text
        ' When the chosen type matches the board's type, nothing is highlighted.
        If MinMaxLimitationTypeBRD = iMinMaxLimTyp_txt Then
            Exit Sub
        End If

        ' Otherwise both the chosen and the board's button turn light gray; for example board 1
        ' with a choice of 3 grays Fixed and SemiFloating.
        Select Case iMinMaxLimTyp_txt

            Case 1
                RB_Fixed.BackColor = Color.LightGray
            Case 2
                RB_Floating.BackColor = Color.LightGray
            Case 3
                RB_SemiFloating.BackColor = Color.LightGray
        End Select

        Select Case MinMaxLimitationTypeBRD

            Case 1
                RB_Fixed.BackColor = Color.LightGray
            Case 2
                RB_Floating.BackColor = Color.LightGray
            Case 3
                RB_SemiFloating.BackColor = Color.LightGray
        End Select

    End Sub


    Public Sub ShowHideSecretParams(ByVal FT As Boolean)

        ' True hides the three raw value boxes and False shows them.
        txtAllowByMZ_ChangeAZLimits.Visible = Not FT
        txtAllowChangeAZ_Limits.Visible = Not FT
        txtMinMaxLimitationType.Visible = Not FT

    End Sub

    Public Sub UpdateTip_SpecifyMaxZeroShift2()

        ' For fMaxZeroShift 5 the second line reads from -5 to 5, followed by the unit label's
        ' text; the same tooltip is set on the text box and its label.
        Dim sTmpTipSpecifyMaxZeroShift2 As String = TooltipsSettings.gTipSpecifyMaxZeroShift2.Replace("XXXXX", -fMaxZeroShift)
        sTmpTipSpecifyMaxZeroShift2 = sTmpTipSpecifyMaxZeroShift2.Replace("YYYYY", fMaxZeroShift)
        sTmpTipSpecifyMaxZeroShift2 = sTmpTipSpecifyMaxZeroShift2.Replace("ZZZZZ", LbLUnitMaxZeroShift.Text)

        toolTip_Big.SetToolTip(txtMaxZeroShift, TooltipsSettings.gTipSpecifyMaxZeroShift1 & ControlChars.CrLf & sTmpTipSpecifyMaxZeroShift2)
        toolTip_Big.SetToolTip(LbLMaxZeroShift, TooltipsSettings.gTipSpecifyMaxZeroShift1 & ControlChars.CrLf & sTmpTipSpecifyMaxZeroShift2)

    End Sub

    Public Sub ShowForeColorMaxExpectedSpeed(ByVal sender As Object, ByVal RB As Color)

        If Not Activated_form_Flag Then
            Exit Sub
        End If

        ' sender is late-bound, so any control with a Text property can be passed in. The colours
        ' are applied only when that text is numeric.
        Dim sText As String = sender.Text

        If IsNumeric2(sText) Then
            LbLExpectedSpeed.ForeColor = RB
            txtExpectedSpeed.ForeColor = RB
            LbLMaxSpeed.ForeColor = RB
            txtMaxSpeed.ForeColor = RB
            ' The error message is built only when the colour passed in is red.
            If Not LbLMaxSpeed.ForeColor.Equals(Color.Red) Then
                Exit Sub
            End If

            ' The template depends on whether the max-speed box is enabled, and the two templates
            ' take the labels in swapped placeholder order; every "~" is removed from the result.
            If txtMaxSpeed.Enabled Then
                sText = Messages.MaxSpeedLessEstimatedSpeed
                sText = sText.Replace("YYYYY", LbLExpectedSpeed.Text)
                sText = sText.Replace("XXXXX", LbLMaxSpeed.Text)
                sText = sText.Replace("~", "")
            Else
                sText = Messages.EstimatedSpeedMoreMaxSpeed
                sText = sText.Replace("XXXXX", LbLExpectedSpeed.Text)
                sText = sText.Replace("YYYYY", LbLMaxSpeed.Text)
                sText = sText.Replace("~", "")
            End If
            lblErrMessage.Text = sText
        End If
    End Sub

    '-- will be used only for 2 channels
    Public Sub Show_how_starts_vehicle()

        ' The checkbox becomes i_WiMStartByReSet_PC 1 or 0, and the group caption and tooltips are
        ' switched to the matching texts.
        If ChkWiMmodeStartByReset.CheckState = System.Windows.Forms.CheckState.Checked Then
            i_WiMStartByReSet_PC = 1
            sTTT_AfterBoardReset_runs = TooltipsSettings.gTipAfterBrdResetWimModeRuns
            Gr_Start_End_Mode.Text = Messages.Gr_Start_End_Mode_Txt_chk
            toolTip1.SetToolTip(Gr_Start_End_Mode, TooltipsSettings.sTipWIMmodeHowTostart_chk)
        Else
            '-- 0 in board
            i_WiMStartByReSet_PC = 0
            sTTT_AfterBoardReset_runs = TooltipsSettings.gTipAfterBrdResetGenModeRuns
            Gr_Start_End_Mode.Text = Messages.Gr_Start_End_Mode_Txt_unchk
            toolTip1.SetToolTip(Gr_Start_End_Mode, TooltipsSettings.sTipWIMmodeHowTostart_unchk)
        End If

    End Sub

    Private Sub cbxInput4Status_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput4Status.SelectedIndexChanged
        Dim iInput4_Param As Integer
        ' The combo text must convert with CInt. Values 0 to 2 are copied into txtInput4Status,
        ' which raises its own validation, and any other value calls DoStop. The tooltip is
        ' refreshed in both cases.
        iInput4_Param = CInt(cbxInput4Status.Text)

        ParamLockPW.Update_PW_Timeout()
        If iInput4_Param >= 0 And iInput4_Param <= 2 Then

            txtInput4Status.Text = iInput4_Param

            Are_data_changed()
        Else
            DoStop()
        End If
        Do_Input4_Status_toolTip(iInput4_Param)

    End Sub


    Public Sub Do_Input4_Status_toolTip(ByVal iInput4_Param As Integer)

        Dim sTip4 As String
        Dim sInput4_Param As String
        sInput4_Param = TooltipsSettings.gToolTip4Text0 + ControlChars.Lf + ControlChars.Cr

        Dim sAllTip4 As String

        Dim RB12Check_sTip4 As String
        RB12Check_sTip4 = TooltipsSettings.gToolTip4Text1a + ControlChars.Lf + ControlChars.Cr
        RB12Check_sTip4 = RB12Check_sTip4 + TooltipsSettings.gToolTip4Text1b + ControlChars.Lf + ControlChars.Cr

        Dim IOFS_sTip4 As String

        IOFS_sTip4 = TooltipsSettings.gToolTip4Text2a + ControlChars.Lf + ControlChars.Cr
        IOFS_sTip4 = IOFS_sTip4 + TooltipsSettings.gToolTip4Text2b + ControlChars.Lf + ControlChars.Cr

        ' The label tooltip always holds all three explanations, while the combo tooltip holds
        ' only the one for the current value.
        sAllTip4 = sInput4_Param + ControlChars.Lf + ControlChars.Cr
        sAllTip4 = sAllTip4 + RB12Check_sTip4 + ControlChars.Lf + ControlChars.Cr
        sAllTip4 = sAllTip4 + IOFS_sTip4

        Select Case iInput4_Param

            ' Value 0 shows both start/end radio buttons and enables the first one.
            Case 0

                sTip4 = sInput4_Param
                RB_Starts_Ends_by_input1_on_off.Visible = True
                RB_Starts_Ends_by_input1_on_input2_on.Visible = True
                RB_Starts_Ends_by_input1_on_off.Enabled = True
                Exit Select
            ' Value 1 hides the input-2 option and forces the input-1 on/off option checked and
            ' disabled.
            Case 1

                sTip4 = RB12Check_sTip4
                RB_Starts_Ends_by_input1_on_off.Visible = True
                RB_Starts_Ends_by_input1_on_input2_on.Visible = False
                RB_Starts_Ends_by_input1_on_off.Checked = True
                RB_Starts_Ends_by_input1_on_off.Enabled = False
                Exit Select
            ' Value 2 changes only the tooltip and leaves the radio buttons as they were.
            Case 2

                sTip4 = IOFS_sTip4
                Exit Select
        End Select

        toolTip1.SetToolTip(cbxInput4Status, sTip4)
        toolTip1.SetToolTip(LbLInput4Mode, sAllTip4)


    End Sub

    Private Sub txtInput4Status_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput4Status.TextChanged
        ParamLockPW.Update_PW_Timeout()
        Txt_box_Changed(sender, i_Input4Status_Min, i_Input4Status_Max, i_Input4Status)
        ' The combo copies the text box's back colour, so it shows the same validation colour as
        ' the hidden value box.
        cbxInput4Status.BackColor = txtInput4Status.BackColor
    End Sub

    Private Sub cbxInput4Status_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput4Status.Click
        ' Each interaction with the combo restarts the password timeout, including click,
        ' double-click, drop-down, focus and drag-over.
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub cbxInput4Status_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput4Status.DoubleClick
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub cbxInput4Status_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput4Status.DropDown
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub cbxInput4Status_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput4Status.GotFocus
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub cbxInput4Status_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles cbxInput4Status.DragOver
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Public Function SetChannel(ByVal Channel As Integer) As String
        Dim sCurrentChannel As String = ""

        ' Returns an empty string at once while the port is stopped.
        If Port_Stop_Flag Then
            Return ""
        End If

        Try
            ' The channel number is sent as text, and ReadCOM(5) gives the length of the reply, of
            ' which only that many characters are used.
            m_CommPort.WriteCOM("" & Channel)
            Dim ParamLength As Integer = m_CommPort.ReadCOM(5)
            If ParamLength > 0 Then
                sCurrentChannel = m_CommPort.InputStreamString
                sCurrentChannel = sCurrentChannel.Substring(0, ParamLength)
                ' The echoed channel is compared numerically with giCurChan; a match sets the
                ' caption suffix, and a mismatch shows both values in the two message labels.
                If CDbl(sCurrentChannel) = giCurChan Then
                    CurrentChannelCaption = " (Channel#" & sCurrentChannel & ")"
                Else
                    lblErrMessage.Text = "curChan " & sCurrentChannel & " != giCurChan " & giCurChan
                    LbLTimeoutMessage.Text = lblErrMessage.Text
                End If
            Else
                Debugger.Break()
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try

        ' Returns the echoed text, or an empty string when nothing was read or an exception
        ' occurred.
        Return sCurrentChannel

    End Function

    Public Function getRAddr(ByVal AddressBase As Integer) As String
        ' Addresses are the channel times 1000 plus the base, prefixed with R or W and ended with
        ' CR; for giCurChan 2 and base 11 the result is "R2011" followed by CR.
        getRAddr = "R" & (giCurChan * 1000 + AddressBase) & vbCr
    End Function

    Public Function getWAddr(ByVal AddressBase As Integer) As String
        getWAddr = "W" & (giCurChan * 1000 + AddressBase) & vbCr
    End Function

    Public Function getW_ChAddr(ByVal iCh As Integer, ByVal AddressBase As Integer) As String
        ' Takes the channel as a parameter instead of using giCurChan.
        getW_ChAddr = "W" & (iCh * 1000 + AddressBase) & vbCr
    End Function


    Public Function getWAddrForChannel(ByVal Chan As Integer, ByVal AddressBase As Integer) As String
        getWAddrForChannel = "W" & (Chan * 1000 + AddressBase) & vbCr
    End Function

    Public Function getiAddr2(ByVal AddressBase As Integer) As Integer
        ' The numeric form of the same address, without prefix or CR.
        Return giCurChan * 1000 + AddressBase
    End Function



    Public Sub Write_LCIC_WIM4_DefaultFor2Channels(ByVal AddressBase As Integer, ByVal savedVal As String, ByVal sRespFormat As String)
        Dim sReturn As String
        ' The same value is written to the same base address on channels 1 and 2, and both
        ' addresses are marked to be read back after saving.
        Write_LCIC_WIM4(getWAddrForChannel(1, AddressBase) & savedVal, LBLWork, sRespFormat, sReturn)
        Write_LCIC_WIM4(getWAddrForChannel(2, AddressBase) & savedVal, LBLWork, sRespFormat, sReturn)
        bReadAfterSave_Flag(1000 + AddressBase) = 1
        bReadAfterSave_Flag(cSR2000 + AddressBase) = 1
    End Sub

    Private Sub txtMinTimeOnScaleMs_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinTimeOnScaleMs.TextChanged
        ' Both timing boxes accept 0 to 10000.
        Txt_box_Changed(sender, 0.0F, 10000.0F, fMinTimeOnScale)
    End Sub

    Private Sub txtMaxTimeBTW_LR_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxTimeBTW_LR.TextChanged
        Txt_box_Changed(sender, 0.0F, 10000.0F, fMaxTimeBTW_LR)
    End Sub

    Private Sub txtMaxSpeed_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSpeed.TextChanged
        ' Before activation the max-speed text is not validated; after it, the accepted range is
        ' 0.1 to 999.9.
        If Not Activated_form_Flag Then
            Exit Sub
        End If

        If Txt_box_Changed(sender, 0.1F, 999.9F, f_MaxSpeed) Then
        Else
        End If
    End Sub

    Public Sub ReadDateTimeCalib(ByVal CurChan As Integer)

        Dim Flag_Default_Param As Boolean = False
        Dim sRetData As String
        Const cFormat_DateTime As String = "0000000"
        Dim fTime As Single
        ' The date is read with a seven-digit format. A numeric value from 10107 to 123199 is kept
        ' and padded to six digits, so 31524 becomes "031524".
        Master_M_Form.Read_LCIC_WIM3(sR8_Date_CH(CurChan), sA8_Date_CH(CurChan), LBLWork, cFormat_DateTime, sRetData)
        If IsNumeric2(sRetData) Then
            Try
                fTime = Convert.ToSingle(sRetData)
                If 10107.0 <= fTime And fTime <= 123199.0 Then
                    LbLDate_Text(CurChan) = fTime.ToString("000000")
                Else
                    '-- month day year
                    LbLDate_Text(CurChan) = cSR10000 * Now.Month + 100 * Now.Day + Now.Year Mod 100
                    Flag_Default_Param = True
                End If
            Catch ex As Exception
                LbLDate_Text(CurChan) = cSR10000 * Now.Month + 100 * Now.Day + Now.Year Mod 100
                Flag_Default_Param = True
            End Try
        Else
            LbLDate_Text(CurChan) = cSR10000 * Now.Month + 100 * Now.Day + Now.Year Mod 100
            Flag_Default_Param = True
        End If
        Board_Param_Is_Default(8) = Flag_Default_Param
        ' The flag is cleared so the time check below starts fresh.
        Flag_Default_Param = False

        Master_M_Form.Read_LCIC_WIM3(sR11_Time_CH(CurChan), sA11_Time_CH(CurChan), LBLWork, cFormat_DateTime, sRetData)
        If IsNumeric2(sRetData) Then
            Try
                fTime = Convert.ToSingle(sRetData)
                ' A time from 0 to 2400 is kept as four digits; otherwise the current time is used
                ' as 100 times the hour plus the minute, so 14:05 becomes 1405.
                If 0 <= fTime And fTime <= 2400.0 Then
                    LbLTime_Text(CurChan) = fTime.ToString("0000")
                Else
                    LbLTime_Text(CurChan) = 100 * Now.Hour + Now.Minute Mod 100
                    Flag_Default_Param = True
                End If
            Catch ex As Exception
                LbLTime_Text(CurChan) = 100 * Now.Hour + Now.Minute Mod 100
                Flag_Default_Param = True
            End Try
        Else
            LbLTime_Text(CurChan) = 100 * Now.Hour + Now.Minute Mod 100
            Flag_Default_Param = True
        End If
        Board_Param_Is_Default(cN11_Time) = Flag_Default_Param
    End Sub

    Public Function GetTimeAsHH_mm(ByVal HH_mm As Integer) As String
        Dim sText As String = ""
        Try
            ' The last two digits are minutes, padded to two places, and the rest are hours; 905
            ' gives MM 5 and HH 9, so the result is "9:05".
            Dim MM As Integer = HH_mm Mod 100
            If MM < 10 Then
                sText = "0"
            End If
            Dim HH As Integer = (HH_mm - MM) / 100
            Dim sRetVal As String = HH & ":" & sText & MM
            Return sRetVal
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Function

End Class
