' Form-side logic for configuring a connected card: probing and opening its communication port,
' tracking start/end-mode and checkbox settings, and laying the form out for each card mode. Port
' probing calls OpenPort first, then reads the response, so OpenPort must leave m_CommPort open on
' the chosen port. Setting handlers do nothing until Activated_form_Flag is set. They compare each
' form-side value with the value read from the card, paint differing controls light gray, and
' update Data1_are_changed_Flag or the save-button state. The Set_Gr_* methods hide, move and
' resize group boxes so one form serves the cow, fill, catch-weigher and sort-weigher layouts.
Imports NineRays.Win.Widgets
Imports System.Threading

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Advances the progress bars on F_SEL_PRT and zast by the same step, clamping each at its
    ''' Maximum so setting Value never goes out of range.
    ''' </summary>
    Private Sub Add_Step_Show_ProgrBar(ByVal add_x As Integer)
        ' Example: Value 95, Maximum 100, add_x 10 gives 105 > 100, so Value is set to 100 instead
        ' of 105.
        If F_SEL_PRT.ProgressBar1.Value + add_x > F_SEL_PRT.ProgressBar1.Maximum Then
            F_SEL_PRT.ProgressBar1.Value = F_SEL_PRT.ProgressBar1.Maximum
        Else : F_SEL_PRT.ProgressBar1.Value += add_x

        End If

        ' Uses >= here, unlike the check above, so zast's bar is also hidden once a step lands
        ' exactly on Maximum (90 + 10 with Maximum 100 hides it).
        If zast.ProgressBar1.Value + add_x >= zast.ProgressBar1.Maximum Then
            zast.ProgressBar1.Value = zast.ProgressBar1.Maximum
            zast.ProgressBar1.Visible = False
        Else : zast.ProgressBar1.Value += add_x

        End If


    End Sub

    ' function Listen_Comm_Port is checking if Start Port the LCIC-8CH answers 
    ' PARAMETERS: port number
    '             Buffer for response
    ' Used by port wizard
    Public Function Listen_Comm_Port(ByVal port As Integer, ByRef FirstLCIC_WIM_response As String) As Boolean
        ' Returns True only when the port opens and the card sends a non-empty response. A failed
        ' open, an empty response or any exception ends without a Return, which gives the Boolean
        ' default False.
        Try
            ' Records the probed port in m_LCICPort and the fixed 115200 rate in iBaudRateCur
            ' before opening, so other code sees the values being tried.
            m_LCICPort = port
            iBaudRateCur = 115200
            If OpenPort(port, iBaudRateCur) Then
                m_CommPort.Port = port

                ' Waits 30 ms after the read before taking InputStreamString, giving the response
                ' time to arrive in the stream.
                m_CommPort.ReadCOM(50)
                Thread.Sleep(30)

                FirstLCIC_WIM_response = m_CommPort.InputStreamString
                If Not FirstLCIC_WIM_response = "" Then
                    Return True
                Else : Return False
                End If

            End If
        Catch ex As Exception
            ' Matches the timeout by exact message text; any other exception message also falls
            ' through to the default False.
            If ex.Message = "Read Error: Timeout error" Then Return False
        End Try
    End Function


    ' function OpenPort is opening communication channel ( USB/COM/... etc)
    ' PARAMETERS: port number
    '              iBaudRate
    ' Used by port wizard
    Public Function OpenPort(ByVal port As Integer, ByVal i_BaudRate As Integer) As Boolean
        ' With Virtual_LCIC_Flag set, nothing is opened and the function returns the default
        ' False.
        If Not Virtual_LCIC_Flag Then
            Try
                ' If Open
                ' With or without A/D
                ' 8 bits Data
                ' No Parity
                ' 1 stop bit
                m_CommPort.Close()
                ' Closes any open channel before reopening, so a repeated call can switch ports or
                ' baud rates. Both branches pass 8 data bits, no parity, one stop bit and 2 ^ 12
                ' (4096) as the last argument.
                m_CommPort.Port = port
                If (m_CommPort.sPortType = "COM") Then
                    m_CommPort.Open(port, i_BaudRate, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 2 ^ 12)
                Else
                    ' Non-COM channels are selected by serial number, and the port number is
                    ' treated as 1-based: port 1 reads Serial_Number(0).
                    m_CommPort.SerialNumber = Serial_Number(port - 1)
                    m_CommPort.Open(port, i_BaudRate, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 2 ^ 12)

                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
        End If

    End Function

    ' function ClosePort is closing communication channel ( USB/COM/... etc)
    ' PARAMETERS: port number
    ' Used by port wizard
    Public Function ClosePort(ByVal port As Integer) As Boolean
        ' The port argument is ignored, and the single m_CommPort channel is closed. In virtual
        ' mode it returns the default False.
        If Not Virtual_LCIC_Flag Then
            Try
                m_CommPort.Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
        End If

    End Function
    ' RadioButtonChangedTest contains common code for all radio buttons of start and end types
    Private Sub RB_Starts_by_PC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Starts_by_PC.Click
        ' The three Click handlers ignore clicks before activation and clicks on the button whose
        ' index is already in PrevRadioButtonIndex. The indices are 0 for PC start, 1 for input1
        ' on/off and 3 for input1 on/input2 on.
        If Not Activated_form_Flag Then Exit Sub

        If PrevRadioButtonIndex = 0 Then
            Exit Sub
        End If


        CurrRadioButtonIndex = GetRadioButtonActiveIndex()

    End Sub
    Private Sub RB_Starts_Ends_by_input1_on_input2_on_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Starts_Ends_by_input1_on_input2_on.Click
        If Not Activated_form_Flag Then Exit Sub
        If PrevRadioButtonIndex = 3 Then
            Exit Sub
        End If
        CurrRadioButtonIndex = GetRadioButtonActiveIndex()
    End Sub
    Private Sub RB_Starts_Ends_by_input1_on_off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Starts_Ends_by_input1_on_off.Click
        If Not Activated_form_Flag Then Exit Sub
        If PrevRadioButtonIndex = 1 Then
            Exit Sub
        End If
        CurrRadioButtonIndex = GetRadioButtonActiveIndex()

    End Sub
    ''' <summary>
    ''' Checks the buttons in a fixed order and shifts the current index into PrevRadioButtonIndex.
    ''' Example: Curr 0, then input1 on/off is checked, giving Prev 0 and Curr 1. If none is checked
    ''' it returns 0 and leaves both indices unchanged.
    ''' </summary>
    Private Function GetRadioButtonActiveIndex() As Byte

        If RB_Starts_by_PC.Checked Then
            PrevRadioButtonIndex = CurrRadioButtonIndex
            CurrRadioButtonIndex = 0
            Return CurrRadioButtonIndex
        ElseIf RB_Starts_Ends_by_input1_on_input2_on.Checked Then
            PrevRadioButtonIndex = CurrRadioButtonIndex
            CurrRadioButtonIndex = 3
            Return CurrRadioButtonIndex
        ElseIf RB_Starts_Ends_by_input1_on_off.Checked Then
            PrevRadioButtonIndex = CurrRadioButtonIndex
            CurrRadioButtonIndex = 1
            Return CurrRadioButtonIndex

        Else
            Return 0
        End If
    End Function
#Region "Radio Button Click handler"

    ''' <summary>
    ''' sender is used late-bound, so BackColor and Checked are resolved at run time. The caller has
    ''' already flipped the form-side value before this comparison, and iStart_by_PC_only_PC_par is
    ''' ByRef, so the final write lands in the caller's field.
    ''' </summary>
    Private Sub RadioButtonChangedTest(ByVal sender As Object, ByVal iStart_by_PC_only_Card_par As Integer, ByRef iStart_by_PC_only_PC_par As Integer)
        If Not Activated_form_Flag Then Exit Sub
        ParamLockPW.Update_PW_Timeout()
        ' Example: card value 1, form value flipped from 1 to 0, so the values differ; the button
        ' turns gray and saving to the board is enabled.
        If iStart_by_PC_only_PC_par <> iStart_by_PC_only_Card_par Then
            sender.Backcolor = Color.LightGray
            Do_btnSaveToBord_Enabled(True)
        Else
            sender.backcolor = System.Drawing.SystemColors.Control

            Do_btnSaveToBord_Enabled(False)
            ' When the values match again, saving is disabled here and Are_data_changed recomputes
            ' the overall changed state.
            Are_data_changed()
        End If
        ' Overwrites the flipped value with the button's real Checked state, so the stored 0/1
        ' ends up matching the control whichever way the toggle went.
        If sender.checked = True Then
            iStart_by_PC_only_PC_par = 1
        Else
            iStart_by_PC_only_PC_par = 0
        End If
        ' Called after every change, whether or not the value differs from the card.
        Switch_T_Mode_Interface() ' change mode

    End Sub

    Private Sub RB_Starts_by_PC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Starts_by_PC.CheckedChanged
        If Not Activated_form_Flag Then Exit Sub
        ' 1 - x flips between 0 and 1. Only this handler checks Activated_form_Flag before
        ' flipping; the other two flip first, and RadioButtonChangedTest then returns early if the
        ' form is not activated.
        Me.iStart_by_PC_only_PC = 1 - Me.iStart_by_PC_only_PC
        Me.RadioButtonChangedTest(sender, iStart_by_PC_only_Card, iStart_by_PC_only_PC)

    End Sub
    Private Sub RB_Starts_Ends_by_input1_on_off_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Starts_Ends_by_input1_on_off.CheckedChanged
        Me.iStartEnd_by_Input1_on_off_PC = 1 - Me.iStartEnd_by_Input1_on_off_PC
        Me.RadioButtonChangedTest(sender, iStartEnd_by_Input1_on_off_Card, iStartEnd_by_Input1_on_off_PC)
    End Sub

    Private Sub RB_Starts_Ends_by_input1_on_input2_on_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Starts_Ends_by_input1_on_input2_on.CheckedChanged
        Me.iStartByInp1on_EndByInp2on_PC = 1 - Me.iStartByInp1on_EndByInp2on_PC
        Me.RadioButtonChangedTest(sender, iStartByInp1on_EndByInp2onCard, iStartByInp1on_EndByInp2on_PC)
    End Sub
