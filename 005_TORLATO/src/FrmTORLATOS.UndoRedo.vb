' Saves the form's filling parameters to a library file, asks before overwriting an existing one,
' and gives the parameter controls a one-step undo and redo. UnDo copies each current control
' value into an UnRe field and then resets the control to its start value, which it reads from the
' f_, i_ and txt_ fields. ReDo later writes the UnRe values back. The caption of btnUnReDo decides
' which of the two runs, so the calls alternate and UnDo comes first. A helper colors a control to
' show that an illegal value was replaced by a default.
#Region " Option Statements "
Option Strict On
Option Explicit On
#End Region

#Region " Imports "
Imports NineRays.Win.WIDGETS
Imports System.IO
Imports NRWG = NineRays.Win.WIDGETS.GENERAL
Imports System.Diagnostics
#End Region

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

#Region "Save Procedures"

    ''' <summary>
    ''' Writes the form's current filling parameters to PathFileName, one "Name, value" line per
    ''' entry, mixing control values with fixed lines, and leaves the file read-only. Check boxes
    ''' are written as True or False, because a Boolean joined to a string becomes its name.
    ''' </summary>
    Private Sub Save_Filling_2_Library(ByVal PathFileName As String)
        ' if save to libtar, save here
        Dim fileno As Integer = FreeFile()
        Dim FillMethod As Integer
        Dim iOption As Integer
        Try
            ' Each save leaves the file read-only, so the attribute must be cleared first or
            ' opening the file for Output would fail when an existing library is replaced.
            If File.Exists(PathFileName) Then
                File.SetAttributes(PathFileName, FileAttributes.Normal)
            End If

            ' OpenMode.Output creates the file or truncates an existing one, so earlier contents
            ' are never merged.
            FileOpen(fileno, (PathFileName), OpenMode.Output)
            PrintLine(fileno, "Fill_Name, " & txtLibName.Text)
            ' The filling method is written as 1 when _OptFillingBy_1 is checked and 0 otherwise.
            If _OptFillingBy_1.Checked Then
                FillMethod = 1
            Else
                FillMethod = 0
            End If

            PrintLine(fileno, "FillingBy, " & FillMethod)
            PrintLine(fileno, "SetPoint_index, " & cbxSetPointIndex.Text) ' 6
            PrintLine(fileno, "SetPoint1, " & txtSetpoint1.Text) ' 1
            PrintLine(fileno, "SetPoint2, " & txtSetpoint2.Text) ' 2
            PrintLine(fileno, "SetPoint3, " & txtSetpoint3.Text) '"K3"
            PrintLine(fileno, "SlowValue(%), " & txtSlowSpeedAmount.Text) ' 34
            PrintLine(fileno, "Filling_Timeout_ms, " & txtFill_Timeout.Text) ' 39
            PrintLine(fileno, "AutoCorrection, " & ChkAutoCorrection.Checked) ' "AutoCorrection"
            PrintLine(fileno, "Averaging, " & txtBufferSize.Text) ' 29
            PrintLine(fileno, "A_T_Activate, " & ChkAutoTare.Checked) ' 32
            PrintLine(fileno, "A_T_Lo, " & txtTareLoLimit.Text) ' 49
            PrintLine(fileno, "A_T_Hi, " & txtTareHiLimit.Text) ' 50
            PrintLine(fileno, "StartFromNumber, " & txtStartFromNumber.Text) ' "Start_number"
            PrintLine(fileno, "txtHiLimit(%), " & txtHiLimit.Text) ' "HiLimit"
            PrintLine(fileno, "DeltaWeight(%), " & txtWeightInterval.Text) ' "Weight_Interval"
            PrintLine(fileno, "DeltaTime_ms, " & txtDeltaTime_ms.Text) ' "Delta_Time_ms"
            PrintLine(fileno, "StabilizationTimeout_ms, " & txtStabilizationTimeout.Text) ' "Stabilization_Timeout_ms"
            PrintLine(fileno, "LazyFilling, " & ChkLazyFillingActive.Checked) '  LazyFillingActive"
            ' Unlike FillingBy, this value is written as 1 or 2: 1 when _Option1_1 is checked, 2
            ' otherwise.
            If _Option1_1.Checked Then
                iOption = 1
            Else
                iOption = 2
            End If
            PrintLine(fileno, "iOption, " & iOption) ' UnReiOption2
            ' From here the lines are constant text that does not depend on the form. They are
            ' grouped into sections opened by marker lines such as Common_param, Analog_Output and
            ' Digital_Output, with "IMS" lines between the groups.
            PrintLine(fileno, "IMS,ims")
            PrintLine(fileno, "Common_param, CP")
            PrintLine(fileno, "Filter1, 256")
            PrintLine(fileno, "Filter2, 128")
            PrintLine(fileno, "Decimator, 64")
            PrintLine(fileno, "RS485_address, 0")
            PrintLine(fileno, "Get_results_immediately, 1")
            PrintLine(fileno, "Card_Starts_by_reset, 1")
            PrintLine(fileno, "A_Zero_Activate, 1")
            PrintLine(fileno, "A_Zero_Lo, 1.1")
            PrintLine(fileno, "A_Zero_Hi, -2.2")
            PrintLine(fileno, "A_Zero_Time_Limit_sec, 4")
            PrintLine(fileno, "Analog_Output, AO")
            PrintLine(fileno, "Activate_AO, 1")
            PrintLine(fileno, "Voltage_Max, 1")
            PrintLine(fileno, "Wgt_Max, 10")
            PrintLine(fileno, "Wgt_Min, 0")
            PrintLine(fileno, "Update_Freq, 1")

            PrintLine(fileno, "Digital_Output, DO")
            PrintLine(fileno, "Output1_mode, 0")
            PrintLine(fileno, "Output2_mode, 0")
            PrintLine(fileno, "Output3_mode, 0")
            PrintLine(fileno, "Output4_mode, 0")
            PrintLine(fileno, "Setpoint1, 0")
            PrintLine(fileno, "Setpoint2, 0")
            PrintLine(fileno, "Setpoint3, 0")
            PrintLine(fileno, "Setpoint4, 0")
            PrintLine(fileno, "IMS, ims")
            PrintLine(fileno, "Splitted 1st Batch, " & chkSplitted_1st_Batch.Checked)

            PrintLine(fileno, "IMS, ims")
            PrintLine(fileno, "Advanced Parameters, ")
            ' These three values come from frm_Output4, so that form must exist when saving; a
            ' null reference here would end in the Catch below.
            PrintLine(fileno, "Delay before_picking_up_the_Result, " & frm_Output4.txtDelay_before_picking_up_the_Result.Text)
            PrintLine(fileno, "Outp4FlashesIfScaleIsEmpty_X_ms, " & frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms.Text)
            PrintLine(fileno, "Output4onAfterEndFiLL, " & frm_Output4.txtOutput4onAfterEndFiLL.Text)

            PrintLine(fileno, "IMS, ims")

            ' The file must be closed before its attributes are changed. The library button is
            ' then enabled according to GlobalConsts.Library_File_Exists, so it reflects the file
            ' just written.
            FileClose(fileno)
            File.SetAttributes(PathFileName, FileAttributes.ReadOnly)
            btnLibrary.Enabled = GlobalConsts.Library_File_Exists()
        Catch exp As Exception
            ' Closing here frees the file number even when the failure happened mid-write, which
            ' leaves a partly written file without the read-only attribute.
            FileClose(fileno)
            Stop
            ' The message text is searched for the case where another process holds the file open;
            ' both paths end with the same message box.
            If exp.Message.LastIndexOf("is being used by another process.") >= 0 Then
                Stop
            End If
            MessageBox.Show("Error in SaveConfigDemo  " & exp.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a save may go ahead. It returns True when saving to the library is not
    ''' checked, when no file named txtLibName.Text plus ".Lbr" exists in the library folder, or
    ''' when the user agrees to replace that file. It returns False when the user answers No or when
    ''' any exception occurs.
    ''' </summary>
    Private Function Is_new_Filling_Param() As Boolean
        Try
            If ChkSave2Library.CheckState = CheckState.Checked Then
                If Not frm_Output4 Is Nothing Then
                End If

                Dim lbrFullLibPathName As String = GlobalConsts.Full_Library_Dir_name & "\" & txtLibName.Text & ".Lbr"
                If File.Exists(lbrFullLibPathName) Then
                    Dim Ans As DialogResult
                    ' The default button is Button2 (No), so pressing Enter keeps the existing
                    ' file.
                    Ans = MessageBox.Show("This Library File already exists" & vbCr & _
                              "Do you want to replace it?", CommonMessages.cAttention, _
                              MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    ' After the modal dialog closes, a flag is raised so frm_Output4 can be
                    ' brought back to the front; it is set whatever the user answers.
                    If Not frm_Output4 Is Nothing Then
                        Flag_frm_Output4_BringToFront = True
                    End If
                    If Ans = DialogResult.Yes Then
                        Is_new_Filling_Param = True
                    Else
                        Is_new_Filling_Param = False
                    End If
                    Exit Function
                End If
            End If
            Is_new_Filling_Param = True
        Catch ex As Exception
            Is_new_Filling_Param = False
        End Try
    End Function

#End Region

#Region "UnDo ReDo"
    ''' <summary>
    ''' Swaps the form to its start values while capturing the edited values into the UnRe fields,
    ''' so ReDo can put them back. Text fields go through UnDoComp, while option buttons and check
    ''' boxes are saved directly and then set from start flags where 1 means checked. An exception
    ''' in any step jumps to Catch, which leaves the later fields neither saved nor reset.
    ''' </summary>
    Private Sub UnDo()
        Try
            UnDoComp(UnReLibName, txtLibName.Text, sLibName)
            UnDoComp(UnReFilter1, txtFilter1.Text, iFilter1)
            UnDoComp(UnReAutoZeroMax, txtZeroMax.Text, f_AutoZeroMax)
            UnDoComp(UnReAutoZeroMin, txtZeroMin.Text, f_AutoZeroMin)
            UnDoComp(UnReAutoZero_TimeLimit, txtAutoZero_TimeLimit.Text, f_AutoZero_TimeLimit)
            ' Only _OptFillingBy_1 is set from i_FiLL_by_Start, whereas the Option1 pair below
            ' sets both of its buttons explicitly.
            UnRe_OptFillingBy_1 = _OptFillingBy_1.Checked
            UnRe_OptFillingBy_2 = _OptFillingBy_2.Checked
            If i_FiLL_by_Start = 1 Then
                _OptFillingBy_1.Checked = True
            Else
                _OptFillingBy_1.Checked = False
            End If
            UnRe_Option1_1 = _Option1_1.Checked
            UnRe_Option1_2 = _Option1_2.Checked
            If i_Option1_Start = 1 Then
                _Option1_1.Checked = True
                _Option1_2.Checked = False
            Else
                _Option1_1.Checked = False
                _Option1_2.Checked = True
            End If
            UnDoComp(UnReSetpoint1, txtSetpoint1.Text, f_Setpoint1)
            UnDoComp(UnReSetpoint2, txtSetpoint2.Text, f_Setpoint2)
            UnDoComp(UnReSetpoint3, txtSetpoint3.Text, f_Setpoint3)
            UnDoComp(UnReStartFromNumber, txtStartFromNumber.Text, f_StartFromNumber)
            UnDoComp(UnReTareHiLimit, txtTareHiLimit.Text, f_TareHiLimit)
            UnDoComp(UnReTareLoLimit, txtTareLoLimit.Text, f_TareLoLimit)
            UnDoComp(UnReBufferSize, txtBufferSize.Text, f_BufferSize)
            UnDoComp(UnReDeltaTime_ms, txtDeltaTime_ms.Text, f_DeltaTime)
            UnDoComp(UnReHiLimit, txtHiLimit.Text, f_Limit_in_procent)
            UnDoComp(UnReSetPointIndex, cbxSetPointIndex.Text, i_Setpoint_Index)
            UnDoComp(UnReStabilizationTimeout, txtStabilizationTimeout.Text, f_StabilizationTimeout)
            UnDoComp(UnReFill_Timeout, txtFill_Timeout.Text, f_Fill_Timeout)
            UnDoComp(UnReWeightInterval, txtWeightInterval.Text, f_WeightInterval)
            ' ChkWithPC's state is stored as text, and this method leaves ChkWithPC itself
            ' unchanged.
            UnReWithPC = CStr(ChkWithPC.Checked)
            UnReAutoZeroAct = chkAutoZeroAct.Checked
            UnDoComp(UnReSlowSpeedAmount, txtSlowSpeedAmount.Text, f_SlowSpeedAmount)
            UnReAutoCorrection = ChkAutoCorrection.Checked
            UnReAutoTare = ChkAutoTare.Checked
            UnReLazyFillingActive = ChkLazyFillingActive.Checked
            UnReGetResultsimmediately2 = ChkGetResultsimmediately.Checked
            UnReSplitted_1st_Batch = chkSplitted_1st_Batch.Checked
            UnRemodeStartsByReSet = ChkmodeStartsByReSet.Checked
            UnDoComp(UnReRS485address, txtRS485address.Text, i_RS485_address)


            ' After each check box is set, its __Click method is called explicitly so that
            ' whatever it updates follows the restored state.
            If txt_AutoCorrection = 1 Then
                ChkAutoCorrection.Checked = True
            Else
                ChkAutoCorrection.Checked = False
            End If
            ChkAutoCorrection__Click()
            If txt_AutoTareAct_Fill = 1 Then
                ChkAutoTare.Checked = True
            Else
                ChkAutoTare.Checked = False
            End If
            ChkAutoTare__Click()

            If txt_AutoZeroAct = 1 Then
                chkAutoZeroAct.Checked = True
            Else
                chkAutoZeroAct.Checked = False
            End If
            ChkAutoZeroAct__Click()

            If txt_Resultsimmediatelly = 1 Then
                ChkGetResultsimmediately.Checked = True
            Else
                ChkGetResultsimmediately.Checked = False
            End If
            ChkGetResultsimmediately__Click()

            If txt_CowStartByReSet = 1 Then
                ChkmodeStartsByReSet.Checked = True
            Else
                ChkmodeStartsByReSet.Checked = False
            End If
            ChkmodeStartsByReSet__Click()

            If txt_LazyTareAct_Fill = 1 Then
                ChkLazyFillingActive.Checked = True
            Else
                ChkLazyFillingActive.Checked = False
            End If
            ChkLazyFillingActive__Click()
            If txt_Splitted1stBatch = 1 Then
                chkSplitted_1st_Batch.Checked = True
            Else
                chkSplitted_1st_Batch.Checked = False
            End If
            ChkSplitted_1st_Batch__Click()

        Catch exp As Exception
            Stop
        End Try
    End Sub
    ''' <summary>
    ''' Numeric overload: stores the current text in Undo_Text, then rewrites the text with
    ''' fUnDo_Number only when the two differ by more than 0.00001. A property passed ByRef is
    ''' copied back after the call, so passing a control's Text here updates the control. For
    ''' example, text "3" against a start value of 2.5 differs by 0.5 and becomes "2.5", while
    ''' "2.50" stays as typed. Non-numeric text makes Convert.ToSingle throw, which ends the
    ''' caller's sequence.
    ''' </summary>
    Private Sub UnDoComp(ByRef Undo_Text As String, ByRef txt_Text As String, ByVal fUnDo_Number As Single)
        Undo_Text = txt_Text
        If Math.Abs(Convert.ToSingle(txt_Text) - fUnDo_Number) > 0.00001 Then
            txt_Text = fUnDo_Number.ToString
        End If
    End Sub
    ''' <summary>
    ''' String overload: saves the current text in the same way and replaces it only when the
    ''' trimmed values differ, so "Lib1 " compared with "Lib1" keeps the typed text.
    ''' </summary>
    Private Sub UnDoComp(ByRef Undo_Text As String, ByRef txt_Text As String, ByVal sUnDo_String As String)
        Undo_Text = txt_Text
        If sUnDo_String.Trim <> txt_Text.Trim Then
            txt_Text = sUnDo_String
        End If
    End Sub
    ''' <summary>
    ''' Puts a value saved by UnDo back into txt_Text. In VB, comparing a String to Nothing with =
    ''' is also true for an empty string, so an unset or empty saved value leaves the field alone.
    ''' When both sides pass GlobalConsts.IsNumeric2 and differ by no more than 0.00001, the current
    ''' text is kept; in every other case the saved text is written. For example, current "2.5" with
    ''' saved "2.500001" keeps "2.5", while a saved "abc" replaces it.
    ''' </summary>
    Private Sub ReDoComp(ByRef txt_Text As String, ByVal ReDo_Text As String)
        If ReDo_Text = Nothing Then Exit Sub
        Try
            If GlobalConsts.IsNumeric2(txt_Text) Then
                If GlobalConsts.IsNumeric2(ReDo_Text) Then
                    If Math.Abs(Convert.ToSingle(txt_Text) - Convert.ToSingle(ReDo_Text)) > 0.00001 Then
                        txt_Text = ReDo_Text
                    End If
                Else
                    If txt_Text <> ReDo_Text Then
                        txt_Text = ReDo_Text
                    End If
                End If
            Else
                txt_Text = ReDo_Text
            End If
        Catch ex As Exception
            Stop
        End Try
    End Sub
    ''' <summary>
    ''' Reverses the last UnDo by restoring the values captured in the UnRe fields. Option buttons
    ''' come first, then text fields through ReDoComp, then each check box followed by its __Click
    ''' method, with the RS485 address last. It relies on UnDo having filled those fields; empty
    ''' saved strings are skipped by ReDoComp.
    ''' </summary>
    Private Sub ReDo()
        Dim i As Integer = 0
        Try
            _OptFillingBy_1.Checked = UnRe_OptFillingBy_1
            _OptFillingBy_2.Checked = UnRe_OptFillingBy_2
            _Option1_1.Checked = UnRe_Option1_1
            _Option1_2.Checked = UnRe_Option1_2
            ReDoComp(txtLibName.Text, UnReLibName)
            ReDoComp(txtFilter1.Text, UnReFilter1)
            ReDoComp(txtZeroMin.Text, UnReAutoZeroMin)
            ReDoComp(txtZeroMax.Text, UnReAutoZeroMax)
            ReDoComp(txtAutoZero_TimeLimit.Text, UnReAutoZero_TimeLimit)
            ReDoComp(txtSetpoint1.Text, UnReSetpoint1)
            ReDoComp(txtSetpoint2.Text, UnReSetpoint2)
            ReDoComp(txtSetpoint3.Text, UnReSetpoint3)
            ReDoComp(txtSlowSpeedAmount.Text, UnReSlowSpeedAmount)
            ReDoComp(txtDeltaTime_ms.Text, UnReDeltaTime_ms)
            ReDoComp(txtHiLimit.Text, UnReHiLimit)
            ReDoComp(txtStartFromNumber.Text, UnReStartFromNumber)
            ReDoComp(txtTareHiLimit.Text, UnReTareHiLimit)
            ReDoComp(txtTareLoLimit.Text, UnReTareLoLimit)
            ReDoComp(txtBufferSize.Text, UnReBufferSize)
            ReDoComp(txtStabilizationTimeout.Text, UnReStabilizationTimeout)
            ReDoComp(txtFill_Timeout.Text, UnReFill_Timeout)
            ReDoComp(txtWeightInterval.Text, UnReWeightInterval)
            ReDoComp(txtSlowSpeedAmount.Text, UnReSlowSpeedAmount)
            ReDoComp(cbxSetPointIndex.Text, UnReSetPointIndex)

            i = 1
            ChkAutoCorrection.Checked = UnReAutoCorrection
            ChkAutoCorrection__Click()
            i = 2
            ChkAutoTare.Checked = UnReAutoTare
            ChkAutoTare__Click()
            i = 3
            ChkLazyFillingActive.Checked = UnReLazyFillingActive
            ChkLazyFillingActive__Click()
            i = 4
            chkAutoZeroAct.Checked = UnReAutoZeroAct
            ChkAutoZeroAct__Click()
            i = 5
            ChkmodeStartsByReSet.Checked = UnRemodeStartsByReSet
            ChkmodeStartsByReSet__Click()
            i = 6
            ChkGetResultsimmediately.Checked = UnReGetResultsimmediately2
            ChkGetResultsimmediately__Click()
            i = 7
            chkSplitted_1st_Batch.Checked = UnReSplitted_1st_Batch
            ChkSplitted_1st_Batch__Click()
            ReDoComp(txtRS485address.Text, UnReRS485address)
        Catch exp As Exception
            Stop
        End Try
    End Sub

    ''' <summary>
    ''' One button toggles between the two actions, and its caption holds which one runs next:
    ''' "UnDo" runs UnDo and changes the caption to "ReDo", and any other caption runs ReDo and
    ''' changes it to "UnDo". The password timeout is refreshed first so the click counts as
    ''' activity.
    ''' </summary>
    Private Sub btnUnReDo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnReDo.Click
        ParamLockPW.Update_PW_Timeout()
        If btnUnReDo.Text = "UnDo" Then
            UnDo()
            btnUnReDo.Text = "ReDo"
        Else
            ReDo()
            btnUnReDo.Text = "UnDo"
        End If
        ' Enabled is set only when the counter was already above zero before this click's
        ' increment; on the first click the counter goes from 0 to 1 without touching Enabled.
        If GlobalConsts.UnReDoCounter > 0 Then
            btnUnReDo.Enabled = True
        End If
        GlobalConsts.UnReDoCounter += 1
        ' Runs after either branch, because both can change the filling-method option buttons.
        Do_FillingBy()

    End Sub

#End Region

    ''' <summary>
    ''' Marks a control whose value was replaced by a default, showing red text on yellow with an
    ''' explanatory tooltip. Otherwise it restores the normal colors from LBLWork and the form and
    ''' clears the tooltip. DefaultParamFlag is cleared on every call, so the caller must set it
    ''' just before each control it wants marked.
    ''' </summary>
    Private Sub Do_BackColor_ToolTip(ByRef txtchk_box As Control)
        If DefaultParamFlag Then
            txtchk_box.ForeColor = Color.Red
            txtchk_box.BackColor = Color.Yellow
            toolTip1.SetToolTip(txtchk_box, "Value changed to default as it was illegal")
        Else
            txtchk_box.ForeColor = LBLWork.ForeColor
            txtchk_box.BackColor = Me.BackColor
            toolTip1.SetToolTip(txtchk_box, "")
        End If
        DefaultParamFlag = False

    End Sub
#Region "ini file"

    Private Sub Save_all_parameters()
        ChkAutoTare.ForeColor = Color.Red
    End Sub
#End Region

End Class
