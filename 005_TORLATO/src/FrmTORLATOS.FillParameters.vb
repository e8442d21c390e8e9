' Loads the form's filling parameters from the board, writes changed filling and CATCH_W
' parameters back, and tracks which check boxes and options differ from the board. Every board
' exchange is a command string ending in vbCr, sent through Read_ELRELIO_WIM or Write_ELRELIO_WIM,
' and each write is followed by a cSR200 pause. Read_FILL_Parameters fills the controls and stores
' what it read in f_, i_ and txt_ fields. The save routines compare the controls against those
' stored values, write only what differs, and then call the matching read routine to refresh them.
' The click and CheckedChanged handlers compare the current control state with the same stored
' values to colour the changed controls and update Data1_are_changed_Flag.
Imports System.Math
Imports System.Threading
Imports Microsoft.Win32
Imports MELTEMEX.SDMan.DiagMsgBoxManager
Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each Read_ELRELIO_WIM call passes an R command, the control that receives the text, a Format
    ''' pattern and a fifth string that differs from field to field. After all reads, the text boxes
    ''' are converted into the f_ snapshot fields that SaveToBoard_FILL_Parameters compares against,
    ''' so this method must run before any save.
    ''' </summary>
    Private Sub Read_FILL_Parameters()
        'Read filling parameters
        Dim Receive_Buffer1 As String
        Dim Receive_Buffer2 As String

        ' Only the exact text "1" selects the first filling option; any other text, including an
        ' empty one, selects the second.
        Read_ELRELIO_WIM("R1081" & vbCr, LBLWork, "0", Receive_Buffer2, "1")
        If (LBLWork.Text = "1") Then
            _OptFillingBy_1.Checked = True
            i_FiLL_by_Start = 1
        Else
            _OptFillingBy_2.Checked = True
            i_FiLL_by_Start = 2
        End If

        ' A red LBLWork after the read leads to writing the option just checked to the board and
        ' setting DefaultParamFlag.
        If LBLWork.ForeColor.Equals(Color.Red) Then
            DefaultParamFlag = True
            ' The value written is the one just chosen from the text, so the board ends up holding
            ' 1 or 2.
            Write_ELRELIO_WIM("W1081" & vbCr & Format(i_FiLL_by_Start, "0") & vbCr, LBLWork, "0", Receive_Buffer1)
            Thread.Sleep(cSR200)
        End If
        Do_BackColor_ToolTip(_OptFillingBy_1)
        Do_BackColor_ToolTip(_OptFillingBy_2)
        Do_FillingBy()

        ' The setpoints are formatted as whole numbers when filling mode 2 is active and with the
        ' current resolution format otherwise.
        Dim AdditionalConversion$
        If i_FiLL_by_Start = 2 Then
            AdditionalConversion = "0"
        Else
            AdditionalConversion = gsCurResolutionFormat
        End If

        Read_ELRELIO_WIM("R1088" & vbCr, txtBufferSize, "0", Receive_Buffer2, cD_SORT_RANGE_SIZE)

        Read_ELRELIO_WIM("R1101" & vbCr, txtSetpoint1, AdditionalConversion, Receive_Buffer2, "1000")
        Read_ELRELIO_WIM("R1102" & vbCr, txtSetpoint2, AdditionalConversion, Receive_Buffer2, "2000")
        Read_ELRELIO_WIM("R1103" & vbCr, txtSetpoint3, AdditionalConversion, Receive_Buffer2, "3000")

        ' The index arrives in txtWork and is copied to the combo box; CSng throws
        ' InvalidCastException if the text is not numeric, so the text must hold a number here.
        Read_ELRELIO_WIM("R1096" & vbCr, txtWork, "0", Receive_Buffer2, "1")
        cbxSetPointIndex.Text = txtWork.Text
        i_Setpoint_Index = CSng(cbxSetPointIndex.Text)
        itxtSetPointIndex = CInt(i_Setpoint_Index)
        cbxSetPointIndex.BackColor = Color.White
        txtSetPointIndex.BackColor = Color.White

        Read_ELRELIO_WIM("R1098" & vbCr, txtWeightInterval, "0.00", Receive_Buffer2, "1")

        Read_ELRELIO_WIM("R1085" & vbCr, txtTareLoLimit, gsCurResolutionFormat, Receive_Buffer2, "15")
        Read_ELRELIO_WIM("R1086" & vbCr, txtTareHiLimit, gsCurResolutionFormat, Receive_Buffer2, cD_CFT_Speed_CorFacTab)

        Read_ELRELIO_WIM("R1099" & vbCr, txtDeltaTime_ms, "0", Receive_Buffer2, "500")
        Read_ELRELIO_WIM("R1100" & vbCr, txtStabilizationTimeout, "0", Receive_Buffer2, "1500")

        Read_ELRELIO_WIM("R1094" & vbCr, txtStartFromNumber, "0", Receive_Buffer2, "3")


        Read_ELRELIO_WIM("R1097" & vbCr, txtHiLimit, "0.00", Receive_Buffer2, cD_SORT_RANGE_SIZE)
        Read_ELRELIO_WIM("R1091" & vbCr, txtSlowSpeedAmount, "0.00", Receive_Buffer2, cD_SORT_RANGE_SIZE)

        Read_ELRELIO_WIM("R1087" & vbCr, txtFill_Timeout_sec, "0.000", Receive_Buffer2, cD_SORT_RANGE_SIZE)
        ' The board holds the timeout in seconds and the ms box shows it times 1000, e.g. "1.500"
        ' becomes "1500".
        txtFill_Timeout.Text = CStr(1000 * CDbl(txtFill_Timeout_sec.Text))
        txtFill_Timeout.BackColor = Color.White

        ' Three-way rule used for each flag below: "1" checks the box, "0" clears it, and any
        ' other value clears it, writes 0 back to the board and sets DefaultParamFlag.
        Read_ELRELIO_WIM("R1084" & vbCr, LBLWork, "0", Receive_Buffer2, "1")
        i_AutoTareAct_Fill = CInt(LBLWork.Text)
        txt_AutoTareAct_Fill = i_AutoTareAct_Fill
        If (LBLWork.Text = "1") Then
            ChkAutoTare.CheckState = CheckState.Checked
            txt_AutoTareAct_Fill = 1
        Else
            ChkAutoTare.CheckState = CheckState.Unchecked
            txt_AutoTareAct_Fill = 0
            If LBLWork.Text <> "0" Then
                DefaultParamFlag = True
                Write_ELRELIO_WIM("W1084" & vbCr & "0" & vbCr, LBLWork, "0", Receive_Buffer1)
                Thread.Sleep(cSR200)
            End If
        End If
        Do_BackColor_ToolTip(ChkAutoTare)
        Read_ELRELIO_WIM("R1095" & vbCr, LBLWork, "0", Receive_Buffer2, "2")
        i_LazyAct_Fill = CInt(LBLWork.Text)
        txt_LazyTareAct_Fill = i_LazyAct_Fill
        ' The flag is cleared at this point, so after this line it is set again only by the lazy
        ' filling, split batch, auto correction or option reads that follow.
        DefaultParamFlag = False
        If LBLWork.Text = "1" Then
            ChkLazyFillingActive.CheckState = CheckState.Checked
            txt_LazyTareAct_Fill = 1
        Else
            ChkLazyFillingActive.CheckState = CheckState.Unchecked
            txt_LazyTareAct_Fill = 0
            If LBLWork.Text <> "0" Then
                DefaultParamFlag = True
                Write_ELRELIO_WIM("W1095" & vbCr & "0" & vbCr, LBLWork, "0", Receive_Buffer1)
                Thread.Sleep(cSR200)
            End If
        End If
        Do_BackColor_ToolTip(ChkLazyFillingActive)
        Read_ELRELIO_WIM("R1117" & vbCr, LBLWork, "0", Receive_Buffer2, "1")
        i_Splitted1stBatch = CInt(LBLWork.Text)
        txt_Splitted1stBatch = i_Splitted1stBatch
        If LBLWork.Text = "1" Then
            chkSplitted_1st_Batch.CheckState = CheckState.Checked
            txt_Splitted1stBatch = 1
        Else
            chkSplitted_1st_Batch.CheckState = CheckState.Unchecked
            txt_Splitted1stBatch = 0
            If LBLWork.Text <> "0" Then
                DefaultParamFlag = True
                Write_ELRELIO_WIM("W1117" & vbCr & "0" & vbCr, LBLWork, "0", Receive_Buffer1)
                Thread.Sleep(cSR200)
            End If
        End If
        Do_BackColor_ToolTip(chkSplitted_1st_Batch)
        Read_ELRELIO_WIM("R1083" & vbCr, LBLWork, "0", Receive_Buffer2, "1")
        i_AutoCorrection = CInt(LBLWork.Text)
        txt_AutoCorrection = i_AutoCorrection
        If LBLWork.Text = "1" Then
            ChkAutoCorrection.CheckState = CheckState.Checked
            txt_AutoCorrection = 1
        Else
            ChkAutoCorrection.CheckState = CheckState.Unchecked
            txt_AutoCorrection = 0
            If LBLWork.Text <> "0" Then
                DefaultParamFlag = True
                Write_ELRELIO_WIM("W1083" & vbCr & "0" & vbCr, LBLWork, "0", Receive_Buffer1)
                Thread.Sleep(cSR200)
            End If
        End If
        Do_BackColor_ToolTip(ChkAutoCorrection)
        ' Unlike the 0/1 flags, the second option is stored as 2, so any text other than "1" or
        ' "2" is rewritten to "2".
        Read_ELRELIO_WIM("R1082" & vbCr, LBLWork, "0", Receive_Buffer2, "1")
        If LBLWork.Text = "1" Then
            _Option1_1.Checked = True
            i_Option1_Start = 1
        Else
            _Option1_2.Checked = True
            i_Option1_Start = 2
            If LBLWork.Text <> "2" Then
                DefaultParamFlag = True
                Write_ELRELIO_WIM("W1082" & vbCr & "2" & vbCr, LBLWork, "0", Receive_Buffer1)
                Thread.Sleep(cSR200)
            End If
        End If
        Do_BackColor_ToolTip(_Option1_1)
        Do_BackColor_ToolTip(_Option1_2)

        ' True is passed when the first option is selected, which matches the i_Option1 = 1 test
        ' in the CheckedChanged handler.
        Do_BackColor4Options(i_Option1_Start = 1)

        ' These snapshots hold the values exactly as read; the save routine writes a field only
        ' when its text box differs from its snapshot.
        i_Setpoint_Index = CSng(cbxSetPointIndex.Text)
        f_BufferSize = CSng(txtBufferSize.Text)
        f_Setpoint1 = CSng(txtSetpoint1.Text)
        f_Setpoint2 = CSng(txtSetpoint2.Text)
        f_Setpoint3 = CSng(txtSetpoint3.Text)
        f_WeightInterval = CSng(txtWeightInterval.Text)
        f_TareLoLimit = CSng(txtTareLoLimit.Text)
        f_TareHiLimit = CSng(txtTareHiLimit.Text)
        f_DeltaTime = CSng(txtDeltaTime_ms.Text)
        ' The delta time in ms is copied as an integer stabilization limit, e.g. 500.0 becomes
        ' 500.
        StabilizationCriteriumTimeLimit = CInt(f_DeltaTime)

        f_StabilizationTimeout = CSng(txtStabilizationTimeout.Text)
        f_Fill_Timeout = CSng(txtFill_Timeout.Text)
        f_StartFromNumber = CSng(txtStartFromNumber.Text)
        f_Limit_in_procent = CSng(txtHiLimit.Text)
        ' Only the text box is clamped; f_Limit_in_procent keeps the out-of-range value read, so
        ' the clamped text differs from the snapshot for the next save comparison.
        If f_Limit_in_procent > f_Limit_in_procent_Max Then txtHiLimit.Text = CStr(f_Limit_in_procent_Max)
        If f_Limit_in_procent < f_Limit_in_procent_Min Then txtHiLimit.Text = CStr(f_Limit_in_procent_Min)
        txtHiLimit.BackColor = Color.White

        f_SlowSpeedAmount = CSng(txtSlowSpeedAmount.Text)
        ' After loading, the save button starts disabled and editing is enabled until a change is
        ' detected.
        Do_btnSaveToBord_Enabled(False)
        Do_txt_enabled(True)
        Setpoint_toolTip_Flag = True
        Do_Setpoint_toolTip()
        sLibName = "Library Name"
        UnDo()
    End Sub

    ''' <summary>
    ''' Writes each numeric CATCH_W field only when its text box differs from its snapshot, then
    ''' handles the optic sensor box as 0 or 1 against the value last read. It finishes with
    ''' Read_CATCH_W_Parameters so the snapshots match the board again.
    ''' </summary>
    Public Sub SaveToBoard_CATCH_W_Parameters()
        If_fParam_is_New_Then_Save_to_Board(txtThreshold_In_CW, f_CATCH_W_Threshold_In, cW_CATCH_W_Threshold_In)
        If_fParam_is_New_Then_Save_to_Board(txtOpticSensorTimeout, f_CATCH_W_OpticSensorTimeout, cW_CATCH_W_OpticSensorTimeout)
        If_fParam_is_New_Then_Save_to_Board(txtMinTimeMS_onScale, f_CATCH_W_MinTimeMS_onScale, cW_CATCH_W_MinTimeMS_onScale)
        If_fParam_is_New_Then_Save_to_Board(txtSamplingRate_CW, f_CATCH_W_SamplingRate, cW_CATCH_W_SamplingRate)
        Dim Receive_Buffer_tmp As String
        Dim tmp As Integer
        If ChkOpticSensorInUse.CheckState = CheckState.Checked Then
            tmp = 1
        Else
            tmp = 0
        End If
        ' Green marks a box whose new state is being written.
        If tmp <> iReaD_CATCH_W_OpticSensorInUse Then
            ChkOpticSensorInUse.BackColor = Color.Green
            Write_ELRELIO_WIM(cW_CATCH_W_OpticSensorInUse & Format(tmp, "0") & vbCr, LBLWork, "0", Receive_Buffer_tmp)
            Thread.Sleep(cSR200)
        End If
        Read_CATCH_W_Parameters()
    End Sub
    ''' <summary>
    ''' Writes the filling parameters that differ from the Read_FILL_Parameters snapshots, in the
    ''' order shown, then reloads everything so snapshots and colours reflect the board.
    ''' Save_all_parameters_Flag2 forces every check-box flag to be written whatever its comparison
    ''' result.
    ''' </summary>
    Public Sub SaveToBoard_FILL_Parameters(ByVal General_0__FromLibrary_1 As Integer)
        ''Save filling parameters to board
        'Define local variables
        Dim Receive_Buffer As String
        Dim Current_card_params, boardVal As Integer
        ''Save filling by parameters to board

        SaveToBoard_Filling_by_Pararm()

        If_fParam_is_New_Then_Save_to_Board(txtSetpoint1, f_Setpoint1, "W1101" & vbCr)
        If_fParam_is_New_Then_Save_to_Board(txtSetpoint2, f_Setpoint2, "W1102" & vbCr)
        If_fParam_is_New_Then_Save_to_Board(txtSetpoint3, f_Setpoint3, "W1103" & vbCr)
        ' The combo text goes through txtWork so the integer save helper can compare it with the
        ' stored index; a mismatch is also marked green.
        txtWork.Text = cbxSetPointIndex.Text
        If i_Setpoint_Index <> CInt(txtWork.Text) Then
            cbxSetPointIndex.BackColor = Color.Green
        End If
        If_Param_is_New_Then_Save_to_Board(txtWork, CInt(i_Setpoint_Index), "W1096" & vbCr)

        If_fParam_is_New_Then_Save_to_Board(txtSlowSpeedAmount, f_SlowSpeedAmount, "W1091" & vbCr)
        ' The snapshot is in ms and the board field in seconds, e.g. 1500 becomes 1.5. Only card
        ' versions from 1.045 on have the seconds box refreshed from the ms box before the
        ' comparison.
        If fCard_version < 1.045 Then
            f_Fill_Timeout_sec = CSng(0.001 * f_Fill_Timeout)
        Else
            txtFill_Timeout_sec.Text = CStr(0.001 * CDbl(txtFill_Timeout.Text))
            f_Fill_Timeout_sec = CSng(0.001 * f_Fill_Timeout)
        End If
        If_fParam_is_New_Then_Save_to_Board(txtFill_Timeout_sec, f_Fill_Timeout_sec, "W1087" & vbCr)
        ' A red fore colour turns boardVal into -1, which never equals 0 or 1, so the flag is
        ' always rewritten; otherwise the value last read is compared with the box state.
        If ChkAutoCorrection.ForeColor.Equals(Color.Red) Then
            boardVal = -1
        Else
            boardVal = txt_AutoCorrection
        End If
        If ChkAutoCorrection.CheckState = CheckState.Checked Then
            Current_card_params = 1
        Else
            Current_card_params = 0
        End If
        If (Current_card_params <> boardVal) Or Save_all_parameters_Flag2 Then
            Write_ELRELIO_WIM("W1083" & vbCr & Format(Current_card_params, "0") & vbCr, LBLWork, "0", Receive_Buffer)
            Thread.Sleep(cSR200)
        End If
        If chkSplitted_1st_Batch.ForeColor.Equals(Color.Red) Then
            boardVal = -1
        Else
            boardVal = txt_Splitted1stBatch
        End If
        If chkSplitted_1st_Batch.CheckState = CheckState.Checked Then
            Current_card_params = 1
        Else
            Current_card_params = 0
        End If
        If (Current_card_params <> boardVal) Or Save_all_parameters_Flag2 Then
            ' This box is shown green only during the write and then gets the FraWgt_time colour
            ' back.
            chkSplitted_1st_Batch.BackColor = Color.Green
            Write_ELRELIO_WIM("W1117" & vbCr & Format(Current_card_params, "0") & vbCr, LBLWork, "0", Receive_Buffer)
            Thread.Sleep(cSR200)
            chkSplitted_1st_Batch.BackColor = FraWgt_time.BackColor
        End If

        If_fParam_is_New_Then_Save_to_Board(txtBufferSize, f_BufferSize, "W1088" & vbCr)

        ' Same -1 rule as above for the auto tare flag.
        If ChkAutoTare.ForeColor.Equals(Color.Red) Then
            boardVal = -1
        Else
            boardVal = txt_AutoTareAct_Fill
        End If
        If ChkAutoTare.CheckState = CheckState.Checked Then
            Current_card_params = 1
        Else
            Current_card_params = 0
        End If
        If (Current_card_params <> boardVal) Or Save_all_parameters_Flag2 Then
            ChkAutoTare.BackColor = Color.Green
            Write_ELRELIO_WIM("W1084" & vbCr & Format(Current_card_params, "0") & vbCr, LBLWork, "0", Receive_Buffer)
            Thread.Sleep(cSR200)
        End If
        If_fParam_is_New_Then_Save_to_Board(txtTareHiLimit, f_TareHiLimit, "W1086" & vbCr)
        If_fParam_is_New_Then_Save_to_Board(txtTareLoLimit, f_TareLoLimit, "W1085" & vbCr)

        If_fParam_is_New_Then_Save_to_Board(txtStartFromNumber, f_StartFromNumber, "W1094" & vbCr)
        If_fParam_is_New_Then_Save_to_Board(txtHiLimit, f_Limit_in_procent, "W1097" & vbCr)

        If_fParam_is_New_Then_Save_to_Board(txtWeightInterval, f_WeightInterval, "W1098" & vbCr)


        If_fParam_is_New_Then_Save_to_Board(txtDeltaTime_ms, f_DeltaTime, "W1099" & vbCr)
        If_fParam_is_New_Then_Save_to_Board(txtStabilizationTimeout, f_StabilizationTimeout, "W1100" & vbCr)

        ' Same -1 rule as above for the lazy filling flag.
        If ChkLazyFillingActive.ForeColor.Equals(Color.Red) Then
            boardVal = -1
        Else
            boardVal = txt_LazyTareAct_Fill
        End If
        If ChkLazyFillingActive.CheckState = CheckState.Checked Then
            Current_card_params = 1
        Else
            Current_card_params = 0
        End If
        If (Current_card_params <> boardVal) Or Save_all_parameters_Flag2 Then
            ChkLazyFillingActive.BackColor = Color.Green
            Write_ELRELIO_WIM("W1095" & vbCr & Format(Current_card_params, "0") & vbCr, LBLWork, "0", Receive_Buffer)
            Thread.Sleep(cSR200)
        End If

        ' The fast/slow settings are saved last, and the reload after them resets all snapshots to
        ' the values now on the board.
        SaveToBoard_Filling_Fast_Slow()

        Read_FILL_Parameters()
    End Sub

    ''' <summary>
    ''' Each text handler passes the edited box, its allowed minimum and maximum and its snapshot to
    ''' Txt_box_Changed.
    ''' </summary>
    Private Sub txtBufferSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBufferSize.TextChanged
        Txt_box_Changed(sender, f_BufferSize_Min, f_BufferSize_Max, f_BufferSize)

    End Sub

    Private Sub txtSlowSpeedAmount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSlowSpeedAmount.TextChanged
        Txt_box_Changed(sender, f_SlowSpeedAmount_Min, f_SlowSpeedAmount_Max, f_SlowSpeedAmount)
        ' The setpoint tooltip also depends on this value, so it is rebuilt on each edit.
        Do_Setpoint_toolTip()
    End Sub


    Private Sub txtStartFromNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartFromNumber.TextChanged
        Txt_box_Changed(sender, f_StartFromNumber_Min, f_StartFromNumber_Max, f_StartFromNumber)
    End Sub

    Private Sub txtTareHiLimit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTareHiLimit.TextChanged
        Txt_box_Changed(sender, f_TareHiLimit_Min, f_TareHiLimit_Max, f_TareHiLimit)
    End Sub

    Private Sub txtTareLoLimit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTareLoLimit.TextChanged
        Txt_box_Changed(sender, f_TareLoLimit_Min, f_TareLoLimit_Max, f_TareLoLimit)
    End Sub

    Private Sub txtWeightInterval_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWeightInterval.TextChanged
        Txt_box_Changed(sender, f_WeightInterval_Min, f_WeightInterval_Max, f_WeightInterval)
        ' The setpoint tooltip is rebuilt here as well.
        Do_Setpoint_toolTip()

    End Sub

    ''' <summary>
    ''' Returns at once while Activated_form_Flag is False. Checking the box enables the time limit
    ''' box; light gray marks a state that differs from txt_AutoZeroAct.
    ''' </summary>
    Private Sub ChkAutoZeroAct__Click()
        If Not Activated_form_Flag Then Exit Sub

        If chkAutoZeroAct.CheckState = CheckState.Checked Then
            txtAutoZero_TimeLimit.Enabled = True
            i_AutoZeroAct = 1
        Else
            txtAutoZero_TimeLimit.Enabled = False
            i_AutoZeroAct = 0
        End If
        ' Data1_are_changed_Flag is a single flag shared by several check boxes, so the box
        ' clicked last sets its value before Are_data_changed runs.
        If i_AutoZeroAct <> txt_AutoZeroAct Then
            chkAutoZeroAct.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else
            Data1_are_changed_Flag = False
            chkAutoZeroAct.BackColor = BackColor
        End If
        Are_data_changed()

    End Sub

    ''' <summary>
    ''' Each user click renews the parameter password timeout before the change is processed.
    ''' </summary>
    Private Sub chkAutoZeroAct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoZeroAct.Click
        ParamLockPW.Update_PW_Timeout()
        ChkAutoZeroAct__Click()
        Do_A_Z_LimitationTypeEnamble()
    End Sub


    ''' <summary>
    ''' Also switches the stabilization frame caption between the tare-stop and stop texts, then
    ''' compares the state with txt_AutoTareAct_Fill as for auto zero.
    ''' </summary>
    Public Sub ChkAutoTare__Click()
        If Not Activated_form_Flag Then Exit Sub

        If ChkAutoTare.CheckState = CheckState.Checked Then
            fraStabilizationCriterion.Text = csStabilizationCriterionTareStop
            i_AutoTareAct_Fill = 1
        Else
            fraStabilizationCriterion.Text = csStabilizationCriterionStop
            i_AutoTareAct_Fill = 0
        End If
        If i_AutoTareAct_Fill <> txt_AutoTareAct_Fill Then
            ChkAutoTare.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else
            Data1_are_changed_Flag = False
            ChkAutoTare.BackColor = BackColor
        End If
        ' Runs after i_AutoTareAct_Fill and the change flag are updated, so it sees the new state.
        Chk_AutoTare__Click()
        Are_data_changed()
    End Sub
    Private Sub ChkAutoTare_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkAutoTare.Click
        ChkAutoTare__Click()
    End Sub

    ''' <summary>
    ''' The buffer size box can be edited only while auto correction is checked; the change test
    ''' uses txt_AutoCorrection.
    ''' </summary>
    Public Sub ChkAutoCorrection__Click()
        If Not Activated_form_Flag Then Exit Sub

        If ChkAutoCorrection.CheckState = CheckState.Checked Then
            txtBufferSize.Enabled = True
            i_AutoCorrection = 1
        Else
            i_AutoCorrection = 0
            txtBufferSize.Enabled = False
        End If
        If i_AutoCorrection <> txt_AutoCorrection Then
            ChkAutoCorrection.BackColor = Color.LightGray
            Data1_are_changed_Flag = True

        Else
            Data1_are_changed_Flag = False
            ChkAutoCorrection.BackColor = BackColor
        End If
        Are_data_changed()
    End Sub
    Private Sub ChkAutoCorrection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkAutoCorrection.Click
        ParamLockPW.Update_PW_Timeout()
        ChkAutoCorrection__Click()
    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so each change of the first option flips
    ''' i_FiLL_by between 0 and 1 with 1 - i_FiLL_by. A value outside 0 and 1 would leave that
    ''' range, e.g. 2 becomes -1.
    ''' </summary>
    Public Sub _OptFillingBy__1__CheckedChanged()
        Do_FillingBy()
        i_FiLL_by = 1 - i_FiLL_by
        ' Example: with i_FiLL_by_Start = 1 and i_FiLL_by now 0, 0 + 1 = 1 matches, so both
        ' options turn light gray; otherwise they take the frame colour.
        If i_FiLL_by_Start = (i_FiLL_by + 1) Then
            _OptFillingBy_1.BackColor = Color.LightGray
            _OptFillingBy_2.BackColor = Color.LightGray
        Else
            _OptFillingBy_1.BackColor = FraFillingBy.BackColor
            _OptFillingBy_2.BackColor = FraFillingBy.BackColor
        End If

        Do_Setpoint_toolTip()


        Are_data_changed()
    End Sub
    Private Sub _OptFillingBy_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _OptFillingBy_1.CheckedChanged
        ParamLockPW.Update_PW_Timeout()
        _OptFillingBy__1__CheckedChanged()
    End Sub
    ''' <summary>
    ''' Flips i_Option1 the same way and colours both options by comparing i_Option1_Start with
    ''' i_Option1 + 1. It then passes True to Do_BackColor4Options when i_Option1 is 1.
    ''' </summary>
    Public Sub _Option1_1__CheckedChanged()
        i_Option1 = 1 - i_Option1

        If i_Option1_Start = (i_Option1 + 1) Then
            _Option1_1.BackColor = Color.LightGray
            _Option1_2.BackColor = Color.LightGray
        Else
            _Option1_1.BackColor = FraFillingBy.BackColor
            _Option1_2.BackColor = FraFillingBy.BackColor
        End If
        Do_BackColor4Options(i_Option1 = 1)

        Are_data_changed()
    End Sub
    Private Sub _Option1_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Option1_1.CheckedChanged
        ParamLockPW.Update_PW_Timeout()
        _Option1_1__CheckedChanged()
    End Sub

End Class