#End Region

    ' Function ChkGetResultsimmediately__Click handles changes of
    ' Current state of CHECKBOX ChkGetResultsimmediately 
    Private Sub ChkGetResultsimmediately__Click()
        ' Maps the checkbox to 0/1 and compares it with txt_Resultsimmediatelly. A difference
        ' paints the box gray and sets Data1_are_changed_Flag; a match clears the flag and
        ' restores the form colour before Are_data_changed runs.
        If Not Activated_form_Flag Then Exit Sub
        If ChkGetResultsimmediately.CheckState = CheckState.Checked Then
            i_Resultsimmediatelly = 1
        Else
            i_Resultsimmediatelly = 0
        End If
        If i_Resultsimmediatelly <> txt_Resultsimmediatelly Then
            ChkGetResultsimmediately.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else : Data1_are_changed_Flag = False
            ChkGetResultsimmediately.BackColor = Me.BackColor

        End If
        Are_data_changed()
    End Sub
    ' Get value of control ChkGetResultsimmediately. Call for function ChkGetResultsimmediately__Click

    Private Sub ChkGetResultsimmediately_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkGetResultsimmediately.Click
        ' Refreshes the ParamLockPW timeout on each user click before the state is evaluated.
        ParamLockPW.Update_PW_Timeout()
        ChkGetResultsimmediately__Click()

    End Sub

    ' Handles changes of
    ' Current state of CHECKBOX ChkWithPC 
    Private Sub ChkWithPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkWithPC.Click
        ' Same compare-and-mark pattern against txt_With_PC, but coloured through the late-bound
        ' sender.
        If Not Activated_form_Flag Then Exit Sub

        If ChkWithPC.CheckState = CheckState.Checked Then
            i_With_PC = 1
        Else
            i_With_PC = 0
        End If
        If i_With_PC <> txt_With_PC Then
            sender.backcolor = Color.LightGray
            Data1_are_changed_Flag = True
        Else : Data1_are_changed_Flag = False
            sender.backcolor = Me.BackColor

        End If
        Are_data_changed()
    End Sub

    ' Handles changes of
    ' Current state of CHECKBOX ChkStartsByReset 
    Private Sub ChkStartsByReset__Click()
        ' Same pattern against txt_CowStartByReSet. Its Click wrapper below does not refresh the
        ' ParamLockPW timeout.
        If Not Activated_form_Flag Then Exit Sub
        If ChkStartsByReset.CheckState = CheckState.Checked Then
            i_CowStartByReSet = 1
        Else
            i_CowStartByReSet = 0
        End If
        If i_CowStartByReSet <> txt_CowStartByReSet Then
            ChkStartsByReset.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else : Data1_are_changed_Flag = False
            ChkStartsByReset.BackColor = Me.BackColor

        End If
        Are_data_changed()
    End Sub
    Private Sub ChkStartsByReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkStartsByReset.Click
        ChkStartsByReset__Click()

    End Sub

    ''' <summary>
    ''' Cow layout: shows the cow and general parameter groups and hides the fill, WIM, special and
    ''' start/end-mode groups.
    ''' </summary>
    Private Sub Set_Gr_CowParam()
        GrCowParam.Visible = True
        FraFillingDefinition.Visible = False
        GrWim_Parameters.Visible = False
        GrSpecParam.Visible = False
        GrParameters.Visible = True

        ' Places the group 10% of its own height from the top; a height of 200 gives Top 20.
        Me.GrCowParam.Top = 0.1 * GrCowParam.Height
        Me.GrCowParam.Left = GrWim_Parameters.Left

        Gr_Start_End_Mode.Visible = False
        GrTimeout.Visible = True

        ' Stretches GrParameters from the top of GrPortName to the bottom of GrAutoZero; with Top
        ' 10, GrAutoZero Top 200 and Height 40, the height is 230.
        GrParameters.Height = GrAutoZero.Top + GrAutoZero.Height - GrPortName.Top
        GrParameters.Top = GrPortName.Top
        GrParameters.Width = GrWim_Parameters.Width + 2 * GrWim_Parameters.Left
        ' The form width uses Gr_Start_End_Mode.Left as a margin even though that group was hidden
        ' above.
        Me.Width = GrParameters.Left + GrParameters.Width + 3 * Gr_Start_End_Mode.Left

        ' Puts each label on its unit label's row, then aligns its bottom with its text box.
        LbLThreshold_In.Top = LbLUnit_In.Top
        LbLThreshold_Out.Top = LbLUnit_Out.Top
        LbLSanpleRate.Top = LbLUnit_SampRate.Top
        Do_Align_Bottom(Me.LbLThreshold_In, Me.TxtThreshold_In)
        Do_Align_Bottom(Me.LbLThreshold_Out, Me.TxtThreshold_Out)
        Do_Align_Bottom(Me.LbLSanpleRate, Me.txtSampleRate)

    End Sub

    ''' <summary>
    ''' Fill layout: the fill definition frame's bottom is aligned with Gr_Start_End_Mode's bottom,
    ''' and the three start-mode radio buttons are hidden.
    ''' </summary>
    Private Sub Set_Gr_FILLParam()
        FraFillingDefinition.Left = GrParameters.Left
        FraFillingDefinition.Top = Gr_Start_End_Mode.Top + Gr_Start_End_Mode.Height - FraFillingDefinition.Height
        GrParameters.Visible = False
        RB_Starts_by_PC.Visible = False
        RB_Starts_Ends_by_input1_on_input2_on.Visible = False
        RB_Starts_Ends_by_input1_on_off.Visible = False

        Me.ChkmodeStartsByReSet.Visible = True

        LbLOutput1.Top = lblOut2Opt1.Top
        LbLOut1out2.Top = lblOut2Opt2.Top
        lblOut2Opt1.Height = LbLOutput1.Height
        LbLOut1out2.Height = LbLOutput1.Height
        lblOut2Opt2.Height = LbLOutput1.Height

        ' All three setpoint boxes share one spot right of cbxSetPointIndex; they occupy the same
        ' position.
        txtSetpoint1.Top = cbxSetPointIndex.Top
        txtSetpoint1.Left = cbxSetPointIndex.Left + cbxSetPointIndex.Width
        txtSetpoint2.Top = txtSetpoint1.Top
        txtSetpoint2.Left = txtSetpoint1.Left
        txtSetpoint3.Top = txtSetpoint1.Top
        txtSetpoint3.Left = txtSetpoint1.Left

        ' ChrW(177) is the plus-minus sign.
        LbLHiLimit.Text = "Valid Limits (" + ChrW(177) + ")"


        Gr_Start_End_Mode.Text = "Start Fill-mode"
        Me.Width = FraFillingDefinition.Left + FraFillingDefinition.Width + 2 * GrPortName.Left
        btnLibrary.Enabled = Library_File_Exists()
        Do_Lib_toolTip()

        GrNewWimParam.Visible = False
        ' Copies both timing values from their text boxes before Init_A_T_Stabilization is called.
        iDELTA_TIME = txtDeltaTime_ms.Text
        iSTABILIZATION_TIMEOUT = txtStabilizationTimeout.Text
        Init_A_T_Stabilization()
        toolTip_Big.SetToolTip(BtnOutput4, TooltipsSettings.gsClickToShowAdvanceParameters)
        toolTip_Big.SetToolTip(chkSplitted_1st_Batch, "Splitted 1st Batch")

        ' Sets Flag_Version_APPL from the card version reported in iCard_version_EX.
        Flag_Version_APPL = (Me.iCard_version_EX >= 1220)
        ChkWiMmodeStartByReset.Visible = False

    End Sub


    ''' <summary>
    ''' Catch-weigher layout using fixed pixel positions. GrThreshold sits 30 pixels below the optic
    ''' sensor group: 20 + 90 + 30 gives Top 140.
    ''' </summary>
    Private Sub Set_Gr_CATCH_W_WAM_Param()

        GrPackageDitection.Top = 30
        GrPackageDitection.Height = cSR200
        GrOpticSensor.Top = 20
        GrOpticSensor.Height = 90
        GrThreshold.Top = GrOpticSensor.Top + GrOpticSensor.Height + 30
        GrOpticSensor.Left = GrThreshold.Left
        FraFillingDefinition.Visible = False
        GrCW_WAM.Width = GrParameters.Width
        LbLRangeSize.Visible = False
        txtRangeSize.Visible = False
        GrParameters.Top = GrCurWeight.Top
        GrCW_WAM.Top = 0
        GrCW_WAM.Left = 0
        ' Spans GrParameters from GrCurWeight's top to GrAutoZero's bottom, and GrCW_WAM gets the
        ' same height.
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

        ChkOpticSensorInUse.Left = 20
        ChkOpticSensorInUse.Top = 28
        LbLOpticSensorTimeout.Location = New Point(20, 63)
        LbLOpticSensorTimeout.Size = New Size(56, 16)

        LbLUnitOpticSensorTimeout.Location = New Point(145, 63)
        LbLUnitOpticSensorTimeout.Size = New Size(25, 16)
        ChkOpticSensorInUse.Location = New Point(20, 28)
        ChkOpticSensorInUse.Size = New Size(149, 18)
        txtOpticSensorTimeout.Location = New Point(80, 59)
        txtOpticSensorTimeout.Name = "txtOpticSensorTimeout"
        txtOpticSensorTimeout.Size = New Size(59, 22)

        ' Form width is the group's left plus 110% of its width: Left 10 and Width 400 give 450.
        Me.Width = GrParameters.Left + 1.1 * GrParameters.Width
    End Sub
    'Set Form Sort-Weigher
    Private Sub Set_Gr_SORT_W_WAM_Param2()

        ' Sort-weigher layout; it first calls DeleteFile on RunSortRangesForm.txt.
        DeleteFile("RunSortRangesForm.txt")
        FraFillingDefinition.Visible = False
        GrCW_WAM.Width = GrParameters.Width
        GrParameters.Top = GrCurWeight.Top
        GrCW_WAM.Top = 0
        GrCW_WAM.Left = 0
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

        Me.Width = GrParameters.Left + 1.1 * GrParameters.Width
        GrCW_WAM.Text = "Sort-Weigher Parameters"
        ' Reuses the catch-weigher captions by replacing "Catch" with "Sort" in their existing
        ' text.
        LBLSamplingRate_CW.Text = LBLSamplingRate_CW.Text.Replace("Catch", "Sort")

        GrPackageDitection.Text = "Object Detection"
        GrThreshold.Visible = False
        ChkOpticSensorInUse.Visible = False
        chkCW_modeStartsByReSet.Text = chkCW_modeStartsByReSet.Text.Replace("Catch", "Sort")

        GrOpticSensor.Top = 30
        GrOpticSensor.Text = "Time Limits"

        GrOpticSensor.Height = 100
        ' k is read while the height is 100, before it becomes 140, so k2 is 66.43; New Point
        ' converts it to 66.
        Dim k As Single = GrOpticSensor.Height
        Dim k2 As Single = 0.6642857142857143 * k
        Dim k3 As Single = 0.2571428571428571 * k
        GrOpticSensor.Height = 140
        LbLOpticSensorTimeout.Location = New Point(10, k2)
        LbLOpticSensorTimeout.Size = New Size(96, 16)

        LbLOpticSensorTimeout.Text = "Input Timeout"
        ' The text box sits 4 pixels above its label (about 62 against 66).
        txtOpticSensorTimeout.Location = New Point(110, k2 - 4)
        txtOpticSensorTimeout.Size = New Size(44, 22)

        LbLUnitOpticSensorTimeout.Location = New Point(155, k2)
        LbLUnitOpticSensorTimeout.Size = New Size(25, 16)

        ' Re-parents the minimum-time controls into GrOpticSensor, so the coordinates set below
        ' are relative to that group.
        GrOpticSensor.Controls.Add(LBLMinTimeMS_onScale)
        GrOpticSensor.Controls.Add(txtMinTimeMS_onScale)
        GrOpticSensor.Controls.Add(LBLUnitMinTimeMS_onScale)

        ' 1.5 * 66.43 = 99.64, stored as 100.
        LBLMinTimeMS_onScale.Top = 1.5 * k2
        txtMinTimeMS_onScale.Top = LBLMinTimeMS_onScale.Top
        LBLUnitMinTimeMS_onScale.Top = LBLMinTimeMS_onScale.Top
        txtMinTimeMS_onScale.Width = cSR1500_B

        LBLMinTimeMS_onScale.Left = 10
        ' Chains label, text box and unit left to right, each starting where the previous one
        ' ends.
        txtMinTimeMS_onScale.Left = LBLMinTimeMS_onScale.Left + LBLMinTimeMS_onScale.Width
        LBLUnitMinTimeMS_onScale.Left = txtMinTimeMS_onScale.Left + txtMinTimeMS_onScale.Width

        ' Takes btnSortRange's Top as it is before the button is repositioned at the end of this
        ' method.
        txtRangeSize.Top = btnSortRange.Top
        LbLRangeSize.Top = txtRangeSize.Top + (txtRangeSize.Height - LbLRangeSize.Height)
        LbLRangeSize.BackColor = GrPackageDitection.BackColor

        ChkGroup.Visible = True
        ' Places the group panel directly below GrParameters with widths as fractions of its
        ' width: at 400, machines get width 160 at Left 20 and ports get width 100 at Left 200.
        GrGroup.Left = GrParameters.Left
        GrGroup.Top = GrParameters.Top + GrParameters.Height
        GrGroup.Width = GrParameters.Width
        GrMachines.Width = 0.4 * GrParameters.Width
        GrPorts.Width = 0.25 * GrParameters.Width
        GrMachines.Left = 0.05 * GrParameters.Width
        GrPorts.Left = 0.5 * GrParameters.Width
        ListboxGroup.Left = 0.02 * GrParameters.Width
        ListBoxPorts.Left = 0.02 * GrParameters.Width
        ListboxGroup.Width = 0.35 * GrParameters.Width
        ListBoxPorts.Width = 0.2 * GrParameters.Width
        btnSetGroup.Top = GrPorts.Top + ListBoxPorts.Top
        btnSetGroup.Left = GrPorts.Left + GrPorts.Width + 2
        ' Centres btnSortRange in the space between GrOpticSensor's bottom (30 + 140 = 170) and
        ' GrPackageDitection's bottom. A height of 300 with a 30-pixel button gives k4 = 50 and
        ' Top 220.
        Dim iHeight As Integer = GrOpticSensor.Top + GrOpticSensor.Height
        Dim k4 As Integer = 0.5 * (GrPackageDitection.Height - iHeight - btnSortRange.Height)
        btnSortRange.Top = iHeight + k4
        btnSortRange.Visible = True

    End Sub

End Class
