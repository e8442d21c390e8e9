' Validates and tracks changes to the board parameters on this form before they are saved to the
' board. Create_Coll_Common, Create_Coll_Wim and Create_Coll_FILL build per-area control
' collections, and Create_Coll merges them into Coll. Other methods scan Coll by back color:
' yellow marks a value flagged as out of range or filled in by default, and light gray marks an
' edited value. Are_data_changed combines this form's change state with its child forms' state
' into one code and enables the Save buttons. Validation_Test_Before_save2board checks that
' related pairs of values are in the right order, with rules that depend on the card version.
Option Strict Off
Option Explicit On

Imports System
Imports LanroBex.Switch
Imports CommonLib.ErrMessage

Imports CommonLib.Common
Imports CommonLib
Imports Microsoft.Win32
Imports CommonLib.Print
Imports LCIC_UTILITY.Lresources
Imports LCIC_CPI_COMMON.Common
Imports LCIC_CPI_COMMON.Translation

Imports LCIC_CPI_COMMON.ParseCommandFromBoard
Imports LCIC_CPI_COMMON.ObjectDownULoad
Imports System.Threading.Thread
Imports System.Math

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when at least one scanned control is yellow and its refresh left a non-empty
    ''' lblErrMessage. txtRS485address is never checked. The Save button is disabled first, and this
    ''' method never enables it again.
    ''' </summary>
    Private Function Are_data_With_Yellow_BC() As Boolean

        Dim ctrl_B As Control, s_err_msg As String
        Dim i_Count_Color_Yellow As Integer = 0
        s_err_msg = ""
        Do_mm_button_Enabled(btnSaveToBoard, False)
        For Each ctrl_B In Coll
            Dim st1 As String = ctrl_B.Text
            Select Case ctrl_B.Name
                Case "txtRS485address"
                    Continue For
            End Select
            Dim BackColor1 As Color
            BackColor1 = ctrl_B.BackColor

            If BackColor1.Equals(Color.Yellow) Then
                ' Setting Text to a different value and then back raises TextChanged twice, so the
                ' control's change handler runs again and rewrites lblErrMessage for this control.
                ctrl_B.Text = "???"
                ctrl_B.Text = st1
                i_Count_color_Yellow += 1
                s_err_msg = lblErrMessage.Text

                ' When a yellow field is the second or third setpoint, the index combo is switched
                ' to that setpoint.
                If ctrl_B.Name = "txtSetpoint2" Then cbxSetPointIndex.Text = 2
                If ctrl_B.Name = "txtSetpoint3" Then cbxSetPointIndex.Text = 3

            End If
        Next
        cbxSetPointIndex.Enabled = True
        If s_err_msg <> "" Then
            lblErrMessage.Visible = True

            ' One flagged control keeps its own specific message. With two or more flagged
            ' controls, a generic out-of-range message is shown instead.
            If i_Count_color_Yellow = 1 Then
                lblErrMessage.Text = s_err_msg
            Else
                lblErrMessage.Text = csValue_out_of_range & " (See corresponding tip)"
            End If
            Return (True)
        Else
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Differs from Are_data_With_Yellow_BC in three ways. It skips hidden controls, it refreshes
    ''' every visible control rather than only yellow ones, and it reads the color after the
    ''' refresh, so the color reflects the validation that just ran.
    ''' </summary>
    Private Function Are_data_Invalid() As Boolean

        Dim ctrl_B As Control, s_err_msg As String
        Dim i_Count_color_Yellow As Integer = 0
        s_err_msg = ""
        Do_mm_button_Enabled(btnSaveToBoard, False)
        For Each ctrl_B In Coll
            Dim st1 As String = ctrl_B.Text
            Select Case ctrl_B.Name

                Case "txtRS485address"
                    Continue For
            End Select

            If ctrl_B.Visible = False Then Continue For

            ' Writing "???" and then the original text raises TextChanged twice, which makes each
            ' control's handler validate it again and recolor it.
            ctrl_B.Text = "???"
            ctrl_B.Text = st1

            Dim BackColor1 As Color
            BackColor1 = ctrl_B.BackColor

            If BackColor1.Equals(Color.Yellow) Then
                i_Count_color_Yellow += 1
                s_err_msg = lblErrMessage.Text
            End If

        Next
        If s_err_msg <> "" Then
            If i_Count_color_Yellow = 1 Then


                lblErrMessage.Text = s_err_msg
            Else
                lblErrMessage.Text = csValue_out_of_range & " (See corresponding tip)"
            End If
            lblErrMessage.Visible = True
            Return (True)
        Else
            ' Controls can be yellow while no handler left a message. For example, a field marked
            ' by Do_defaultValue whose message was later cleared. In that case only the
            ' default-value notice is shown, and the data still counts as valid.
            If i_Count_color_Yellow > 0 Then


                lblErrMessage.Text = sDefaultValueMessage
                lblErrMessage.Visible = True
            End If
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Returns a code. -3 means a save is in progress (flag 55), -2 means lblErrMessage holds an
    ''' unlisted message, and 0 means the form is hidden. Otherwise the result is a sum of bits: 1
    ''' for this form, 2 for the sensor form, 8 for the setpoint form and 16 for output 4. Example:
    ''' an edited field here plus a change on output 4 gives 1 + 16 = 17. Any non-zero sum becomes
    ''' -1 when Flag_PARAM_LOCK_CORRECT_PW is not set.
    ''' </summary>
    Public Function Are_data_changed() As Integer
        Dim ctrl_B As Control, i_flag As Integer = 0
        If Me.Visible = False Then Return (0)
        Select Case iFlag_SaveToBoardStarted
            Case 55
                Return (-3)
            Case Else
        End Select



        Select Case lblErrMessage.Text
            ' These messages count as neutral. Any other text, such as a validation error still on
            ' screen, stops the change check with -2.
            Case "", GlobalConsts.cData_not_changed, csOperation_completed_successfully, csBoardIsLocked2, "Communication Error"
            Case Else
                Return (-2)
        End Select
        i_flag = 0

        Try
            Do_mm_button_Enabled(btnSaveToBoard, False)
            For Each ctrl_B In Coll
                Dim BackColor1 As Color
                BackColor1 = ctrl_B.BackColor
                ' A control counts as changed when its back color is light gray, as set by the
                ' click handlers below, or when its Tag marks it yellow. The first match is
                ' enough, so the loop stops there.
                If BackColor1.Equals(Color.LightGray) Or ctrl_B.Tag Is "Yellow" Then
                    i_flag += 1
                    If lblErrMessage.Text = GlobalConsts.cData_not_changed Then lblErrMessage.Text = ""
                    Do_mm_button_Enabled(btnSaveToBoard, True)
                    Exit For
                End If
            Next
            If Not Frm_Sensors Is Nothing Then
                For Each ctrl_B In Frm_Sensors.CollSensor
                    Dim BackColor1 As Color
                    BackColor1 = ctrl_B.BackColor
                    If BackColor1.Equals(Color.LightGray) Or ctrl_B.Tag Is "Yellow" Then
                        i_flag += 2
                        Do_mm_button_Enabled(Frm_Sensors.btnSaveToBoard, True)
                        Exit For
                    End If
                Next
            End If
            If Not SetpointForm Is Nothing Then
                ' The child form's own Are_data_changed result decides this bit, and the child
                ' form is not scanned here.
                If SetpointForm.Are_data_changed Then i_flag += 8
            End If
            If Not frm_Output4 Is Nothing Then
                If frm_Output4.Are_data_changed Then i_flag += 16
            End If
            If Not Flag_PARAM_LOCK_CORRECT_PW Then

                If i_flag > 0 Then i_flag = -1

            End If


        Catch ex As Exception

            Print_Log_A2D_Wgt("Mod: TORLATO()// Sub: Are_data_changed()// ex.Message" & ex.Message)
        End Try
        Return (i_flag)
    End Function

    ''' <summary>
    ''' Controls for the filling mode. Merge_2_collections copies them into Coll, so
    ''' Create_Coll_FILL must run before Create_Coll.
    ''' </summary>
    Public Sub Create_Coll_FILL()

        Coll_FILL = New Collection
        Coll_FILL.Add(txtHiLimit)
        Coll_FILL.Add(txtSetpoint1)
        Coll_FILL.Add(txtSetpoint2)
        Coll_FILL.Add(txtSetpoint3)
        Coll_FILL.Add(cbxSetPointIndex)


        Coll_FILL.Add(txtSetPointIndex)

        Coll_FILL.Add(txtSlowSpeedAmount)
        Coll_FILL.Add(txtStartFromNumber)

        Coll_FILL.Add(txtTareHiLimit)
        Coll_FILL.Add(txtTareLoLimit)

        Coll_FILL.Add(txtDeltaTime_ms)
        Coll_FILL.Add(txtBufferSize)
        Coll_FILL.Add(txtStabilizationTimeout)
        Coll_FILL.Add(txtFill_Timeout)
        Coll_FILL.Add(txtWeightInterval)


        Coll_FILL.Add(txtWim_Timeout)
        Coll_FILL.Add(ChkAutoCorrection)
        Coll_FILL.Add(chkSplitted_1st_Batch)
        Coll_FILL.Add(ChkLazyFillingActive)
        Coll_FILL.Add(ChkAutoTare)
        Coll_FILL.Add(chkAutoZeroAct)
        Coll_FILL.Add(ChkGetResultsimmediately)
        Coll_FILL.Add(ChkStartsByReset)
        Coll_FILL.Add(ChkmodeStartsByReSet)
        Coll_FILL.Add(chkCW_modeStartsByReSet)
        Coll_FILL.Add(ChkWithPC)
        Coll_FILL.Add(_OptFillingBy_1)
        Coll_FILL.Add(_Option1_1)

    End Sub

    Public Sub Create_Coll_Wim()

        ' Controls for the WIM mode. The input 3 and input 4 status controls are also added
        ' directly by Create_Coll, so Coll holds them twice, and loops over Coll visit them twice.
        Coll_Wim = New Collection
        Coll_Wim.Add(txtKoeff)
        Coll_Wim.Add(txtMaxSpeed)
        Coll_Wim.Add(txtSpeedCorrectionFactor)
        Coll_Wim.Add(txtThreshold)
        Coll_Wim.Add(txtScaleWidth)
        Coll_Wim.Add(txtTime_Limit_ms)
        Coll_Wim.Add(txtStartNoise)
        Coll_Wim.Add(txtMainReadings)

        Coll_Wim.Add(TxtIntegration)
        Coll_Wim.Add(txtExpectedSpeed)

        Coll_Wim.Add(RB_Starts_by_PC)
        Coll_Wim.Add(RB_Starts_Ends_by_input1_on_input2_on)
        Coll_Wim.Add(RB_Starts_Ends_by_input1_on_off)

        Coll_Wim.Add(cbxInput3xStatus)
        Coll_Wim.Add(txtInput3Status)

        Coll_Wim.Add(cbxInput4Status)
        Coll_Wim.Add(txtInput4Status)


        Coll_Wim.Add(txtMaxZeroShift)
        Coll_Wim.Add(txtAllowChangeAZ_Limits)
        Coll_Wim.Add(txtAllowByMZ_ChangeAZLimits)
        Coll_Wim.Add(ChkWiMmodeStartByReset)
    End Sub


    ''' <summary>
    ''' Frm_StaticMode must already exist, because three of its stability fields are added here
    ''' together with this form's common fields.
    ''' </summary>
    Public Sub Create_Coll_Common()
        Coll_Common = New Collection
        Coll_Common.Add(txtFilter1)

        Coll_Common.Add(txtZeroMax)
        Coll_Common.Add(txtZeroMin)

        Coll_Common.Add(txtAutoZero_TimeLimit)
        Coll_Common.Add(txtRS485address)
        With Frm_StaticMode
            Coll_Common.Add(.txtStability_duration_ms)
            Coll_Common.Add(.txtStability_timeout_ms)
            Coll_Common.Add(.txtStability_deviation_limit_perc)
        End With
    End Sub

    ''' <summary>
    ''' Appends every control from CoLL_2nd to CoLL_1st, except one named "Master_M_Form". A failure
    ''' on one item breaks into the debugger and the loop goes on. If CoLL_2nd is Nothing, For Each
    ''' throws, and the outer Catch quietly leaves CoLL_1st unchanged.
    ''' </summary>
    Public Sub Merge_2_collections(ByVal CoLL_1st As Collection, ByVal CoLL_2nd As Collection)
        Try
            Dim ctrl_in_2_Coll As Control
            For Each ctrl_in_2_Coll In CoLL_2nd
                Try
                    Dim s1 As String = ctrl_in_2_Coll.Name

                    If s1 <> "Master_M_Form" Then CoLL_1st.Add(ctrl_in_2_Coll)


                Catch ex As Exception
                    Debugger.Break()
                End Try
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Coll_common, Coll_Wim and Coll_FILL must be built first. Otherwise their part of Coll is
    ''' silently left out. The controls added after the merges belong to none of the three source
    ''' collections, apart from the input status pairs.
    ''' </summary>
    Public Sub Create_Coll()
        Coll = New Collection
        Merge_2_collections(Coll, Coll_common)
        Merge_2_collections(Coll, Coll_Wim)
        Merge_2_collections(Coll, Coll_FILL)

        Coll.Add(txtThreshold_In_CW)
        Coll.Add(txtOpticSensorTimeout)
        Coll.Add(ChkOpticSensorInUse)

        Coll.Add(txtMinTimeMS_onScale)
        Coll.Add(txtMinTimeOnScaleMs)
        Coll.Add(txtMaxTimeBTW_LR)
        Coll.Add(txtImpactLevel_CW)

        Coll.Add(txtSamplingRate_CW)

        Coll.Add(txtSampleRate)
        Coll.Add(TxtThreshold_In)
        Coll.Add(TxtThreshold_Out)
        Coll.Add(txtRangeSize)
        Coll.Add(TxtStabilizationTime)
        Coll.Add(txtSortStabilizationTimeout)

        Coll.Add(txtStableDeltaWeight)
        Coll.Add(txtAverZeroTime_ms)

        Coll.Add(txtResetInp4Time)
        Coll.Add(txtInput3_ZT_sec)
        Coll.Add(txtRecoveryTimeout)
        Coll.Add(txtInput3Status)
        Coll.Add(cbxInput3xStatus)
        Coll.Add(txtInput4Status)
        Coll.Add(cbxInput4Status)
    End Sub

    Private Sub txtHiLimit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHiLimit.TextChanged
        ' Passes the range bounds and the target variable to the shared text-box handler, then
        ' refreshes the setpoint tooltip, which depends on this limit.
        Txt_box_Changed(sender, f_Limit_in_procent_Min, f_Limit_in_procent_Max, f_Limit_in_procent)
        Do_Setpoint_toolTip()
    End Sub

    ''' <summary>
    ''' Does nothing until Activated_form_Flag is set. Otherwise it compares the check state (0 or
    ''' 1) with txt_CowStartByReSet and turns the box light gray when they differ. Are_data_changed
    ''' reads that gray color as an edit.
    ''' </summary>
    Private Sub ChkmodeStartsByReSet__Click()
        If Not Activated_form_Flag Then Exit Sub
        If ChkmodeStartsByReSet.CheckState = CheckState.Checked Then
            i_CowStartByReSet = 1
        Else
            i_CowStartByReSet = 0
        End If

        If i_CowStartByReSet <> txt_CowStartByReSet Then
            ChkmodeStartsByReSet.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else
            Data1_are_changed_Flag = False
            ChkmodeStartsByReSet.BackColor = Me.BackColor
        End If
        ' The fill-mode start-by-reset value and its reference value are kept equal to the
        ' cow-mode values.
        i_Fill_W_StartByReSet = i_CowStartByReSet
        txt_Fill_W_StartByReSet = txt_CowStartByReSet

        Call Are_data_changed()
    End Sub

    Private Sub ChkmodeStartsByReSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkmodeStartsByReSet.Click


        Call ChkmodeStartsByReSet__Click()

    End Sub

    Private Sub txtWim_Timeout_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWim_Timeout.TextChanged
        Txt_box_Changed(sender, i_Wim_Timeout_Min, i_Wim_Timeout_Max, i_Wim_Timeout)
    End Sub

    Private Sub txtFill_Timeout_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFill_Timeout.TextChanged
        Txt_box_Changed(sender, f_Fill_Timeout_Min, f_Fill_Timeout_Max, f_Fill_Timeout)
        If IsNumeric2(txtFill_Timeout.Text) Then
            ' Mirrors the millisecond timeout in seconds. For example, "1500" is formatted as
            ' "1500.000", read back as 1500 and multiplied by 0.001, giving 1.5 in
            ' txtFill_Timeout_sec. Non-numeric text leaves the seconds box unchanged.
            txtFill_Timeout_sec.Text = 0.001 * CDbl(CSng(txtFill_Timeout.Text).ToString("0.000"))
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as the start-by-reset handler. The box turns light gray when the lazy-filling
    ''' state differs from txt_LazyTareAct_Fill, and Are_data_changed is then run again.
    ''' </summary>
    Public Sub ChkLazyFillingActive__Click()
        If Not Activated_form_Flag Then Exit Sub
        If ChkLazyFillingActive.CheckState = CheckState.Checked Then
            i_LazyAct_Fill = 1
        Else : i_LazyAct_Fill = 0
        End If

        If i_LazyAct_Fill <> txt_LazyTareAct_Fill Then
            ChkLazyFillingActive.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else
            Data1_are_changed_Flag = False
            ChkLazyFillingActive.BackColor = Me.BackColor
        End If
        Call Are_data_changed()

    End Sub

    ''' <summary>
    ''' Filling_By is set to 1 when the weight option is checked and to 2 otherwise, which means
    ''' filling by time. Weight-only fields are enabled only in mode 1, and the setpoint unit label
    ''' shows "ms" in mode 2.
    ''' </summary>
    Public Sub Do_FillingBy()
        If _OptFillingBy_1.Checked Then
            Filling_By = 1

            FraWgt_time.Text = "Filling by Weight Parameters"
            fraStabilizationCriterion.Text = csStabilizationCriterionTareStop

        Else
            Filling_By = 2
            FraWgt_time.Text = "Filling by Time Parameters"
            fraStabilizationCriterion.Text = csStabilizationCriterionStop
        End If
        Dim flag_Filling_By_Weight As Boolean = (Filling_By = 1)

        txtBufferSize.Enabled = flag_Filling_By_Weight
        ChkAutoCorrection.Enabled = flag_Filling_By_Weight
        chkSplitted_1st_Batch.Enabled = flag_Filling_By_Weight

        ChkAutoTare.Enabled = flag_Filling_By_Weight
        If flag_Filling_By_Weight Then
            ' In weight mode the tare limits follow the auto-tare check box. In time mode they are
            ' always disabled.
            Chk_AutoTare__Click()
        Else : txtTareHiLimit.Enabled = False : txtTareLoLimit.Enabled = False
        End If


        ChkLazyFillingActive.Enabled = flag_Filling_By_Weight

        txtHiLimit.Enabled = flag_Filling_By_Weight
        txtStartFromNumber.Enabled = flag_Filling_By_Weight

        txtWeightInterval.Enabled = flag_Filling_By_Weight

        ' This assignment runs after Chk_AutoTare__Click has changed the same box, so the filling
        ' mode decides its final enabled state.
        txtStabilizationTimeout.Enabled = flag_Filling_By_Weight

        txtFill_Timeout.Enabled = flag_Filling_By_Weight

        LbLUnitSetPoint.Text = IIf(flag_Filling_By_Weight, Cbx_Unit.Text, "ms")

    End Sub

    ''' <summary>
    ''' Enables the tare high and low limits according to the auto-tare check box. The
    ''' weight-interval and delta-time fields are always enabled.
    ''' </summary>
    Private Sub Chk_AutoTare__Click()

        txtTareHiLimit.Enabled = ChkAutoTare.Checked
        txtTareLoLimit.Enabled = ChkAutoTare.Checked

        txtStabilizationTimeout.Enabled = ChkAutoTare.Checked
        txtWeightInterval.Enabled = True
        txtDeltaTime_ms.Enabled = True
        txtStabilizationTimeout.Enabled = True
    End Sub


    ''' <summary>
    ''' The result starts as True and is cleared only by a failed check, so an exception caught
    ''' below still leaves True. The checks run in a fixed order: auto-zero shift, threshold above
    ''' zero max, max speed above expected speed, and then the checks for the card version. The
    ''' first failure returns False and leaves its message in lblErrMessage.
    ''' </summary>
    Private Function Validation_Test_Before_save2board() As Boolean
        Dim f_SSA As Single, f_HL As Single, f_TLL As Single, f_THL As Single, f_ZMI As Single, f_ZMA As Single

        Validation_Test_Before_save2board = True
        f_SSA = CSng(txtSlowSpeedAmount.Text)

        f_HL = CSng(txtHiLimit.Text)
        f_TLL = CSng(txtTareLoLimit.Text)
        f_THL = CSng(txtTareHiLimit.Text)
        f_ZMI = CSng(txtZeroMin.Text)
        f_ZMA = CSng(txtZeroMax.Text)

        Try


            ' The card family is taken from the first cN11_Time characters of sCard_version. If
            ' the version string is shorter than that, Substring throws and the Catch below is
            ' reached.
            Dim s5 As String = sCard_version.Substring(0, cN11_Time)
            If ValidationTestAutoZeroShift() = False Then Return (False)




            If ValidationTest2(txtThreshold, txtZeroMax, LbLThreshold, LbLZeroMax) = False Then Return (False)
            If ValidationTest2(txtMaxSpeed, txtExpectedSpeed, LbLMaxSpeed, LbLExpectedSpeed) = False Then Return (False)
            Select Case s5
                Case "LCIC-4CH-V1"
                    If _OptFillingBy_1.Checked Then

                        If ValidationTest2(txtTareHiLimit, txtTareLoLimit, LbLTareHiLimit, LbLTareLoLimit) = False Then Return (False)

                        ' The final argument 1 allows equality. The stabilization timeout must be
                        ' at least the delta time, and the fill timeout must be at least the
                        ' stabilization timeout.
                        If ValidationTest2(txtStabilizationTimeout, txtDeltaTime_ms, LbLStabilizationTimeout, LbLDeltaTime_ms, 1) = False Then Return (False)


                        If ValidationTest2(txtFill_Timeout, txtStabilizationTimeout, LblTimeout, LbLStabilizationTimeout, 1) = False Then Return (False)


                    End If

                Case "LCIC-4CH-V6"

                    If ValidationTest2(txtThreshold_In_CW, txtZeroMax, LBLThreshold_In_CW, LbLZeroMax) = False Then Return (False)

                Case gc3WIM_Card_version3


                    With Frm_StaticMode
                        If ValidationTest2(.txtStability_timeout_ms, .txtStability_duration_ms, .LbLStability_timeout_ms, .LbLStability_duration_ms) = False Then Return (False)
                    End With

            End Select



        ' Text colors are restored only after every check for this card version has passed.
        Restore_Forecolor_4_textbox()

        Catch ex As Exception
            Debugger.Break()
        End Try

    End Function

    Private Sub ShowLBLErrorMessage(ByVal TxtlblErrorMsg As Control)
        If lblErrMessage.Text = "" Then Exit Sub
        Select Case lblErrMessage.Text
            Case CommonMessages.csInvalid_Data

                Exit Sub
            Case Else
                If (lblErrMessage.Text).IndexOf(CommonMessages.csValue_out_of_range) = 0 Then Exit Sub
        End Select
        ' Each call shows one step of a blink. When Timer_counter is a multiple of 20, the text
        ' turns red bold italic. At other multiples of 10 it turns black regular, so the style
        ' changes every 10 counts. Invalid-data and out-of-range messages never blink.
        If Timer_counter Mod 20 = 0 Then
            TxtlblErrorMsg.ForeColor = Color.Red
            TxtlblErrorMsg.Font = New Font("Arial", 8.25!, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point, CType(0, Byte))
        ElseIf Timer_counter Mod 10 = 0 Then
            TxtlblErrorMsg.ForeColor = Color.Black
            TxtlblErrorMsg.Font = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End If
    End Sub

    ''' <summary>
    ''' Requires Hi &gt; Lo, or Hi &gt;= Lo when L_E is 1. Example: Hi "5", Lo "5", L_E 0 gives
    ''' "&lt;hi label&gt; = &lt;lo label&gt;". The other fields are disabled through
    ''' Do_txt_enabled(False), and only the two fields involved stay editable. Non-numeric text goes
    ''' to the Catch, and the function then returns the Boolean default, False.
    ''' </summary>
    Private Function ValidationTest2(ByVal txtHiContr As Control, ByVal txtLoContr As Control, ByVal LbLHiContr As Control, ByVal LblLoContr As Control, Optional ByVal L_E As Integer = 0) As Boolean

        Try
            Dim Lo As Single = CSng(txtLoContr.Text)
            Dim Hi As Single = CSng(txtHiContr.Text)
            Dim s_err As String
            If Hi <= Lo Then
                If Hi = Lo Then
                    If L_E = 1 Then
                        Do_txt_enabled(True)
                        Return True
                    End If

                End If


                Do_txt_enabled(False)
                If Hi < Lo Then
                    s_err = " < "
                Else
                    s_err = " = "
                End If
                lblErrMessage.Text = LbLHiContr.Text & s_err & LblLoContr.Text

                lblErrMessage.Visible = True
                ErrorHiControl = txtHiContr
                ErrorLoControl = txtLoContr
                ' These two fields are enabled again after Do_txt_enabled(False), so the user can
                ' correct the pair that failed.
                txtHiContr.Enabled = True
                txtLoContr.Enabled = True
                Return False

            End If
            Return True

        Catch ex As System.Exception
            If Debugger.IsAttached Then Debugger.Break()
        End Try

    End Function

    ''' <summary>
    ''' The high field is read in thousands of the low field's unit. Example: Hi "1.2" becomes 1200,
    ''' and against Lo 1500 the check fails. Equality also fails, with the " &lt; " message. An
    ''' exception returns False.
    ''' </summary>
    Private Function ValidationTest33(ByVal txtHiContr_x_1000 As Control, ByVal txtLoContr As Control, ByVal LbLHiContr As Control, ByVal LblLoContr As Control) As Boolean

        Try
            Dim Lo As Single = CSng(txtLoContr.Text)
            Dim Hi As Single = 1000 * CSng(txtHiContr_x_1000.Text)
            If Hi <= Lo Then
                lblErrMessage.Text = LbLHiContr.Text & " < " & LblLoContr.Text

                lblErrMessage.Visible = True
                ErrorHiControl = txtHiContr_x_1000
                ErrorLoControl = txtLoContr

                Return False
            Else
                Return True
            End If
        Catch ex As System.Exception
        End Try

    End Function


    ''' <summary>
    ''' Swaps red and yellow between the two pairs of output labels. True makes the first pair red.
    ''' </summary>
    Public Sub Do_BackColor4Options(ByVal ft As Boolean)
        If ft Then
            LbLOutput1.BackColor = Color.Red
            lblOut2Opt1.BackColor = Color.Red
            LbLOut1out2.BackColor = Color.Yellow
            lblOut2Opt2.BackColor = Color.Yellow

        Else
            LbLOutput1.BackColor = Color.Yellow
            lblOut2Opt1.BackColor = Color.Yellow
            LbLOut1out2.BackColor = Color.Red
            lblOut2Opt2.BackColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Yellow is the color that Are_data_With_Yellow_BC and Are_data_Invalid count, so a field
    ''' filled in by default is treated as flagged until it is edited.
    ''' </summary>
    Private Sub Do_defaultValue(ByRef txtControl As Control, ByVal defaultValue As String)
        txtControl.Text = defaultValue
        txtControl.ForeColor = Color.Red
        txtControl.BackColor = Color.Yellow
        Is_Default_Value = True
        lblErrMessage.Text = "Red parameters are set by default."
    End Sub

    ''' <summary>
    ''' Besides enabling or disabling the button, this sets its colors. Focus moves to the button
    ''' only when it is enabled.
    ''' </summary>
    Public Sub Do_btnSaveToBord_Enabled(ByVal FT As Boolean)
        If FT Then
            btnSaveToBoard.Enabled = True
            btnSaveToBoard.ForeColor = Color.Black
            btnSaveToBoard.FaceColor = Color.LightSteelBlue
            btnSaveToBoard.Focus()
        Else
            btnSaveToBoard.Enabled = False
            btnSaveToBoard.ForeColor = Color.LightGray
            btnSaveToBoard.FaceColor = Color.White
        End If
    End Sub

End Class
