' Cleans the library name typed by the user, switches the controller connection between suspended
' and resumed, writes weighing, filling and auto-zero parameters to the controller and reads them
' back into the form. Writes go through the If_Param_is_New_Then_Save_to_Board helpers or through
' direct Write_LCIC_WIM commands of the form "W<address>", Chr(13), value, Chr(13). Reads go
' through Read_LCIC_WIM, which fills a text box; the box text is then copied into a matching
' field, and the save routines compare the boxes against those fields. Suspend and resume are
' split: the button click only changes the caption and sets Port_Stop_Flag or Port_Cont_Flag, and
' Do_Suspend_Resune later closes or reopens m_CommPort. Save_all_parameters_Flag2 is shared state:
' while it is set, the writers here that test it send values even when they are unchanged, so each
' full save has to clear it afterwards.
Imports NineRays.VPrompt.Win.Base
Imports NineRays.Win.Base
Imports System.Windows.Forms


Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    Private Sub txtLibName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLibName.TextChanged
        ValidLibName = Is_FileName_Valid(txtLibName.Text)
        If ValidLibName <> txtLibName.Text Then
            Invalid_FileName_Flag = True
        End If
        If Invalid_FileName_Flag Then
            ' Putting the cleaned name back into the box replaces what the user typed, so
            ' forbidden characters never stay visible in the box.
            txtLibName.Text = ValidLibName
            Dim sMessage As String
            sMessage = TooltipsSettings.sFileNameCntContain & vbCrLf & sInvalidChars
            toolTip1.SetToolTip(txtLibName, sMessage)
            LbLWork2.Text = sMessage
            ' The warning label is sized and placed relative to GrLibrary and
            ' FraFillingDefinition, so it appears under the library group whatever the form layout
            ' is.
            LbLWork2.Top = GrLibrary.Top + GrLibrary.Height
            LbLWork2.Left = 0.8 * FraFillingDefinition.Left
            LbLWork2.Height = 0.5 * GrLibrary.Height
            LbLWork2.Width = 1.2 * FraFillingDefinition.Width
            ' Do_Suspend_Resune measures the label's display time from this tick count and hides
            ' the label once it has been visible for more than 6000 ms.
            LbLWork2_is_Visible_Start_time = GetTickCount()
            LbLWork2.BringToFront()
            LbLWork2.Visible = True

            ' Cleared here so that the next valid edit goes to the Else branch and hides the
            ' label.
            Invalid_FileName_Flag = False
        Else
            LbLWork2.Visible = False

            ' A "$" in the name enables the save-to-board button. btnSaveToBord__Click, however,
            ' returns early when the name contains "$" and the filling frame is visible.
            If txtLibName.Text.IndexOf("$") >= 0 Then
                Do_btnSaveToBord_Enabled(True)
            End If
            ' Any text other than the literal "Library Name" enables btnUnReDo.
            If txtLibName.Text <> "Library Name" Then
                btnUnReDo.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the name with every character of the ten-character set below removed, and also
    ''' stores the result in the ValidLibName field. For example, "a/b?c" becomes "ab?c" after the
    ''' "/" pass and "abc" after the "?" pass. An empty name comes back empty.
    ''' </summary>
    Private Function Is_FileName_Valid(ByVal FileName As String) As String
        Dim substr As String
        Dim i As Integer
        Dim prevName As String = FileName
        ValidLibName = FileName
        For i = 0 To 9
            ' The loop bound 9 matches the length of this string: the doubled quote at the end is
            ' a single quote character, so the positions run from 0 to 9.
            substr = "\|/:<>*?,""".Substring(i, 1)
            If prevName.IndexOf(substr) >= 0 Then
                ValidLibName = prevName.Replace(substr, "")
                prevName = ValidLibName
            End If
        Next i
        Return ValidLibName
    End Function

    Private Sub btnSuspendResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuspendResume.Click

        ' Suspending only changes the caption and the flags. The port itself is closed by
        ' Do_Suspend_Resune when it sees Port_Stop_Flag.
        If btnSuspendResume.Text = csSuspend Then
            btnSuspendResume.Text = csResume
            Dim ToollTipText As String = csClickResume2reconnectThisAppL1 & Chr(13) & csClickResume2reconnectThisAppL2 ' "Click to reconnect this application to the Controller"
            toolTip1.SetToolTip(sender, ToollTipText)
            ' Cleared on suspend; on resume the Else branch copies PrevLbLNext_Text back into
            ' LbLWork2.
            PrevLbLNext_Text = ""

            Port_Stop_Flag = True
            Port_Cont_Flag = False

        Else
            ' The button text is hidden until the reconnect succeeds, when Do_Suspend_Resune sets
            ' the color back to black.
            ' Without the correct password the label stays Resume and the port is not
            ' reopened.
            If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then
                btnSuspendResume.ForeColor = btnSuspendResume.BackColor
                btnSuspendResume.Text = csSuspend
                Port_Stop_Flag = False
                Port_Cont_Flag = True
            End If

            LbLWork2.Text = PrevLbLNext_Text
        End If
        ' Runs for both branches, so the button is always left enabled and the password timeout is
        ' refreshed on each click.
        btnSuspendResume.Enabled = True
        ParamLockPW.Update_PW_Timeout()
    End Sub
    ''' <summary>
    ''' Writes a fixed set of common parameters and reads each group back after writing it.
    ''' Save_all_parameters_Flag2 is set for the duration so that the writers that test it send
    ''' their values even when nothing has changed.
    ''' </summary>
    Private Sub SaveToBoard_Common_param_default()
        Dim sAnswer As String

        Save_all_parameters_Flag2 = True
        If_Param_is_New_Then_Save_to_Board(txtRS485address, 0, cW_RS485_address)

        If_Param_is_New_Then_Save_to_Board(txtRecoveryTimeout, 0, cW_RecoveryTimeout)
        ' The recovery timeout is read back right after it is written.
        ReadSPIRecovery_Timeout()

        ChkGetResultsimmediately.BackColor = Color.Green ' always
        ' Sends "W940", Chr(13), "4", Chr(13); 4.ToString("0") gives "4". The green background
        ' marks the checkbox as sent, and the Sleep pauses cSR200 before the next command.
        Write_LCIC_WIM(("W" & 940 & Chr(13) & 4.ToString("0") & Chr(13)), LBLWork, "0", sAnswer)
        System.Threading.Thread.Sleep(cSR200)

        ' The box is overwritten before the save call, so the value sent for this register comes
        ' from this assignment and not from what the user entered.
        txtFilter1.Text = 256 ' from 31.05.13
        If_Param_is_New_Then_Save_to_Board(txtFilter1, 255, getWAddr(23))
        If_Param_is_New_Then_Save_to_Board(txtAverZeroTime_ms, 500, "W303" & Chr(13))
        If_Param_is_New_Then_Save_to_Board(txtInput3_ZT_sec, 5, "W323" & Chr(13))
        If_Param_is_New_Then_Save_to_Board(txtResetInp4Time, 5, "W304" & Chr(13))
        ' False converts to 0 for the Integer parameter, so the branch for 1 inside
        ' SaveToBoard_AutoZero_Parameters is skipped and the current stored values are used for
        ' comparison.
        SaveToBoard_AutoZero_Parameters(False)

        ChkmodeStartsByReSet.BackColor = Color.Green
        ' Sends "W974", Chr(13), "1", Chr(13) unconditionally, and the matching checkbox is marked
        ' green.
        Write_LCIC_WIM("W974" & Chr(13) & "1" & Chr(13), LBLWork, "0", sAnswer)
        System.Threading.Thread.Sleep(cSR200)
        SaveToBoard_FILL_Parameters(False)
        Read_FILL_Parameters()

        Read_RS_485_address()

        ' NEW Read_Wim_Parameters 13.0
        Read_Wim_Parameters()

        Try
            ' The setpoint form is created and shown only when its menu item is still enabled, and
            ' the menu is disabled so it cannot be opened a second time.
            If MenuSetpoints.Enabled Then
                MenuSetpoints.Enabled = False
                SetpointForm = New frmSetPoints
                SetpointForm.Show()
            End If
            ' Any exception from the setpoint save or the form close is discarded by the empty
            ' Catch, so Save_all_parameters_Flag2 is still cleared below.
            SaveToBoard_Setpoint_parameters()
            SetpointForm.Close()
            ReadFromBoard_SetPoints_Flag = False
        Catch ex As Exception

        End Try
        Save_all_parameters_Flag2 = False
    End Sub
    ''' <summary>
    ''' Reads two auto-zero limit settings and the min/max limitation type, and copies each one into
    ''' a field that holds the board's value. Any exception is written to the debug output, and the
    ''' reads after the failing one are skipped.
    ''' </summary>
    Public Sub Read_More_Params()

        Try
            Read_LCIC_WIM_TXTBOX(cA_AllowChangeAZ_Limits, txtAllowChangeAZ_Limits, i_AllowChangeAZ_LimitsBRD, cD_AllowChangeAZ_Limits, "0")
            ' The box text is converted implicitly; text that is not numeric throws and goes to
            ' the Catch.
            i_AllowChangeAZ_LimitsBRD = txtAllowChangeAZ_Limits.Text
            ' Normalises the value to one of two: any value other than 85 is stored as 170, so a
            ' board value of 0 becomes 170.
            If i_AllowChangeAZ_LimitsBRD <> 85 Then
                i_AllowChangeAZ_LimitsBRD = 170
            End If

            Read_LCIC_WIM_TXTBOX(cA_AllowByMZ_ChangeAZLimits, txtAllowByMZ_ChangeAZLimits, i_AllowByMZ_ChangeAZLimitsBRD, "0", "0")
            i_AllowByMZ_ChangeAZLimitsBRD = txtAllowByMZ_ChangeAZLimits.Text
            ' Normalises to 0 or 1: every value except 1 is stored as 0.
            If i_AllowByMZ_ChangeAZLimitsBRD <> 1 Then
                i_AllowByMZ_ChangeAZLimitsBRD = 0
            End If
            txtAllowByMZ_ChangeAZLimits.BackColor = Color.White

            ReadBoardMinMaxLimitType()
            ' The three radio buttons take the group's background colour again after the read.
            RB_Fixed.BackColor = GrMinMaxLimitationType.BackColor
            RB_Floating.BackColor = GrMinMaxLimitationType.BackColor
            RB_SemiFloating.BackColor = GrMinMaxLimitationType.BackColor

            MinMaxLimitationTypeBRD = txtMinMaxLimitationType.Text

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Runs only while GrWim_Parameters_Flag is set. Each register is read into its text box, and
    ''' the box text is then copied into the field that SavetoBoard_New_wim_param uses as the stored
    ''' value for its comparisons.
    ''' </summary>
    Private Sub Read_New_Wim_Parameters()
        Dim sReadTo As String
        Dim address As String                   ' 13.0
        Dim default_str As String = "0"         ' 13.0a
        If GrWim_Parameters_Flag Then
            Dim sAddress As String
            Dim fTime_Limit_ms As Single
            Dim sTmp As String

            sAddress = getRAddr(42)
            Read_LCIC_WIM(sAddress, txtThreshold, sCurResolutionFormat, sReadTo, "-1")
            f_Threshold = txtThreshold.Text

            sAddress = getRAddr(44)
            Read_LCIC_WIM(sAddress, txtScaleWidth, "0.000", sReadTo, "0.85")
            f_ScaleWidth = txtScaleWidth.Text

            address = "R365" & Chr(13)
            Read_LCIC_WIM(address, txtWork, "0", sReadTo, "1")
            iSpeedUnitIndex = txtWork.Text

            address = "R945" & Chr(13)
            Read_LCIC_WIM(address, txtMaxSpeed, "0.00", sReadTo, "45")
            f_MaxSpeed = txtMaxSpeed.Text

            ' The address from getRAddr(211) is replaced on the next line, so the literal "R1211"
            ' is what gets read.
            address = getRAddr(211)
            address = "R1211" & Chr(13)
            Read_LCIC_WIM(address, txtExpectedSpeed, "0.00", sReadTo, cD_ExpectedSpeed)
            fExpectedSpeed = txtExpectedSpeed.Text

            Read_LCIC_WIM(getRAddr(316), txtSpeedCorrectionFactor, "0.00", sReadTo, "1.00")
            f_SpeedCorrectionFactor = txtSpeedCorrectionFactor.Text

            Read_LCIC_WIM(sR_Start_WgtAuto_Timeout_ms, txtTime_Limit_ms, "0", sReadTo, 10)
            fStart_WgtAuto_Timeout_ms = txtTime_Limit_ms.Text

            ' This conversion is wrapped in Try, so text that cannot be converted leaves
            ' fTime_Limit_ms at 0 without stopping the rest of the reads.
            Try
                fTime_Limit_ms = Convert.ToSingle(txtTime_Limit_ms.Text)
            Catch ex As Exception
            End Try
            default_str = "0"
            ' Rewrites the box with the field formatted as a whole number; for example, 12.6 is
            ' shown as "13".
            txtTime_Limit_ms.Text = fStart_WgtAuto_Timeout_ms.ToString(default_str)

            sTmp = getRAddr(209)
            Read_LCIC_WIM(sTmp, txtStartNoise, "0.0", sReadTo, cD_StartInterval_perc)
            fStartInterval_perc = txtStartNoise.Text

            sTmp = getRAddr(208)
            Read_LCIC_WIM(sTmp, txtMainReadings, "0.0", sReadTo, 40)
            fInterval_perc = txtMainReadings.Text

            sAddress = getRAddr(210)
            Read_LCIC_WIM(sAddress, TxtIntegration, "0", sReadTo, 1)
            iAccumulatedDelta = TxtIntegration.Text

            Read_LCIC_WIM(cR_MinTimeOnScale, txtMinTimeOnScaleMs, "0", sReadTo, 50)
            fMinTimeOnScale = txtMinTimeOnScaleMs.Text

            Read_LCIC_WIM(cR_MaxTimeBTW_LR, txtMaxTimeBTW_LR, "0", sReadTo, 0)
            fMaxTimeBTW_LR = txtMaxTimeBTW_LR.Text

            Read_LCIC_WIM_TXTBOX(cA_Input3xStatus, txtInput3Status, i_Input3Status, "0", "0")
            ' The combo box mirrors the text box, and both get a white background after the read.
            cbxInput3xStatus.Text = txtInput3Status.Text
            txtInput3Status.BackColor = Color.White
            cbxInput3xStatus.BackColor = txtInput3Status.BackColor

            Read_LCIC_WIM_TXTBOX(cA_Input4Status, txtInput4Status, i_Input4Status, "0", "0")
            cbxInput4Status.Text = txtInput4Status.Text
            txtInput4Status.BackColor = Color.White
            cbxInput4Status.BackColor = txtInput4Status.BackColor

            ' Read_More_Params is reused here, so its own exception handling applies to these
            ' reads.
            Read_More_Params()
            Read_LCIC_WIM_TXTBOX(getiAddr2(cA_MaxZeroShift), txtMaxZeroShift, fMaxZeroShift, "0", sCurResolutionFormat)
            UpdateTip_SpecifyMaxZeroShift2()

            ' Called last, after every value has been loaded.
            Switch_T_Mode_Interface()
        End If
    End Sub

    Private Sub txtStartNoise_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStartNoise.TextChanged
        ' Passes lower and upper limits of 1 and 40 to Txt_box_Changed, together with the stored
        ' value fStartInterval_perc.
        Txt_box_Changed(sender, 1, 40, fStartInterval_perc)
    End Sub
    Private Sub txtMainReadings_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMainReadings.TextChanged
        Txt_box_Changed(sender, 1, 50, fInterval_perc)
    End Sub

    Private Sub TxtIntegration_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtIntegration.TextChanged
        ' The actual integration display is refreshed only when Txt_box_Changed returns True.
        If Txt_box_Changed(sender, cMin_AccumulatedDelta, cMax_AccumulatedDelta, iAccumulatedDelta) Then
            ShowActualIntegration()
        End If
    End Sub
    ''' <summary>
    ''' Public and takes no arguments, so the save can be triggered without a click event. It
    ''' validates the input, optionally writes the filling library file, and then checks the port
    ''' and the password before flagging the save to the board.
    ''' </summary>
    Public Sub btnSaveToBord__Click()
        Dim sTmp As String
        Dim ErrResult As Boolean
        ' The text boxes are disabled first; the early exits below leave them disabled.
        Do_txt_enabled(False)
        ErrResult = Validation_Test_Before_save2board()
        If ErrResult = False Then
            Exit Sub

        ElseIf ErrResult = True Then
            ' A save is refused while any field still has a yellow background.
            If Are_data_With_Yellow_BC() Then
                Exit Sub
            End If

            If FraFillingDefinition.Visible = True Then ' From Valid new bue
                ' The flag is reused as a temporary test for "$" in the library name; it is reset
                ' before returning so it cannot leak into a later full save.
                Save_all_parameters_Flag2 = (txtLibName.Text.IndexOf("$") >= 0)
                If Save_all_parameters_Flag2 Then         ' Exit because Save_to_Board when File is coorupted
                    Save_all_parameters_Flag2 = False
                    Save_Board_Flag = False
                    Exit Sub
                End If

                Do
                    ' Is_Lib_File_Free returns one of three kinds of result: an empty string, a
                    ' code starting with "-", or a value that is passed on to
                    ' Save_Filling_2_Library.
                    sTmp = Is_Lib_File_Free()

                    If sTmp <> "" Then
                        If sTmp.Substring(0, 1) = "-" Then ' in case of: sTmp = "-ex1" or "-ex2" or "-ex3"
                            ' "-ex1" asks the user to choose. Yes restarts the loop with Continue
                            ' Do and checks the file again; No falls through to Exit Do, and the
                            ' parameters go to the controller without a file write.
                            If sTmp = "-ex1" Then '"-ex1"
                                Dim msg As String
                                msg = "Probably File:" & ControlChars.NewLine & sFull_Library_File_name

                                msg += ControlChars.NewLine & "is being used by another application."

                                msg += ControlChars.NewLine
                                msg += ControlChars.NewLine & "Options: "
                                msg += ControlChars.NewLine & "      * Close the other application & Click 'YES' to try again."
                                msg += ControlChars.NewLine & "      * Click 'NO' to save in ontroller without saving in file."

                                ParamLockPW.Update_PW_Timeout()
                                Dim rezult As Windows.Forms.DialogResult
                                rezult = MessageBox.Show(msg, cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                ParamLockPW.Update_PW_Timeout()

                                If rezult = Windows.Forms.DialogResult.Yes Then
                                    Continue Do
                                End If
                            ElseIf sTmp = "-ex3" Then '"-ex3" : "Unjustified change of Resolution Format"
                                ' Do nothing
                            Else

                                ' Any other "-" code is shown to the user along with the library
                                ' file name, and the save to the board still continues.
                                ParamLockPW.Update_PW_Timeout()
                                MessageBox.Show("File:" & ControlChars.NewLine & sFull_Library_File_name & ControlChars.NewLine & "could not be checked (" & sTmp & ").", cAttention, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ParamLockPW.Update_PW_Timeout()
                            End If
                        Else
                            Save_Filling_2_Library(sTmp)
                        End If

                    Else
                        ErrResult = ErrResult
                    End If

                    ' Ends the loop after a single pass unless the Yes branch has already jumped
                    ' back with Continue Do.
                    Exit Do
                Loop
            End If
            ' When m_LCICPort is not recognised as an LCIC port, DoStop is called before
            ' Save_Board_Flag is set.
            If Is_LCIC_Port(m_LCICPort) = False Then
                DoStop()
            End If
            Save_Board_Flag = True

            ' Save_Board_Flag stays set only when the correct password has been entered; otherwise
            ' it is cleared and the method exits.
            If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then
                ParamLockPW.FLag_TMP_Save_Board = True
            Else
                Save_Board_Flag = False
                Exit Sub
            End If
            lblErrMessage.Height = 19

            ' While the connection is suspended, the button is made visible and enabled so that
            ' the user can follow the prompt to resume.
            If btnSuspendResume.Text = csResume Then
                Dim msg As String = "Click the '" & csResume & "' button to save the new parameters into the controller"

                If btnSuspendResume.Visible = False Then
                    btnSuspendResume.Visible = True
                End If
                lblErrMessage.Text = msg
                lblErrMessage.Visible = True
                btnSuspendResume.Enabled = True
            End If
        End If
    End Sub
    Private Sub btnSaveToBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToBoard.Click
        btnSaveToBord__Click()
    End Sub
    ''' <summary>
    ''' Writes each WIM parameter through the save helpers, passing the text box, the stored field
    ''' and the write address. It marks several addresses in bReadAfterSave_Flag and finishes by
    ''' reloading everything, so that the stored fields match the board for the next comparison.
    ''' </summary>
    Private Sub SavetoBoard_New_wim_param()
        Dim sTmpAddress As String
        Dim sAddress As String
        Dim address As String
        With Me
            If_fParam_is_New_Then_Save_to_Board(.txtTime_Limit_ms, .fStart_WgtAuto_Timeout_ms, .csW_Start_WgtAuto_Timeout_ms)

            sTmpAddress = getWAddr(209)
            If_fParam_is_New_Then_Save_to_Board(.txtStartNoise, .fStartInterval_perc, sTmpAddress)

            address = getWAddr(208)
            If_fParam_is_New_Then_Save_to_Board(.txtMainReadings, .fInterval_perc, address)

            sAddress = getWAddr(210)
            If_Param_is_New_Then_Save_to_Board(.TxtIntegration, .iAccumulatedDelta, sAddress)

            sAddress = getWAddr(211)
            ' The address from getWAddr(211) is replaced on the next line, so the literal "W1211"
            ' is what gets written.
            sAddress = "W1211" & Chr(13)
            If_fParam_is_New_Then_Save_to_Board(.txtExpectedSpeed, .fExpectedSpeed, sAddress)

            If_fParam_is_New_Then_Save_to_Board(.txtMinTimeOnScaleMs, .fMinTimeOnScale, cW_MinTimeOnScale)

            If_fParam_is_New_Then_Save_to_Board(.txtMaxTimeBTW_LR, .fMaxTimeBTW_LR, cW_MaxTimeBTW_LR)

            If_Param_is_New_Then_Save_to_Board(.txtAllowChangeAZ_Limits, .i_AllowChangeAZ_LimitsBRD, cW_AllowChangeAZ_Limits)
            ' Each write of a setting from Read_More_Params, of the input status and of the
            ' maximum zero shift is followed by setting its entry in bReadAfterSave_Flag to 1.
            bReadAfterSave_Flag(cA_AllowChangeAZ_Limits) = 1

            If_Param_is_New_Then_Save_to_Board(.txtAllowByMZ_ChangeAZLimits, .i_AllowByMZ_ChangeAZLimitsBRD, cW_AllowByMZ_ChangeAZLimits)
            bReadAfterSave_Flag(cA_AllowByMZ_ChangeAZLimits) = 1

            If_Param_is_New_Then_Save_to_Board(.txtInput3Status, CInt(.i_Input3Status), cW_Input3Status)
            ' The combo box copies the colour that the helper has just given the text box.
            cbxInput3xStatus.BackColor = .txtInput3Status.BackColor
            bReadAfterSave_Flag(cA_Input3xStatus) = 1

            If_Param_is_New_Then_Save_to_Board(.txtInput4Status, CInt(.i_Input4Status), cW_Input4Status)
            cbxInput4Status.BackColor = .txtInput4Status.BackColor
            bReadAfterSave_Flag(cA_Input4Status) = 1
            'End of read_moe_prams

            If_Param_is_New_Then_Save_to_Board(.txtMaxZeroShift, .fMaxZeroShift, getWAddr(cA_MaxZeroShift))
            bReadAfterSave_Flag(cA_MaxZeroShift) = 1

            ' Does nothing unless GrWim_Parameters_Flag is set, in which case the boxes and the
            ' stored fields are refreshed from the board.
            Read_New_Wim_Parameters()

        End With
    End Sub
    Private Sub SaveToBoard_Filling_Fast_Slow()
        Dim slow_fast As String
        Dim Save_fast_slow As Integer

        ' Writes when _Option1_2 has a LightGray background or during a full save. Only that
        ' button's colour is tested, but both buttons are turned green afterwards.
        If _Option1_2.BackColor.Equals(Color.LightGray) Or Save_all_parameters_Flag2 Then
            If _Option1_2.Checked Then
                Save_fast_slow = 2
            Else
                Save_fast_slow = 1
            End If
            _Option1_1.BackColor = Color.Green ' +3.3.1'
            _Option1_2.BackColor = Color.Green ' +3.3.1'

            ' Sends 2 when _Option1_2 is checked and 1 otherwise; for example, "W1082", Chr(13),
            ' "1", Chr(13).
            Write_LCIC_WIM("W1082" & Chr(13) & Save_fast_slow.ToString("0") & Chr(13), LBLWork, "0", slow_fast)

            System.Threading.Thread.Sleep(cSR200)
        End If

    End Sub
    Private Sub SaveToBoard_Filling_by_Pararm()
        Dim Save_Filling As Integer
        Dim sAnswer As String

        ' Same pattern as the fast/slow setting, but based on _OptFillingBy_2 and written to
        ' W1081.
        If _OptFillingBy_2.BackColor.Equals(Color.LightGray) Or Save_all_parameters_Flag2 Then
            If _OptFillingBy_2.Checked Then
                Save_Filling = 2
            Else
                Save_Filling = 1
            End If
            _OptFillingBy_1.BackColor = Color.Green ' +3.3.1'
            _OptFillingBy_2.BackColor = Color.Green ' +3.3.1'

            Write_LCIC_WIM("W1081" & Chr(13) & Save_Filling.ToString("0") & Chr(13), LBLWork, "0", sAnswer)

            System.Threading.Thread.Sleep(cSR200)
        End If

    End Sub
    ''' <summary>
    ''' Keeps the form in step with the connection state: it compares the caption with the one seen
    ''' on the previous call, makes the warning label blink and then hides it, and closes or reopens
    ''' m_CommPort according to the flags. Returns True while the caption is Resume or after a
    ''' failed reconnect, and False otherwise.
    ''' </summary>
    Private Function Do_Suspend_Resune() As Boolean
        Dim LbLWork2_is_Visible_Time As Integer
        Prev_Name_Suspend_Resune = Curr_Name_Suspend_Resune
        Curr_Name_Suspend_Resune = btnSuspendResume.Text
        ' The first call only records the caption. After that, text boxes and the context menu are
        ' switched only when the caption has changed, and they are enabled only when it reads
        ' Suspend.
        If Prev_Name_Suspend_Resune <> "" Then
            If Curr_Name_Suspend_Resune <> Prev_Name_Suspend_Resune Then
                Dim isEnabled As Boolean = Curr_Name_Suspend_Resune = csSuspend
                Do_txt_enabled(isEnabled)
                DisableContextMenu(isEnabled)
            End If
        End If
        If LbLWork2.Visible Then
            LbLWork2_is_Visible_Time = GetTickCount() - LbLWork2_is_Visible_Start_time
            ' The label is hidden after 6000 ms. Until then, its border is turned off every
            ' cSR2000 ms and back on 1000 ms later, which makes it blink.
            If LbLWork2_is_Visible_Time > 6000 Then
                LbLWork2.Visible = False
            Else
                If GetTickCount() - LbLWork2_is_Visible_Start_time2 > cSR2000 Then
                    LbLWork2.BorderStyle = BorderStyle.None
                    LbLWork2_is_Visible_Start_time1 = GetTickCount()
                    LbLWork2_is_Visible_Start_time2 = LbLWork2_is_Visible_Start_time1
                ElseIf GetTickCount() - LbLWork2_is_Visible_Start_time1 > 1000 Then
                    LbLWork2.BorderStyle = BorderStyle.FixedSingle
                    LbLWork2_is_Visible_Start_time1 = GetTickCount()
                End If
            End If
            LbLWork2.Refresh()
        End If

        If btnSuspendResume.Text = csResume Then
            ' The port is closed only once per suspend, because the flag is cleared straight after
            ' the close.
            If Port_Stop_Flag Then
                m_CommPort.Close()
                Port_Stop_Flag = False
            End If
            Do_Suspend_Resune = True

        Else
            If Port_Cont_Flag Then
                Try
                    ' The port is closed and then reopened with the current baud rate, 8 data
                    ' bits, no parity and one stop bit. The flag is cleared before Open, so a
                    ' successful reconnect is not repeated.
                    m_CommPort.Close()

                    Port_Cont_Flag = False
                    m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                    Board_isBuzy_by_another_Application = False
                    toolTip1.SetToolTip(btnSuspendResume, csClickSuspend2runOtherAppl)
                    btnSuspendResume.ForeColor = Color.Black

                Catch ex As Exception
                    ' On failure, the caption goes back to Resume and the label reports that
                    ' another application is using the board. The label is placed under the
                    ' communication group, and its timer is restarted so the 6000 ms hide applies.
                    btnSuspendResume.Text = csResume
                    Port_Cont_Flag = True
                    Port_Stop_Flag = False
                    LbLWork2.Text = csBoardIsBuzyByAnotherApplication
                    Board_isBuzy_by_another_Application = True
                    LbLWork2.Visible = True
                    LbLWork2.Left = GrCommunication.Left
                    LbLWork2.Top = GrCommunication.Top + GrCommunication.Height
                    LbLWork2.Width = 2 * GrCommunication.Width
                    LbLWork2_is_Visible_Start_time = GetTickCount()

                    Dim ToollTipText As String = csClickResume2reconnectThisAppL1 & Chr(13) & csClickResume2reconnectThisAppL2 ' "Click to reconnect this application to the Controller"
                    toolTip1.SetToolTip(btnSuspendResume, ToollTipText)
                    btnSuspendResume.ForeColor = Color.Black

                    Do_Suspend_Resune = True
                    Exit Function
                End Try
            End If
            Do_Suspend_Resune = False
        End If

    End Function
    ''' <summary>
    ''' When All_or_new is 1, the stored auto-zero values are replaced by -1 and zeros during the
    ''' writes and restored afterwards. For example, a stored activation of 1 becomes -1, so a
    ''' checked box (value 1) differs and the activation is written.
    ''' </summary>
    Private Sub SaveToBoard_AutoZero_Parameters(ByVal All_or_new As Integer)
        Dim Prev_txt_AutoZeroAct, i_StartAutoZero, i_AutoZeroAct As Integer
        Dim txt_AutoZeroMax, txt_AutoZeroMin, txt_AutoZero_TimeLimit As Single
        Dim sAnswer As String

        If All_or_new = 1 Then
            Prev_txt_AutoZeroAct = txt_AutoZeroAct
            txt_AutoZeroMax = f_AutoZeroMax
            txt_AutoZeroMin = f_AutoZeroMin
            txt_AutoZero_TimeLimit = f_AutoZero_TimeLimit

            txt_AutoZeroAct = -1
            f_AutoZeroMax = 0
            f_AutoZeroMin = 0
            f_AutoZero_TimeLimit = 0
        End If

        i_StartAutoZero = txt_AutoZeroAct

        If chkAutoZeroAct.CheckState = CheckState.Checked Then
            ' CheckState.Checked is 1 and Unchecked is 0; an Indeterminate checkbox is sent as 0.
            i_AutoZeroAct = CheckState.Checked
        Else
            i_AutoZeroAct = CheckState.Unchecked
        End If

        ' The activation is written only when it differs from the stored value or during a full
        ' save; the command is the getWAddr(47) prefix followed by "0" or "1".
        If (i_AutoZeroAct <> i_StartAutoZero) Or Save_all_parameters_Flag2 Then
            chkAutoZeroAct.BackColor = Color.Green
            Write_LCIC_WIM((getWAddr(47) & i_AutoZeroAct.ToString("0") & Chr(13)), LBLWork, "0", sAnswer)
            System.Threading.Thread.Sleep(cSR200)
        End If

        If_fParam_is_New_Then_Save_to_Board(txtZeroMax, f_AutoZeroMax, getWAddr(49))
        If_fParam_is_New_Then_Save_to_Board(txtZeroMin, f_AutoZeroMin, getWAddr(48))
        If_fParam_is_New_Then_Save_to_Board(txtAutoZero_TimeLimit, f_AutoZero_TimeLimit, getWAddr(50))

        If All_or_new = 1 Then
            txt_AutoZeroAct = Prev_txt_AutoZeroAct
            f_AutoZeroMax = txt_AutoZeroMax
            f_AutoZeroMin = txt_AutoZeroMin
            f_AutoZero_TimeLimit = txt_AutoZero_TimeLimit
        End If

        Read_Auto_Zero_Parameters() ' For new value of Title.text
    End Sub

End Class
