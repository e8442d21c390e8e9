' Reconfigures one calibration wizard form for each of its first four steps. Each Show_Step method
' sets CurStep and toggles which group boxes, labels and buttons are visible. It then stacks the
' visible groups at fixed offsets below GrCurrentReading and aligns GrSteps with the bottom-right
' corner of the lowest group. LbLNext goes just above GrSteps, and the form is sized around the
' groups. Each method ends by handing the password-lock flag to a step-specific helper. Shared
' flags carry results between steps: step 3 clears Zero_SkipTrue_NextFalse_Flag, and step 4 reads
' it to choose which zero A2D value becomes final.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports SDMan

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

#Region " Show_Move_Steps "

    ''' <summary>
    ''' Step 1 shows the last calibration next to the current reading and writes the parameter
    ''' summary to the protocol.
    ''' </summary>
    Private Sub Show_Step_1()
        CurStep = 1

        ChkSave2Library.Visible = False
        btnLibrary.Visible = False
        LbLStability.Visible = False
        GrNewCalibration.Visible = False
        GrBoxParameters.Visible = False
        GrZero.Visible = False
        btnNext.Enabled = True
        GrWeight.Visible = False
        btnSkip.Visible = False
        LbLWarning.Visible = False

        GrLastCalibration.Visible = True
        GrCurrentReading.Visible = True
        GrSteps.Visible = True
        LbLNext.Visible = True
        ' The prompt depends on whether the correct parameter-lock password was given; only the
        ' password variant gets a trailing period here.
        If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then
            LbLNext.Text = cNext1 & "."
        Else
            LbLNext.Text = cNext1_NO_PW
        End If

        'location of groupboxes: --------------------------------
        GrCurrentReading.Top = 10
        GrCurrentReading.Left = 10
        ' Stacks the last-calibration group 10 px under the reading group, e.g. Top 10 and Height
        ' 200 give 220.
        GrLastCalibration.Top = 10 + GrCurrentReading.Top + GrCurrentReading.Height
        GrLastCalibration.Left = 10

        Do_Weight_visible_status(True)

        btnBack.Visible = False
        btnCancel.Text = btnCancel_Text

        Do_GrSteps1()
        'location of GrSteps:
        GrSteps.Top = GrLastCalibration.Top + GrLastCalibration.Height - GrSteps.Height
        GrSteps.Left = GrCurrentReading.Left + GrCurrentReading.Width - GrSteps.Width
        'background form:
        Me.Width = 20 + GrCurrentReading.Left + GrCurrentReading.Width
        ' The form keeps a 20 px margin right of the reading group and 50 px below the lowest
        ' group; the other steps use the same margins.
        Me.Height = 50 + GrLastCalibration.Top + GrLastCalibration.Height
        'location of lblNext
        LbLNext.Top = GrSteps.Top - LbLNext.Height - 10
        LbLNext.Left = GrSteps.Left
        LbLNext.Width = GrSteps.Width

        LbLNext2.Visible = False
        LbLCalibEfficiency.Visible = True
        lbLCalib_EfficiencyD.Visible = True
        LbLNext.ForeColor = Color.Black
        LbLStability.Visible = True
        LbLStabilityComments.Visible = True

        ' Recomputes NewResolution_Index from the resolution combo text as it stands now.
        NewResolution_Index = Get_Resolution_Index(CbxResolution.Text)
        Dim Temp_Efficiency_String As String = lbLCalib_EfficiencyDold.Text
        Do_3_Points_in_CalibrationName()
        ' These value labels take the last-calibration group's background colour.
        LbLDate.BackColor = GrLastCalibration.BackColor
        LbLTime.BackColor = GrLastCalibration.BackColor
        LbLCounterD.BackColor = GrLastCalibration.BackColor
        LbLZeroA2D_LC.BackColor = GrLastCalibration.BackColor
        LbLGainStep1Val.BackColor = GrLastCalibration.BackColor

        GrPortName.BackColor = GrLastCalibration.BackColor
        GrPortName.Visible = True
        GrBaudrate.Visible = True
        GrPortName.Top = GrLastCalibration.Top
        ' Port and baud-rate groups are right-aligned with the reading group, with the baud group
        ' directly under the port group and given the same width.
        GrPortName.Left = GrCurrentReading.Left + GrCurrentReading.Width - GrPortName.Width
        GrBaudrate.Left = GrPortName.Left
        GrBaudrate.Top = GrPortName.Top + GrPortName.Height
        GrBaudrate.Width = GrPortName.Width

        ' Once Protocoll_Step1_Flag is set, later visits to step 1 skip this block, so the summary
        ' is not appended again. Each entry is "caption = value" plus CRLF, and the gain line also
        ' appends Gain_Final after a slash.
        If Protocoll_Step1_Flag = False Then
            Protocoll_String = LbLLoadCellmV_V.Text & " = " & CbxLoadCellmV_V.Text & vbCrLf
            Protocoll_String = Protocoll_String & "Unit = " & Cbx_Unit.Text & vbCrLf
            Protocoll_String = Protocoll_String & LbLLoadCellsCapacity.Text & " = " & txtLoadCellsCapacity.Text & vbCrLf
            Protocoll_String = Protocoll_String & LbLMaximumLoad.Text & " = " & txtMaximumLoad.Text & vbCrLf
            Protocoll_String = Protocoll_String & LbLResolution.Text & " = " & CbxResolution.Text & vbCrLf
            Protocoll_String = Protocoll_String & LbLCounter.Text & " = " & LbLCounterD.Text & vbCrLf
            Protocoll_String = Protocoll_String & LbLZeroA2D_C_LC.Text & " = " & LbLZeroA2D_LC.Text & vbCrLf
            Protocoll_String = Protocoll_String & LbLGainStep1Capt.Text & " = " & LbLGainStep1Val.Text & "/" & Gain_Final & vbCrLf
            Do_current_protocoll(Protocoll_String)
            Protocoll_Step1_Flag = True
        End If
        ' Called after every control has been positioned for this step.
        Locate_LbLTimeoutMessage()
        Do_Step1_Align()
    End Sub

    ''' <summary>
    ''' Step 2 shows the parameter box for load cell, unit, capacity, maximum load and resolution.
    ''' </summary>
    Private Sub Show_Step_2()
        CurStep = 2
        btnNLAdjustment.Visible = False
        GrPortName.Visible = False
        GrBaudrate.Visible = False
        ChkSave2Library.Visible = True
        ChkSave2Library.Enabled = True

        GrNewCalibration.Visible = False
        GrBoxParameters.Visible = True
        btnNext.Enabled = True
        btnSkip.Enabled = False
        GrZero.Visible = False
        btnSkip.Visible = True
        GrWeight.Visible = False
        LbLWarning.Visible = False
        GrBoxParameters.Enabled = True

        GrLastCalibration.Visible = False
        GrCurrentReading.Visible = False
        GrSteps.Visible = True
        ' Sets a prompt only when LbLNext is empty. The checkbox test further down can still
        ' overwrite it with cNext2.
        If LbLNext.Text = "" Then
            If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then
                LbLNext.Text = cNext2 & "."
            Else
                LbLNext.Text = cNext2_NO_PW & "."
            End If
        End If

        'location of groupboxes: --------------------------------
        GrCurrentReading.Top = 10
        GrCurrentReading.Left = 10
        GrBoxParameters.Top = 10
        GrBoxParameters.Left = 10
        Do_GrSteps2()
        btnBack.Visible = True
        'location of GrSteps:
        GrSteps.Top = GrBoxParameters.Top + GrBoxParameters.Height - GrSteps.Height
        GrSteps.Left = GrCurrentReading.Left + GrCurrentReading.Width - GrSteps.Width
        'location of lblNext
        LbLNext.Top = GrSteps.Top - LbLNext.Height - 10
        LbLNext.Left = GrSteps.Left
        LbLNext.Width = GrSteps.Width

        'location of lbLButtonLibrary
        btnLibrary.Visible = True
        ' The library button is enabled only when Library_File_Exists returns True.
        btnLibrary.Enabled = Library_File_Exists()
        ' GrBoxParameters.Top was just set to 10, so the button lands at 30 and is centred in the
        ' GrSteps column, e.g. (200 - 80) / 2 = 60 px in.
        btnLibrary.Top = 3 * GrBoxParameters.Top
        btnLibrary.Left = LbLNext.Left + (GrSteps.Width - btnLibrary.Width) / 2

        LbLCalibEfficiency.Visible = False
        lbLCalib_EfficiencyD.Visible = False
        LbLNext2.Visible = False

        '------ 2009.06.29: ----------------------------------------------
        Do_GrBoxParameters_disnable(True)
        ' Do_BackColor is called on each combo for its effect; none of its results changes the
        ' flow here.
        If Do_BackColor(CbxLoadCellmV_V, fCurLoadCellmV_V) Then
        End If
        If Do_BackColor(Cbx_Unit, sCur_Unit) Then
        End If
        If Do_BackColor(CbxResolution, fCurResolution) Then
            fCurResolution_old = fCurResolution_old
            fCurResolution_new = fCurResolution_new
        End If
        LbLClickZero.Text = sClickZero
        '-- new stability: --------------------------
        LbLStabilityComments.Visible = LbLStability.Visible
        'background form:
        Me.Width = 20 + GrCurrentReading.Left + GrCurrentReading.Width      'width
        Me.Height = 50 + GrBoxParameters.Top + GrBoxParameters.Height  'height
        ' Maximum load is editable in this step only.
        TxtMaximumLoad.ReadOnly = False

        ' This uses the checkbox state from before it is recomputed from the last calibration type
        ' below.
        If ChkFast_digital_calibration.Checked = False Then
            LbLNext.Text = cNext2
        End If
        Locate_LbLTimeoutMessage()
        Do_Step2_with_PW(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
        ' The checkbox is ticked only when LbLLastTypeCalib is numeric and equals 22. If the text
        ' is "5" and both real fields hold text, it is unticked. If either real field is empty,
        ' zero balance is cleared and a non-22 type leaves the checkbox as it was.
        If IsNumeric2(LbLLastTypeCalib.Text) Then
            If txtLoadCellmV_V_REAL.Text = "" Or txtZeroBalance_REAL.Text = "" Then
                txtZeroBalance_REAL.Text = ""
                If CInt(LbLLastTypeCalib.Text) = 22 Then
                    ChkFast_digital_calibration.Checked = True
                End If
            Else
                If CInt(LbLLastTypeCalib.Text) = 22 Then
                    ChkFast_digital_calibration.Checked = True
                Else
                    ChkFast_digital_calibration.Checked = False
                End If
            End If
        Else
            ChkFast_digital_calibration.Checked = False
        End If
        ' With fast digital calibration, Next is relabelled, XXXXX in the prompt is replaced by
        ' that label, and GrSteps shows the two-step caption.
        If ChkFast_digital_calibration.Checked Then
            btnNext.Text = btnNextSave2Board_Text
            LbLNext.Text = cNext2_XXXXX.Replace("XXXXX", btnNext.Text)
            GrSteps.Text = GrSteps_Text2_of_2
        End If
        ' This only shows and enables the checkbox; it never hides it here.
        If Flag_IMS_allows_FastDigCalib = True Then
            ChkFast_digital_calibration.Enabled = True
            ChkFast_digital_calibration.Visible = True
        End If
        Do_Step2_Collection()

    End Sub

    ''' <summary>
    ''' Step 3 is the zero step, entered only when the step 2 parameters validate.
    ''' </summary>
    Private Sub Show_Step_3()
        ' If Validation_test fails, CurStep returns to 2 and no control is changed.
        If Validation_test() Then
        Else
            CurStep = 2
            Exit Sub
        End If
        CurStep = 3
        btnLibrary.Visible = False
        btnSkip.Visible = True
        Weight_defined_flag = False
        LbLStability.Visible = True
        Do_Weight_visible_status(False)

        GrNewCalibration.Visible = False
        GrBoxParameters.Visible = False
        GrZero.Visible = True
        btnZero.Enabled = True
        ' Skip is allowed only when a previous gain (dGain_old) is positive.
        If dGain_old > 0 Then
            btnSkip.Enabled = True
        Else
            btnSkip.Enabled = False
        End If
        GrWeight.Visible = False
        LbLWarning.Visible = False
        GrLastCalibration.Visible = False
        GrCurrentReading.Visible = True
        GrSteps.Visible = True
        Me.btnZero.Visible = True

        'location of groupboxes: --------------------------------
        GrCurrentReading.Top = 10
        GrCurrentReading.Left = 10
        ' The zero group sits 40 px under the reading group.
        GrZero.Top = 40 + GrCurrentReading.Top + GrCurrentReading.Height
        GrZero.Left = 10

        GrSteps.Text = GrSteps_Text3_of_5
        btnBack.Visible = True
        'location of GrSteps:
        GrSteps.Top = GrZero.Top + GrZero.Height - GrSteps.Height
        GrSteps.Left = GrCurrentReading.Left + GrCurrentReading.Width - GrSteps.Width
        'location of lblNext
        LbLNext.Top = GrSteps.Top - LbLNext.Height - 10
        LbLNext.Left = GrSteps.Left
        LbLNext.Width = GrSteps.Width

        LbLNext2.Visible = False

        Dim TmpLbLNext As String = LbLNext.Text
        Dim TmpLbLNext2 As String = LbLNext2.Text

        'background form:
        Me.Width = 20 + GrCurrentReading.Left + GrCurrentReading.Width      'width
        Me.Height = 50 + GrZero.Top + GrZero.Height  'height

        ' New_ZeroA2D_Tip is read right after Do_ZeroA2D_Tip. When it is empty, only skipping is
        ' offered: Next is disabled and the new-zero labels are hidden.
        Do_ZeroA2D_Tip()
        If New_ZeroA2D_Tip = "" Then
            LbLNext.Text = ""
            LbLNext.Text = cClick_Skip_Zero & "."
            lblNewZero.Visible = False
            LbLZeroZeroA2D.Visible = False
            btnNext.Enabled = False
        Else
            LbLNext.Text = cNext3 & " or " & cClick_Skip_Zero & "."
            lblNewZero.Visible = True
            LbLZeroZeroA2D.Visible = True
            btnNext.Enabled = True
        End If
        ' Step 4 reads this flag: False selects the new zero from LbLZeroZeroA2D, True selects the
        ' old one.
        Zero_SkipTrue_NextFalse_Flag = False
        '-- new stability: --------------------------
        LbLStabilityComments.Visible = LbLStability.Visible
        txtMaximumLoad_BackColor = TxtMaximumLoad.BackColor
        ChkSave2Library.Visible = False
        btnZero.Focus()
        Locate_LbLTimeoutMessage()
        Do_Step3_with_PW(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
    End Sub

    ''' <summary>
    ''' Step 4 is the sample-weight step, which also fixes the zero A2D value chosen in step 3.
    ''' </summary>
    Private Sub Show_Step_4()
        AfterCalibration_flag = False
        CurStep = 4
        Gr_SerialNumber.Visible = False
        ChkSave2Library.Visible = False
        LbLStability.Visible = True
        GrNewCalibration.Visible = False
        GrBoxParameters.Visible = False
        GrZero.Visible = False
        GrWeight.Visible = True
        ' Next is enabled only when the entered weight passes IsNumeric2.
        If IsNumeric2(txtSpecifyWeight.Text) Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If
        btnSkip.Visible = True
        If dGain_old > 0 Then
            btnSkip.Enabled = True
        Else
            btnSkip.Enabled = False
        End If
        DLED_Weight.Visible = False
        LbLWeight_C.Visible = False
        LbLUnitWgt.Visible = False
        btnNext.BackColor = SystemColors.Control
        btnReady.BackColor = SystemColors.Control
        ' Without the password, Ready stays disabled; with it, Ready follows the same numeric test
        ' as Next.
        If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False Then
            btnReady.Enabled = False
        Else
            btnReady.Enabled = IsNumeric2(txtSpecifyWeight.Text)
        End If

        GrLastCalibration.Visible = False
        GrCurrentReading.Visible = True
        GrSteps.Visible = True

        'location of groupboxes: --------------------------------
        GrCurrentReading.Top = 10
        GrCurrentReading.Left = 10
        ' The weight group sits 60 px under the reading group.
        GrWeight.Top = 60 + GrCurrentReading.Top + GrCurrentReading.Height
        GrWeight.Left = 10
        LbLSpecifid_Weight_(True)
        GrSteps.Text = GrSteps_Text4_of_5
        btnBack.Visible = True
        'location of GrSteps:
        GrSteps.Top = GrWeight.Top + GrWeight.Height - GrSteps.Height
        GrSteps.Left = GrCurrentReading.Left + GrCurrentReading.Width - GrSteps.Width
        'location of lblNext
        LbLNext.Top = GrSteps.Top - LbLNext.Height - 40 - 20  '2012.03.08
        LbLNext.Left = GrSteps.Left
        LbLNext.Width = GrSteps.Width

        txtSpecifyWeight.Focus()

        '2011.06.16: ------------------------------------------------------------------
        LbLNext2.Top = LbLNext.Top
        LbLNext2.Left = LbLNext.Left
        LbLNext2.Width = LbLNext.Width
        LbLNext2.Visible = True
        LbLNext2.Text = LbLNext2.Text
        '2011.06.16: ------------------------------------------------------------------

        'location of lbLWarning
        LbLWarning.Top = LbLNext2.Top + LbLNext2.Height + 10
        LbLWarning.Left = GrSteps.Left
        LbLWarning.Width = GrSteps.Width
        ' Both labels must hold integer text, since CInt raises an exception otherwise.
        If Zero_SkipTrue_NextFalse_Flag = True Then
            iZeroA2D_Old = CInt(LbLZeroA2D_LC.Text)
            Zero_A2D_Final = iZeroA2D_Old
        Else
            iZeroA2D_new = CInt(LbLZeroZeroA2D.Text)
            Zero_A2D_Final = iZeroA2D_new
        End If
        ' The prompt uses Sample_Weight_A2D_Flag before it is cleared further down, so it reflects
        ' the state on entry.
        If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then
            If Sample_Weight_A2D_Flag = False Then
                LbLNext.Text = cClick_Skip_Weight & "."
            Else
                LbLNext.Text = cNext4 & " or " & cClick_Skip_Weight & "."
            End If
        Else
            If Sample_Weight_A2D_Flag = False Then
                LbLNext.Text = cClick_Skip_Weight & "."
            Else
                LbLNext.Text = cNext4_NO_PW & " or " & cClick_Skip_Weight & "."
            End If
        End If
        '---- 11/22/2011: -----------------------------------------------------------------------
        If IsNumeric2(txtSpecifyWeight.Text) Then
            If MaxLoadWeight_Test() Then
                Invalid_sample_weight_Flag = False 'valid sample weight
            Else
                Invalid_sample_weight_Flag = True 'invalid sample weight
            End If
        Else
            Invalid_sample_weight_Flag = False
        End If
        '---- 11/22/2011: -----------------------------------------------------------------------
        LbLWeight.Visible = False
        LbLNext.ForeColor = Color.Black
        Weight_SkipTrue_NextFalse_Flag = False '2010.10.29
        Sample_Weight_A2D_Flag = Sample_Weight_A2D_Flag
        ' Clearing the flag means a fresh weight reading is needed after each entry into step 4.
        Sample_Weight_A2D_Flag = False
        ' Resolution may have changed in step 2, so the index is recomputed here.
        NewResolution_Index = Get_Resolution_Index(CbxResolution.Text)
        LbLStabilityComments.Visible = LbLStability.Visible
        'background form:
        Me.Width = 20 + GrCurrentReading.Left + GrCurrentReading.Width      'width
        Me.Height = 50 + GrWeight.Top + GrWeight.Height  'height
        Locate_LbLTimeoutMessage()

        ' Runs last so the password-dependent helper sees the finished layout.
        Do_Step4_with_PW(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
    End Sub

#End Region 'Show_Move_Steps

End Class
