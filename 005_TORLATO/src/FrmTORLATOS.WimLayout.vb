' Rearranges and relabels one parameter form for different weigher modes (sorting weigher, check
' weigher and general WIM), and shows or hides fields according to the board firmware version held
' in iCard_version_EX and fCard_version. Set_Gr_CHECK_W_Param builds on Set_Gr_WimParam, so the
' check layout is the WIM layout with some rows removed. WRITE_Param_FLag_MemTest runs a chained
' command exchange with the board, where each step runs only if the previous one succeeded. Every
' form key press refreshes the password timeout and then goes to Control_KeyUp for shortcut
' dispatch. Mouse handlers record the cursor position over GrPortName.
Imports VELLENO.SharedDll
Imports LCIC_4CH_SHARED_CODE.LCIC_4CH
Imports NineRays.Win.Widgets
Imports SDMan

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sorting-weigher layout: GrCW_WAM is placed at the origin of GrParameters at the same width
    ''' and height, the catch-weigher wording is changed to "Sort", and the stabilization, group and
    ''' sort-range controls are positioned from GrParameters' size.
    ''' </summary>
    Private Sub Set_Gr_New_SORT_W_WAM_Param()
        GlobalConsts.DeleteFile("RunSortRangesForm.txt")

        FraFillingDefinition.Visible = False
        GrCW_WAM.Width = GrParameters.Width
        GrParameters.Top = GrCurWeight.Top
        GrCW_WAM.Top = 0
        GrCW_WAM.Left = 0
        ' The height spans from GrCurWeight's top to GrAutoZero's bottom, and GrCW_WAM copies it
        ' on the next line.
        GrParameters.Height = GrAutoZero.Top + GrAutoZero.Height - GrCurWeight.Top
        GrCW_WAM.Height = GrParameters.Height

        GrCW_WAM.Visible = True
        GrTimeout.Visible = True

        GrWim_Parameters.Visible = False
        GrSpecParam.Visible = False
        Gr_Start_End_Mode.Visible = False

        LbLImpactLevel_CW.Visible = False
        txtImpactLevel_CW.Visible = False
        LbLUnitImpactLevel_CW.Visible = False


        Dim iTop As Integer
        Dim i_distance As Integer
        Dim i_height As Single
        Dim f_Top As Single
        Dim f_distance As Single

        ' This leaves a right margin of 10% of the group's width, e.g. Left 10 and Width 400 give
        ' a form width of 450.
        Width = (GrParameters.Left + 1.1 * GrParameters.Width)

        GrCW_WAM.Text = "Sort-Weigher Parameters"

        LBLSamplingRate_CW.Text = LBLSamplingRate_CW.Text.Replace("Catch", "Sort")
        GrPackageDitection.Text = "Object Detection"
        GrThreshold.Visible = False
        ChkOpticSensorInUse.Visible = False
        chkCW_modeStartsByReSet.Text = chkCW_modeStartsByReSet.Text.Replace("Catch", "Sort")
        GrOpticSensor.Visible = False
        GrOpticSensor.Top = 30
        GrOpticSensor.Text = "Time Limits"
        GrOpticSensor.Height = 100

        i_height = GrOpticSensor.Height
        ' The proportions are taken from the height of 100 set just above, so f_Top is about 66.4
        ' and f_distance about 25.7. The group is then enlarged to 140, but the rows keep these
        ' 100-based positions.
        f_Top = 0.6642857142857143 * i_height
        f_distance = 0.2571428571428571 * i_height

        GrOpticSensor.Height = 140
        LbLOpticSensorTimeout.Location = New System.Drawing.Point(10, f_Top)
        LbLOpticSensorTimeout.Size = New System.Drawing.Size(96, 16)
        LbLOpticSensorTimeout.Text = "Input Timeout"

        ' The text box sits 4 pixels above the label's top. The label, box and unit columns start
        ' at x = 10, 110 and 155.
        txtOpticSensorTimeout.Location = New System.Drawing.Point(110, f_Top - 4)
        txtOpticSensorTimeout.Size = New System.Drawing.Size(44, 22)

        LbLUnitOpticSensorTimeout.Location = New System.Drawing.Point(155, f_Top)
        LbLUnitOpticSensorTimeout.Size = New System.Drawing.Size(25, 16)

        GrStabilization.Visible = True
        txtMinTimeMS_onScale.Visible = False
        CreateGrStabilization()

        ChkGroup.Visible = True
        GrGroup.Left = GrParameters.Left
        GrGroup.Top = GrParameters.Top + GrParameters.Height
        GrGroup.Width = GrParameters.Width

        ' The group sizes are fractions of GrParameters' width. For a width of 400, GrMachines is
        ' 160 wide at left 20 and GrPorts is 100 wide at left 200.
        GrMachines.Width = 0.4 * GrParameters.Width
        GrPorts.Width = 0.25 * GrParameters.Width

        GrMachines.Left = 0.05 * GrParameters.Width
        GrPorts.Left = 0.5 * GrParameters.Width

        ListboxGroup.Left = 0.02 * GrParameters.Width
        ListBoxPorts.Left = 0.02 * GrParameters.Width

        ListboxGroup.Width = 0.35 * GrParameters.Width
        ListBoxPorts.Width = 0.2 * GrParameters.Width

        ' btnSetGroup lines up with the top of the ports list and sits 2 pixels to the right of
        ' GrPorts.
        btnSetGroup.Top = GrPorts.Top + ListBoxPorts.Top
        btnSetGroup.Left = GrPorts.Left + GrPorts.Width + 2

        ' Sort-Range Button
        GrPackageDitection.Height = GrPackageDitection.Height

        iTop = GrOpticSensor.Top + GrOpticSensor.Height
        i_distance = (0.5 * (GrPackageDitection.Height - iTop - btnSortRange.Height))

        ' The sort-range button is centred in the gap between GrStabilization's bottom and
        ' GrPackageDitection's bottom. For example, with a group height of 300, iTop 200 and a
        ' button height of 30, i_distance is 35 and the button top is 235.
        iTop = GrStabilization.Top + GrStabilization.Height
        i_distance = (0.5 * (GrPackageDitection.Height - iTop - btnSortRange.Height))

        btnSortRange.Top = iTop + i_distance
        txtRangeSize.Top = btnSortRange.Top
        ' This aligns the label's bottom edge with the text box's bottom edge.
        LbLRangeSize.Top = txtRangeSize.Top + (txtRangeSize.Height - LbLRangeSize.Height)

        LbLRangeSize.BackColor = GrPackageDitection.BackColor

        LBLUnitMinTimeMS_onScale.Visible = False
        LBLSamplingRate_CW.Visible = False
        txtSamplingRate_CW.Visible = False
        LBLUnitSamplingRate_CW.Visible = False

        btnSortRange.Visible = True

        toolTip1.SetToolTip(LBLStabilizationTime, TooltipsSettings.TipStabilizationTime)
        toolTip1.SetToolTip(LBLSortStabilizationTimeout, TooltipsSettings.TipSortStabilizationTimeout)
        toolTip1.SetToolTip(LBLStableDeltaWeight, TooltipsSettings.TipStableDeltaWeight)

    End Sub

    ''' <summary>
    ''' Check-weigher layout. It must call Set_Gr_WimParam first, because that method resets the
    ''' sizes and positions that the lines below then trim.
    ''' </summary>
    Private Sub Set_Gr_CHECK_W_Param()
        Call Set_Gr_WimParam()

        LbLScaleWidth.Visible = False
        txtScaleWidth.Visible = False
        LbLUnit_ScaleWidth.Visible = False

        LbLMaxSpeed.Visible = False
        txtMaxSpeed.Visible = False
        LbLUnit_MaxSpeed.Visible = False
        ' The threshold row becomes the last row. For example, LbLThreshold.Top 40 and Height 16
        ' give a group height of 96, and GrSpecParam is then placed below it with a gap equal to
        ' GrWim_Parameters.Top.
        GrWim_Parameters.Height = 2 * LbLThreshold.Top + LbLThreshold.Height
        GrSpecParam.Top = 2 * GrWim_Parameters.Top + GrWim_Parameters.Height
        GrParameters.Text = "Check Weigher Parameters"
    End Sub
    ''' <summary>
    ''' General WIM layout: shows the WIM groups and hides the cow and filling ones, then enables
    ''' version-dependent rows. Some of these are gated on the integer code iCard_version_EX and one
    ''' on the decimal fCard_version.
    ''' </summary>
    Private Sub Set_Gr_WimParam()

        Dim iVerNum As Integer
        GrCowParam.Visible = False
        FraFillingDefinition.Visible = False
        GrParameters.Visible = True
        GrWim_Parameters.Visible = True
        GrWim_Parameters_Flag = True
        GrSpecParam.Visible = True

        GrParameters.Height = Gr_Start_End_Mode.Top + Gr_Start_End_Mode.Height - GrPortName.Top
        GrParameters.Top = GrCurWeight.Top
        GrParameters.Height = (Gr_Start_End_Mode.Top + Gr_Start_End_Mode.Height) + GrParameters.Top
        GrParameters.Width = GrWim_Parameters.Width + 2 * GrWim_Parameters.Left

        Dim bSpeedCorrectionVisible As Boolean = (iCard_version_EX >= 3114)
        LbLSpeedCorrectionFactor.Visible = bSpeedCorrectionVisible
        txtSpeedCorrectionFactor.Visible = bSpeedCorrectionVisible

        ' Both positions scale with the group height; a height of 200 puts GrWim_Parameters at top
        ' 24 and GrSpecParam at 260.
        GrWim_Parameters.Top = 0.12 * GrWim_Parameters.Height
        GrSpecParam.Top = 1.3 * GrWim_Parameters.Height

        ChkmodeStartsByReSet.Visible = False
        GrTimeout.Visible = True

        RB_Starts_by_PC.Visible = True
        RB_Starts_Ends_by_input1_on_input2_on.Visible = True
        RB_Starts_Ends_by_input1_on_off.Visible = True

        GrNewWimParam.Left = 6

        GrWim_Parameters.Left = GrNewWimParam.Left
        GrWim_Parameters.Width = GrNewWimParam.Width

        btnSensors.Top = GrParameters.Height - 1.5 * btnSensors.Height
        GrWim_Parameters.Visible = True
        ' This converts the decimal version to hundredths above 3.05. For example, 3.07 gives 2
        ' and takes the branch below, while 3.04 gives -1 and keeps GrSpecParam.
        iVerNum = 100 * (CDbl(fCard_version.ToString) - 3.05)

        If iVerNum >= 0 Then
            GrSpecParam.Visible = False
            ' Adding these groups to GrParameters.Controls makes GrParameters their parent, and
            ' GrNewWimParam is then placed 20 pixels above GrSpecParam's position.
            GrParameters.Controls.Add(GrWim_Parameters)
            GrParameters.Controls.Add(GrNewWimParam)
            GrNewWimParam.Top = GrSpecParam.Top - 20
            GrWim_Parameters.BackColor = GrNewWimParam.BackColor
            LbLUnitStartNoise.Text = ""
            LbLUnitMainReadings.Text = ""
        End If

        Width = GrParameters.Left + GrParameters.Width + 3 * Gr_Start_End_Mode.Left
        Gr_Start_End_Mode.Text = Messages.Gr_Start_End_Mode_Txt_unchk

        GlobalConsts.Do_Align_Bottom(LbLKoeff, txtKoeff)

        InitToolTipInstructions4Wim_mode()

        GrWim_Parameters.Visible = True

        If (iVerNum > 3.108) Then

        End If


        ' From 3115, the Input 3 row is shown and GrNewWimParam ends one label height below it;
        ' the row offers 0, 1 or 2, with 0 as the default. Below 3115, the group is cut off at the
        ' Input 3 label's top, which hides that row.
        If iCard_version_EX >= 3115 Then 'VELLENO-A-NS3100 ...
            iVerNum = GrNewWimParam.Height
            iVerNum = (LbLInput3Mode.Top + 2 * LbLInput3Mode.Height)
            GrNewWimParam.Height = iVerNum
            LbLInput3Mode.Visible = True
            cbxInput3xStatus.Visible = True


            cbxInput3xStatus.Items.Clear()

            cbxInput3xStatus.Items.Add("0")
            cbxInput3xStatus.Items.Add("1")
            cbxInput3xStatus.Items.Add("2")
            cbxInput3xStatus.Text = "0"
            ' From 3129, the Input 4 controls keep their current visibility; below that they are
            ' hidden.
            If iCard_version_EX >= 3129 Then    ' ... VELLENO-A-NS3200 ...

            Else
                LbLInput4Mode.Visible = False
                cbxInput4Status.Visible = False
            End If
        Else
            GrNewWimParam.Height = LbLInput3Mode.Top
            LbLInput3Mode.Visible = False
            cbxInput3xStatus.Visible = False
        End If

        ' Control_KeyUp reads this flag to decide whether the Ctrl+Shift board-hello shortcut may
        ' act.
        Flag_Version_APPL = (iCard_version_EX >= 3116)

        ' Only for code 3127 does manual zero take the place, size and location of the auto-zero
        ' group. Its max-shift field is placed at 30% of the height and centred; e.g. a width of
        ' 200 and a box of 60 give left 70.
        If iCard_version_EX = 3127 Then

            GrAutoZero.Visible = False
            GrManualZero.Visible = True

            GrManualZero.Size = GrAutoZero.Size
            GrManualZero.Location = GrAutoZero.Location

            GrManualZero.Text = "Manual Zero"

            LbLCloseManualZero.Visible = False
            GrMinMaxLimitationType.Visible = False
            LbLMaxZeroShift.Top = 0.3 * (GrManualZero.Height)

            txtMaxZeroShift.Top = LbLMaxZeroShift.Top + LbLMaxZeroShift.Height

            LbLUnitMaxZeroShift.Top = txtMaxZeroShift.Top
            txtMaxZeroShift.Left = 0.5 * (GrManualZero.Width - txtMaxZeroShift.Width)
            LbLUnitMaxZeroShift.Left = txtMaxZeroShift.Left + txtMaxZeroShift.Width

        End If

    End Sub

    ''' <summary>
    ''' Sends "W10298", and only if that exchange reports success does it send "124816". Only a
    ''' reply containing that same text, a carriage return and "ok" triggers the high-speed "S"
    ''' command. A failure at any step ends the method without any message.
    ''' </summary>
    Public Sub WRITE_Param_FLag_MemTest()
        Dim ReadAftWriteResult As String
        Dim FlagSET_RsetCalibrFlag As Boolean
        Dim wR_Result As Integer = 25

        FlagSET_RsetCalibrFlag = Get_Response_From_LCIC("W10298" & vbCr,
                                wR_Result, ReadAftWriteResult)

        If FlagSET_RsetCalibrFlag Then

            FlagSET_RsetCalibrFlag = Get_Response_From_LCIC("124816" & vbCr,
                                wR_Result, ReadAftWriteResult)

            If FlagSET_RsetCalibrFlag Then

                If ReadAftWriteResult.IndexOf("124816" & vbCr & "ok") >= 0 Then

                    GlobalConsts.Do_High_Speed_LCIC_WIM_Command("S", ReadAftWriteResult)

                End If

            End If


        Else

        End If

    End Sub


    ''' <summary>
    ''' Compares the key with cSR4000_B but takes no action on a match.
    ''' </summary>
    Private Sub Text_Box_KeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        If (e.KeyCode = cSR4000_B) Then

        End If
    End Sub

    ''' <summary>
    ''' Shortcut dispatcher, called from the form's KeyDown. The cSR4000_B key moves focus to an
    ''' enabled save button and returns early. Escape closes the form, and the method then goes on
    ''' to check the modifier keys.
    ''' </summary>
    Private Sub Control_KeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim Answer As DialogResult
        If (e.KeyCode = cSR4000_B) Then
            If btnSaveToBoard.Enabled Then
                btnSaveToBoard.Focus()
                Exit Sub
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Close()

        End If
        ' Because "=" binds tighter than "And", this reads as Control And Shift And (KeyCode =
        ' cSR800_B). The hello flag is set only when the board lookup is allowed and
        ' Flag_Version_APPL (version 3116 or higher) is set.
        If e.Control And e.Shift And e.KeyCode = cSR800_B Then
            Flag_Allow_Find_Board_Using_AppL = Allow_Find_Board_Using_AppL()
            If Flag_Allow_Find_Board_Using_AppL Then
                If Flag_Version_APPL Then
                    Me.lblErrMessage.Text = "APPL" & "----"
                    lblErrMessage.Visible = True
                    Flag_Apllication_Send_to_board_Hello = True
                End If
            End If

        ElseIf e.Control Then
            Select Case e.KeyCode
                Case Keys.B
                    Do_CTRL_B()
                Case Keys.E
                    ' Ctrl+E asks for confirmation, with Cancel as the default button, before
                    ' channel selection 0, while Ctrl+1 to Ctrl+4 select a channel directly.
                    Answer = MessageBox.Show("Current channel is " & giCurChan & ". Click 'Ok' to select another channel.", CommonMessages.cAttention, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    If Answer = Windows.Forms.DialogResult.OK Then
                        Call Show_Selected_Channel(0)
                    End If
                Case Keys.D1
                    Show_Selected_Channel(1)
                Case Keys.D2
                    Show_Selected_Channel(2)
                Case Keys.D3
                    Show_Selected_Channel(3)
                Case Keys.D4
                    Show_Selected_Channel(4)
                Case Keys.I
                    Do_CTRL_I()
                Case Keys.M
                    Do_CTRL_M()
                Case Keys.D
                    Menu_SetToDefaultParameters()


                Case Keys.Q
                    GlobalConsts.Controls_Text_Define_Var_forForm(GlobalConsts.Master_M_Form)
                Case Keys.P
                    Flag_Show_Password_window_by_CtrL_P = True
                Case Keys.L
                    CommonMessages.Do_CTRL_L(btnLang, lblErrMessage)
                Case Keys.R
                    ' Ctrl+R passes the current visibility of the secret field so that
                    ' ShowHideSecretParams can act on it.
                    ShowHideSecretParams(txtAllowByMZ_ChangeAZLimits.Visible)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The password timeout is refreshed on every key press before any shortcut runs.
    ''' </summary>
    Private Sub FrmTORLATOS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ParamLockPW.Update_PW_Timeout()
        Control_KeyUp(e)
    End Sub

    Private Sub GrPortName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ParamLockPW.Update_PW_Timeout()
    End Sub

    ''' <summary>
    ''' Records the cursor position in GrPortName's client coordinates while the pointer is over it.
    ''' </summary>
    Private Sub GrPortName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GrPortName.MouseMove
        Cursor_Xb = e.X
        Cursor_Yb = e.Y
    End Sub

    Private Sub GrPortName_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrPortName.MouseLeave
        ' A value of -1 marks that the cursor has left GrPortName.
        Cursor_Xb = -1
        Cursor_Yb = -1
    End Sub
End Class
