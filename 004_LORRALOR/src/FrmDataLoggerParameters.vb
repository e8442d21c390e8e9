' Lets the user edit data logger settings: graph weight limits, log marking limits, the weight
' sampling interval, the temperature sampling factor and how log lines are marked. Load copies
' values and their allowed ranges from Master_M_Form, and Save copies edited text back before
' calling the master form's save. Each edited text box is checked against its range by
' TextBox_TextChanged, which posts any error in LbLErr_Msg and disables the other inputs while it
' is shown. A non-empty LbLErr_Msg is the shared error signal that blocks validation, saving and
' closing. TimerDL re-runs the limit checks and shakes the error label; Flag_ReadyDL and
' printableStartTime decide when validation runs at all.
Imports System.ComponentModel

Public Class FrmDataLoggerParameters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set True by TextBox_TextChanged only when the box it checked is numeric and inside its
    ''' range. TimerDL_Tick reads it to decide whether to check the next box in its chain.
    ''' </summary>
    Friend Flag_CheckValidLimits As Boolean = False
    ''' <summary>
    ''' These allowed ranges keep 10000 until Load replaces them with values from Master_M_Form. If
    ''' the file read fails, Load exits first, but Flag_ReadyDL then stays False, so no check uses
    ''' the default.
    ''' </summary>
    Dim fLog_MinWgt_Min As Single = 10000
    Dim fLog_MinWgt_Max As Single = 10000
    Dim fLog_MaxWgt_Min As Single = 10000
    Dim fLog_MaxWgt_Max As Single = 10000
    Dim fGraph_MinWgt_Min As Single = 10000
    Dim fGraph_MinWgt_Max As Single = 10000
    Dim fGraph_MaxWgt_Min As Single = 10000
    Dim fGraph_MaxWgt_Max As Single = 10000

    ''' <summary>
    ''' GetTickCount value taken when a save starts. While it is non-zero, TextBox_TextChanged skips
    ''' validation; TimerDL_Tick sets it back to 0 once more than 5000 ms have passed.
    ''' </summary>
    Dim printableStartTime As Integer = 0
    ''' <summary>
    ''' Left of the error label as laid out, captured in Load before any shaking, so TimerDL can
    ''' move the label 2 px either side of it and back.
    ''' </summary>
    Dim StartLbLErr_Msg_Left As Integer
    ''' <summary>
    ''' While this is 0, the next TimerDL tick runs the full chain of limit checks. Each tick that
    ''' reaches the increment moves it past 0.
    ''' </summary>
    Dim TimerDLCounter As Integer = 0
    Dim iFocus_Tab_index As Integer
    Dim Flag_Ready As Boolean
    ''' <summary>
    ''' Flag_Ready is set once the file read succeeds. Flag_ReadyDL is set only at the end of Load,
    ''' and every validation path tests it, so the boxes filled during Load raise no errors.
    ''' </summary>
    Dim Flag_ReadyDL As Boolean

    ''' <summary>
    ''' Set by the IN and OUT radio clicks and cleared by the next TimerDDLL tick, so the work in
    ''' that tick runs once per click.
    ''' </summary>
    Dim Flag_RB_LOG2 As Boolean = False
    Dim mSender As Object
    Public toolTip1 As ToolTip = New ToolTip()
    ''' <summary>
    ''' Reset to False on each close attempt. It becomes True only when the user chooses 'No' on the
    ''' close prompt and the form stays open.
    ''' </summary>
    Friend SomeDataLoggerParam_incorrect As Boolean


    Private Sub FrmDataLoggerParameters_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Closed is not raised while Closing cancels, so Closing re-enables this menu item itself
        ' before hiding the form.
        Master_M_Form.MenuDataLoggerParam.Enabled = True
    End Sub

    Private Sub FrmDataLoggerParameters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Units As String

        ' Both flags are cleared first, so the TextChanged events raised by filling the boxes
        ' below return without validating.
        Flag_Ready = False
        Flag_ReadyDL = False
        Units = LbLErr_Msg.Text
        ' Taken before TimerDL starts moving the label.
        StartLbLErr_Msg_Left = LbLErr_Msg.Left
        TimerDLCounter = 0

        ' On a failed read the form shows without values, Flag_ReadyDL stays False and TimerDL is
        ' not started.
        If Master_M_Form.Read_Data_Logger_Parameters_From_file() = False Then Exit Sub

        toolTip1 = New ToolTip()


        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 100
        toolTip1.ReshowDelay = 50
        toolTip1.ShowAlways = True

        Flag_Ready = True

        TxtGraphMaxWgt.Text = Master_M_Form.TxtGraphMaxWgt_Text
        TxtGraphMinWgt.Text = Master_M_Form.TxtGraphMinWgt_Text
        TxtWgtSamplingRate_sec.Text = Master_M_Form.TxtSamplingRate_sec_Text
        txtLogMax.Text = Master_M_Form.TxtLog_MaxWgt_Text
        txtLogMin.Text = Master_M_Form.TxtLog_MinWgt_Text

        txtTemperatureSumpFactor.Text = Master_M_Form.sTemperatureSumpFactor


        ' CSng throws on text that is not a number, so each range string from the master form must
        ' hold a number.
        fLog_MinWgt_Max = CSng(Master_M_Form.TxtLog_MinWgt_Max)
        fLog_MinWgt_Min = CSng(Master_M_Form.TxtLog_MinWgt_Min)
        fLog_MaxWgt_Max = CSng(Master_M_Form.TxtLog_MaxWgt_Max)
        fLog_MaxWgt_Min = CSng(Master_M_Form.TxtLog_MaxWgt_Min)
        fGraph_MaxWgt_Min = CSng(Master_M_Form.TxtGraphMaxWgt_Text_Min)
        fGraph_MaxWgt_Max = CSng(Master_M_Form.TxtGraphMaxWgt_Text_Max)
        fGraph_MinWgt_Min = CSng(Master_M_Form.TxtGraphMinWgt_Text_Min)
        fGraph_MinWgt_Max = CSng(Master_M_Form.TxtGraphMinWgt_Text_Max)

        Units = Master_M_Form.lblUnitNameWGT.Text
        GrWeight_Limits.Text = "Graph Weight Limits (" & Units & ")"

        RB_Log_ALL.Text = "No"
        RB_Log_IN.Text = "When Weight Inside Range"
        RB_Log_OUT.Text = "When Weight Outside Range"
        GrLoggingWeightLimits.Text = "Mark data in log file by '<<<'"

        ' 1 marks samples inside the log range, 2 marks samples outside it, and 3 marks nothing
        ' and hides the range box. Any other value leaves all three radio buttons unchecked.
        Select Case Master_M_Form.iSelectedRange
            Case 1
                RB_Log_IN.Checked = True
            Case 2
                RB_Log_OUT.Checked = True
            Case 3
                RB_Log_ALL.Checked = True
                Show_Hide_Log_Wgt_limits(False)
        End Select
        ' The stored flag is read as a number; only 1 ticks the box. SetLog_AlsoTemperature then
        ' shows or hides the temperature controls to match.
        If CDbl(Master_M_Form.sLog_Also_Temperature) = 1 Then
            chkLog_AlsoTemperature.Checked = True
        Else : chkLog_AlsoTemperature.Checked = False
        End If
        Call SetLog_AlsoTemperature(chkLog_AlsoTemperature.Checked)
        toolTip1.SetToolTip(RB_Log_ALL, "Never mark lines in the log file.")

        Dim message As String

        message = "When a sample is WITHIN the range on the right," & vbLf + ChrW(13) + " add ‘<<<’ in line’s end in the log file."
        toolTip1.SetToolTip(RB_Log_IN, message)
        message = "When a sample is BEYOND the range on the right," & vbLf + ChrW(13) + " add ‘<<<’ in line’s end in the log file."
        toolTip1.SetToolTip(RB_Log_OUT, message)

        ' Saving stays disabled until an edit or radio click enables it again.
        Call Do_btnSave2fileDLconfig_Enabled(False)
        Flag_ReadyDL = True

        ' With the counter at 0, the first timer tick runs the whole limit check on the loaded
        ' values.
        TimerDLCounter = 0
        TimerDL.Enabled = True

    End Sub

    Sub Save_Data_Logger_Parameters(ByVal Sender As Object)


        ' Nothing is saved while an error is shown or while the graph and log ranges are out of
        ' order (see Is_printable).
        If LbLErr_Msg.Text <> "" Then Exit Sub

        ' Clearing the stamp lets validation run again even if an earlier save's 5000 ms window is
        ' still open.
        printableStartTime = 0
        If Is_printable() = False Then Exit Sub

        Master_M_Form.TxtGraphMaxWgt_Text = TxtGraphMaxWgt.Text
        Master_M_Form.TxtGraphMinWgt_Text = TxtGraphMinWgt.Text
        Master_M_Form.TxtSamplingRate_sec_Text = TxtWgtSamplingRate_sec.Text
        Master_M_Form.sTemperatureSumpFactor = txtTemperatureSumpFactor.Text
        Master_M_Form.TxtLog_MaxWgt_Text = txtLogMax.Text
        Master_M_Form.TxtLog_MinWgt_Text = txtLogMin.Text


        ' This copies the radio choice to iSelectedRange with the same 1, 2, 3 mapping that Load
        ' reads.
        If RB_Log_IN.Checked = True Then
            Master_M_Form.iSelectedRange = 1
        ElseIf RB_Log_OUT.Checked = True Then
            Master_M_Form.iSelectedRange = 2
        ElseIf RB_Log_ALL.Checked = True Then
            Master_M_Form.iSelectedRange = 3
        Else : Call DoStop()
        End If

        ' From here until TimerDL clears the stamp, text changes are not validated. GrSave turns
        ' green and is repainted before the pause, so the user sees the save happen.
        printableStartTime = GetTickCount()
        GrSave.BackColor = Color.Green
        GrSave.Refresh()
        Me.Refresh()
        Call Delay(111)

        Master_M_Form.Save_Data_Logger_Parameters()
        GrSave.BackColor = System.Drawing.SystemColors.Control
        GrSave.Refresh()
        ' After saving, the button stays disabled until the next edit re-enables it.
        Call Do_btnSave2fileDLconfig_Enabled(False)
        Me.Refresh()

    End Sub

    Private Sub TxtGraphMaxWgt__TextChanged(ByVal sender As Object)
        If Flag_ReadyDL = False Then Exit Sub

    End Sub

    Private Sub TxtGraphMaxWgt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtGraphMaxWgt.TextChanged
        ' Every box handler routes into TextBox_TextChanged with the range for that box. The graph
        ' boxes use the limits cached in Load.
        TextBox_TextChanged(sender, fGraph_MaxWgt_Min, fGraph_MaxWgt_Max)
    End Sub

    ''' <summary>
    ''' Returns 0 when the value is valid or when no check ran (an error is already shown, or Load
    ''' has not finished). It returns -11 for non-numeric text and -22 for a value outside [fMin,
    ''' fMax]; both ends are allowed. For example, fMin 0.1, fMax 60, format "0.00" and text 75 give
    ''' "Value out of range: [0.10, 60.00]." and -22.
    ''' </summary>
    Public Function Valid_Test(ByVal sender As Object, ByVal fMin As Single, ByVal fMax As Single, ByVal Limits_Format As String) As Integer

        Dim fValue As Single = 0
        Dim Txt As String
        Dim MSG_MAX As String
        Dim MSG_MIN As String

        Txt = sender.Text
        Valid_Test = 0

        If LbLErr_Msg.Text <> "" Then Exit Function
        If Flag_ReadyDL = False Then Exit Function

        MSG_MAX = fMax.ToString(Limits_Format)
        MSG_MIN = fMin.ToString(Limits_Format)

        If IsNumeric2(Txt) = False Then
            LbLErr_Msg.Text = "Invalid Data"
            Valid_Test = -11
        Else
            fValue = Convert.ToSingle(Txt)
            If fValue <= fMax And fValue >= fMin Then
                LbLErr_Msg.Text = ""
            Else : LbLErr_Msg.Text = "Value out of range: [" + MSG_MIN + ", " + MSG_MAX + "]."
                Valid_Test = -22
            End If
        End If

        ' On error, mode "RB" also disables the radio buttons. The sender is re-enabled and
        ' focused afterwards, so the bad box is the only one left to edit.
        If LbLErr_Msg.Text <> "" Then
            Call Do_Disable_txt_btn(False, "RB")
            LbLErr_Msg.Visible = True
            sender.Forecolor = Color.Red
        Else
            Call Do_Disable_txt_btn(True, "")
            sender.Forecolor = Color.Black
        End If

        sender.Enabled = True
        sender.Focus()
        LbLErr_Msg.Refresh()

    End Function

    ''' <summary>
    ''' FT enables or disables the weight and log boxes, the temperature checkbox and the save
    ''' button together. txtTemperatureSumpFactor is not touched. The radio buttons follow FT only
    ''' when mode is exactly "RB"; any other mode, including " ", keeps them enabled.
    ''' </summary>
    Sub Do_Disable_txt_btn(ByVal FT As Boolean, ByVal mode As String)
        Dim FT1 As Boolean

        TxtGraphMaxWgt.Enabled = FT
        TxtGraphMinWgt.Enabled = FT

        TxtWgtSamplingRate_sec.Enabled = FT
        txtLogMax.Enabled = FT
        txtLogMin.Enabled = FT
        chkLog_AlsoTemperature.Enabled = FT
        Call Do_btnSave2fileDLconfig_Enabled(FT)

        FT1 = FT
        If mode <> "RB" Then FT1 = True
        RB_Log_ALL.Enabled = FT1
        RB_Log_IN.Enabled = FT1
        RB_Log_OUT.Enabled = FT1

    End Sub

    Private Sub TxtGraphMinWgt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtGraphMinWgt.TextChanged
        TextBox_TextChanged(sender, fGraph_MinWgt_Min, fGraph_MinWgt_Max)
    End Sub

    Private Sub TxtGraphMinWgt__TextChanged(ByVal sender As Object)
        If Flag_ReadyDL = False Then Exit Sub

    End Sub

    Sub TxtSamplingRateSec__TextChanged(ByVal sender As Object)
        Dim iol As Integer

        Call Do_Update_TempSampRate()
        ' The temperature label is refreshed before the range test, so it changes even when the
        ' new rate is rejected.
        iol = Valid_Test(sender, CSng(Master_M_Form.TxtSamplingRate_sec_Text_Min), CSng(Master_M_Form.TxtSamplingRate_sec_Text_Max), "0.00")
        If iol < 0 Then Exit Sub

        GrSamplingRate.Width = GrLoggingWeightLimits.Width

    End Sub

    Private Sub TxtSamplingRate_sec_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtWgtSamplingRate_sec.TextChanged
        ' Unlike the weight boxes, the sampling rate range is read from Master_M_Form on every
        ' change instead of from cached fields.
        TextBox_TextChanged(sender, CSng(Master_M_Form.TxtSamplingRate_sec_Text_Min), CSng(Master_M_Form.TxtSamplingRate_sec_Text_Max))
    End Sub

    Private Sub txtLogMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogMax.TextChanged
        TextBox_TextChanged(sender, fLog_MaxWgt_Min, fLog_MaxWgt_Max)

    End Sub

    Private Sub txtLogMax__TextChanged(ByVal sender As Object)
        If Flag_ReadyDL = False Then Exit Sub

    End Sub

    Private Sub txtLogMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogMin.TextChanged
        TextBox_TextChanged(sender, fLog_MinWgt_Min, fLog_MinWgt_Max)

    End Sub

    Private Sub txtLogMin__TextChanged(ByVal sender As Object)
        If Flag_ReadyDL = False Then Exit Sub

    End Sub

    Private Sub RB_Log_ALL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Log_ALL.Click
        Master_M_Form.iSelectedRange = 3
        Show_Hide_Log_Wgt_limits(False)
        Call Do_btnSave2fileDLconfig_Enabled(True)
        ' A yellow sampling-rate box marks an error set by TextBox_TextChanged; that error is
        ' kept, and any other message is cleared before the range order is rechecked.
        If TxtWgtSamplingRate_sec.BackColor.Equals(Color.Yellow) = False Then LbLErr_Msg.Text = ""
        If Is_printable() = False Then Exit Sub

    End Sub

    Private Sub RB_Log_IN_Click2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Log_IN.Click
        Master_M_Form.iSelectedRange = 1
        Show_Hide_Log_Wgt_limits(True)

        Flag_RB_LOG2 = True
        ' The log range is shown again here; the follow-up work runs in the next TimerDDLL tick,
        ' after the click has been handled.
        TimerDDLL.Enabled = True

    End Sub


    Private Sub RB_Log_OUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Log_OUT.Click
        Flag_RB_LOG2 = True
        Master_M_Form.iSelectedRange = 2
        Show_Hide_Log_Wgt_limits(True)

        TimerDDLL.Enabled = True
    End Sub

    Sub Show_Hide_Log_Wgt_limits(ByVal FT As Boolean)

        GrLogRange.Visible = FT

    End Sub

    ''' <summary>
    ''' Shows how often temperature is sampled: the weight interval in seconds times the factor. For
    ''' example, 0.5 s times 4 gives "2.0 ". Nothing changes unless the rate is numeric and non-zero
    ''' and the factor is numeric and at least 1.
    ''' </summary>
    Sub Do_Update_TempSampRate()
        Dim iolM As Integer
        Dim RateCPU_TempSamp As Single


        If Flag_Ready = False Then Exit Sub

        If LbLErr_Msg.Text <> "" Then

        End If
        If IsNumeric2(TxtWgtSamplingRate_sec.Text) Then
            ' A zero rate exits before Do_TemperatureSumpFactor_Min, which divides by the rate.
            If CSng(TxtWgtSamplingRate_sec.Text) = 0 Then

                Exit Sub

            End If

            If IsNumeric2(txtTemperatureSumpFactor.Text) Then
                RateCPU_TempSamp = CSng(txtTemperatureSumpFactor.Text)
                If RateCPU_TempSamp >= 1 Then

                    LbLWeightSamples.AutoSize = False

                    RateCPU_TempSamp = CSng(TxtWgtSamplingRate_sec.Text) * CSng(txtTemperatureSumpFactor.Text)

                    Call Do_TemperatureSumpFactor_Min()
                    ' A factor below the minimum needed for a product of at least 1 s raises the
                    ' master form's correction flag.
                    If CSng(txtTemperatureSumpFactor.Text) < CDbl(Master_M_Form.sTemperatureSumpFactor_Min) Then Master_M_Form.Flag_Correct_TemperaratureFactor = True

                    If RateCPU_TempSamp >= 1 Then

                        If chkLog_AlsoTemperature.CheckState = CheckState.Checked Then

                            LbLTemperatureSumpRate.Visible = True

                            LbLUnitSec.Visible = True

                            LbLWeightSamples.Text = "weight samples = "

                            Call Do_TemperatureSumpFactor_Min()

                            LbLTemperatureSumpRate.Text = Format(RateCPU_TempSamp, "0.0") + " "
                            LbLTemperatureSumpRate.Refresh()
                            Me.Refresh()

                            ' The unit label is placed just right of the rate label. The group,
                            ' and if needed the form, is then widened with a 15 px margin to fit
                            ' it.
                            LbLUnitSec.Left = LbLTemperatureSumpRate.Left + LbLTemperatureSumpRate.Width

                            GrSamplingRate.Width = LbLUnitSec.Left + LbLUnitSec.Width + 15
                            If Me.Width < GrSamplingRate.Width + GrSamplingRate.Left + 15 _
                            Then Me.Width = GrSamplingRate.Width + GrSamplingRate.Left + 15
                        End If

                    Else
                        ' When the product is under 1 s, the temperature rate and unit labels are
                        ' hidden.
                        LbLWeightSamples.Text = "weight samples "

                        LbLTemperatureSumpRate.Visible = False

                        LbLUnitSec.Visible = False
                    End If
                End If
            End If
        End If

        ' DoEvents lets pending paint messages run, so the moved labels show before returning.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Same calculation as Do_Update_TempSampRate, with three differences: it also needs
    ''' Flag_ReadyDL, it shows the rate whether or not the temperature checkbox is ticked, and it
    ''' never sets the correction flag.
    ''' </summary>
    Sub Do_Update_TempSampRate1()

        Dim iolM As Integer
        Dim RateCPU_TempSamp As Single


        If Flag_Ready = False Then Exit Sub
        If Flag_ReadyDL = False Then Exit Sub
        If LbLErr_Msg.Text <> "" Then

        End If

        If IsNumeric2(TxtWgtSamplingRate_sec.Text) Then
            If CSng(TxtWgtSamplingRate_sec.Text) = 0 Then Exit Sub

            If IsNumeric2(txtTemperatureSumpFactor.Text) Then

                RateCPU_TempSamp = CSng(txtTemperatureSumpFactor.Text)
                If RateCPU_TempSamp >= 1 Then

                    LbLWeightSamples.AutoSize = False
                    RateCPU_TempSamp = CSng(TxtWgtSamplingRate_sec.Text) * CSng(txtTemperatureSumpFactor.Text)
                    Call Do_TemperatureSumpFactor_Min()
                    If RateCPU_TempSamp >= 1 Then

                        LbLTemperatureSumpRate.Visible = True
                        LbLUnitSec.Visible = True
                        LbLWeightSamples.Text = "weight samples = "

                        Call Do_TemperatureSumpFactor_Min()
                        LbLTemperatureSumpRate.Text = Format(RateCPU_TempSamp, "0.0") + " "
                        LbLTemperatureSumpRate.Refresh()
                        Me.Refresh()

                        LbLUnitSec.Left = LbLTemperatureSumpRate.Left + LbLTemperatureSumpRate.Width

                        GrSamplingRate.Width = LbLUnitSec.Left + LbLUnitSec.Width + 15
                        If Me.Width < GrSamplingRate.Width + GrSamplingRate.Left + 15 Then Me.Width = GrSamplingRate.Width + GrSamplingRate.Left + 15

                    Else
                        LbLWeightSamples.Text = "weight samples "

                        LbLTemperatureSumpRate.Visible = False

                        LbLUnitSec.Visible = False
                    End If
                End If
            End If
        End If

        Application.DoEvents()

    End Sub

    Private Sub txtTemperatureSumpFactor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTemperatureSumpFactor.TextChanged

    End Sub

    ''' <summary>
    ''' Returns True only when both boxes are visible and numeric, no error is already shown, and
    ''' the pair is in order. With "&lt;=" that means txtMax is greater than txtMin; with "&lt;" it
    ''' means txtMax is at least txtMin. The early exits also return False but post no message. For
    ''' a bad pair, for example min 50 and max 40 with "&lt;=", both boxes turn yellow and red and
    ''' the label reads "&lt;min label&gt;(50) &gt;= &lt;max label&gt; (40)".
    ''' </summary>
    Friend Function TxtMax_Less_txtMin(ByVal LbLMin_Text As String, ByVal txtMin As TextBox, ByVal Less_OR_EQ As String, ByVal LbLMax_Text As String, ByVal txtMax As TextBox) As Boolean
        Dim OK_LessThan As Boolean

        TxtMax_Less_txtMin = False
        If txtMax.Visible = False Then Exit Function
        If txtMin.Visible = False Then Exit Function

        Dim mLH As String = txtMax.Text
        If Not IsNumeric2(mLH) Then Exit Function

        mLH = txtMin.Text
        If Not IsNumeric2(mLH) Then Exit Function

        If LbLErr_Msg.Text <> "" Then Exit Function

        If Less_OR_EQ.Trim = "<=" Then
            OK_LessThan = CSng(txtMax.Text) <= CSng(txtMin.Text)
            ' The operator is flipped only for the message, which states the violated order from
            ' txtMin's side.
            Less_OR_EQ = ">="
        Else
            OK_LessThan = CSng(txtMax.Text) < CSng(txtMin.Text)
            Less_OR_EQ = ">"
        End If

        If OK_LessThan = True Then
            Call Do_Disable_txt_btn(False, "")
            txtMax.BackColor = Color.Yellow
            txtMin.BackColor = Color.Yellow
            txtMax.ForeColor = Color.Red
            txtMin.ForeColor = Color.Red
            LbLErr_Msg.ForeColor = Color.Red
            LbLErr_Msg.Text = LbLMin_Text & "(" & txtMin.Text & ") " & Less_OR_EQ & " " & LbLMax_Text & " (" & txtMax.Text & ")"
            LbLErr_Msg.Visible = True
            TxtMax_Less_txtMin = False
        Else
            Call Do_Disable_txt_btn(True, "")
            txtMax.BackColor = Color.White
            txtMin.BackColor = Color.White
            txtMax.ForeColor = Color.Black
            txtMin.ForeColor = Color.Black
            LbLErr_Msg.Text = ""
            TxtMax_Less_txtMin = True
        End If

        ' Do_Disable_txt_btn(False) above disabled these boxes too. Re-enabling both leaves the
        ' offending pair editable.
        txtMax.Enabled = True
        txtMin.Enabled = True

    End Function


    ''' <summary>
    ''' The form is never closed. Cancel ends as True and the form is hidden, so the same instance
    ''' and its values are reused on the next open; 'No' on the error prompt keeps it shown.
    ''' </summary>
    Private Sub FrmDataLoggerParameters_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim r As DialogResult

        ' The master form's save runs before the check; the box values are copied to it only by
        ' Save_Data_Logger_Parameters on this form.
        Call Master_M_Form.Save_Data_Logger_Parameters()
        If LbLErr_Msg.Text <> "" Then
            e.Cancel = True
            Master_M_Form.FlagDataLoggerParameters_Closing2 = True
        End If

        SomeDataLoggerParam_incorrect = False
        ' Cancel follows the master flag, which is set above when an error is shown and may also
        ' be set by the master form.
        e.Cancel = Master_M_Form.FlagDataLoggerParameters_Closing2
        If Master_M_Form.FlagDataLoggerParameters_Closing2 = True Then
            r = MessageBox.Show( _
            "Some Data Logger parameters are incorrect." + vbLf + ChrW(13) + "Click 'No' to correct or 'Yes' to exit (leaving last saved parameters).", _
            "Error", _
            MessageBoxButtons.YesNo, _
             MessageBoxIcon.Information, _
             MessageBoxDefaultButton.Button2 _
            )

            If r = Windows.Forms.DialogResult.Yes Then
                Master_M_Form.FlagDataLoggerParameters_Closing2 = False
                e.Cancel = Master_M_Form.FlagDataLoggerParameters_Closing2
                e.Cancel = True
            Else
                ' sender is this form. When it is enabled, the close is cancelled and the method
                ' returns before the hide below, so the user can correct the values.
                mSender = sender
                If mSender.Enabled = True Then
                    e.Cancel = True
                    mSender.Focus()
                    SomeDataLoggerParam_incorrect = True
                    Master_M_Form.FlagDataLoggerParameters_Closing2 = False
                    Exit Sub

                Else
                    Call DoStop()
                End If

            End If
        End If

        ' Every path that reaches here cancels the close and hides the form instead.
        e.Cancel = True
        Me.Hide()
        Master_M_Form.MenuDataLoggerParam.Enabled = True

        Call Master_M_Form.Save_Data_Logger_Parameters()

    End Sub


    Private Sub TxtGraphMaxWgt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtGraphMaxWgt.LostFocus

    End Sub

    Private Sub TxtGraphMinWgt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtGraphMinWgt.LostFocus

    End Sub

    Private Sub TxtSamplingRate_sec_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtWgtSamplingRate_sec.LostFocus

    End Sub

    Private Sub txtTemperatureSumpFactor_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTemperatureSumpFactor.LostFocus

    End Sub

    Private Sub chkLog_AlsoTemperature_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLog_AlsoTemperature.Click

        If chkLog_AlsoTemperature.Checked = True Then
            ' Turning temperature logging on resets the layout and then recomputes the rate label.
            ' Turning it off only hides the controls.
            Master_M_Form.sLog_Also_Temperature = 1
            SetLog_AlsoTemperature(True)
            Call Do_Update_TempSampRate()
        Else
            Master_M_Form.sLog_Also_Temperature = 0
            SetLog_AlsoTemperature(False)
        End If

    End Sub

    Sub SetLog_AlsoTemperature(ByVal FT As Boolean)

        LbLTemperatureSumpRate.Visible = FT

        LbLUnitSec.Visible = FT

        txtTemperatureSumpFactor.Visible = FT

        LbLWeightSamples.Visible = FT
        LbLTemperatureEach.Visible = FT

        ' Realigning to the logging group undoes any widening done by Do_Update_TempSampRate.
        GrSamplingRate.Left = GrLoggingWeightLimits.Left
        GrSamplingRate.Width = GrLoggingWeightLimits.Width

    End Sub

    ''' <summary>
    ''' Stores in the master form the smallest whole factor that makes rate times factor at least 1
    ''' s. For a rate under 1 s this is 1/rate rounded up, with a 0.0001 tolerance for near-whole
    ''' results: 0.3 s gives 3.33, so 4; 0.25 s gives exactly 4. Callers must ensure the rate text
    ''' is numeric and non-zero.
    ''' </summary>
    Sub Do_TemperatureSumpFactor_Min()
        Dim iol As Integer
        Dim kStr As String
        Dim dValue As Single
        Dim Value_Time As Single

        Value_Time = CSng(TxtWgtSamplingRate_sec.Text)
        If Value_Time < 1 Then
            dValue = 1 / Value_Time

            ' Assigning to Integer rounds to nearest; it does not truncate. When it rounds up (0.6
            ' s gives 1.67, so 2), the difference is negative and iol is kept. Otherwise 1 is
            ' added.
            iol = 1 / Value_Time

            If dValue - iol < 0.0001 Then
                dValue = iol

            Else : dValue = iol + 1
            End If

        Else : dValue = 1 / Value_Time

        End If

        ' For rates of 1 s or more, 1/rate is at most 1. The one-decimal string then rounds to 0
        ' or 1: 5 s gives "0.2", so 0; 1.25 s gives "0.8", so 1.
        Master_M_Form.sTemperatureSumpFactor_Min = CInt(dValue.ToString("0.0"))


    End Sub

    Private Sub txtLogMax_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogMax.EnabledChanged
        Dim b1 As Boolean

        b1 = txtLogMax.Enabled

    End Sub

    Private Sub TimerDDLL_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDDLL.Tick

        If Flag_RB_LOG2 Then TxtGraphMaxWgt__TextChanged(TxtGraphMaxWgt)
        If Flag_RB_LOG2 Then txtLogMax__TextChanged(txtLogMax)
        If Flag_RB_LOG2 Then txtLogMin__TextChanged(txtLogMin)
        If Flag_RB_LOG2 Then TxtGraphMinWgt__TextChanged(TxtGraphMaxWgt)
        ' Clearing the flag here makes the calls above run once per radio click, even though the
        ' timer keeps ticking.
        Flag_RB_LOG2 = False
        If LbLErr_Msg.Text <> "" Then
            ' While an error is shown, an even Left is moved right and back and ends unchanged,
            ' and an odd Left ends 1 px smaller. For example, 101 becomes 100.
            If LbLErr_Msg.Left Mod 2 = 0 Then LbLErr_Msg.Left += 1
            LbLErr_Msg.Left -= 1
        End If

    End Sub

    Private Sub btnSave2fileDLconfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave2fileDLconfig.Click
        Call Save_Data_Logger_Parameters(Nothing)
    End Sub

    Private Sub LbLErr_Msg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbLErr_Msg.TextChanged
        Dim Msg As String

        Msg = LbLErr_Msg.Text

        If Flag_ReadyDL = False Then
            Exit Sub
        End If

        If Msg = "" Then


            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Shared range check for the text boxes. Both ends of [Min, Max] are allowed. It is skipped
    ''' before Load finishes and for 5000 ms after a save. The outcome goes to
    ''' Flag_CheckValidLimits, the shared error label and the box colour, and TimerDL is enabled
    ''' whatever the result.
    ''' </summary>
    Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal Min As Single, ByVal Max As Single)
        Dim txtValue As String
        Dim fValue As Single
        Dim sErr As String

        If Flag_ReadyDL = False Then Exit Sub

        If printableStartTime <> 0 Then Exit Sub

        txtValue = sender.Text
        fValue = 0
        ' Cleared first, so any path except the in-range one leaves it False for TimerDL_Tick.
        Flag_CheckValidLimits = False

        If IsNumeric2(txtValue) Then
            fValue = CSng(txtValue)
            If Min <= fValue And fValue <= Max Then
                LbLErr_Msg.Text = ""
                LbLErr_Msg.BackColor = BackColor
                sender.BackColor = Color.White
                Call Do_Disable_txt_btn(True, " ")
                TimerDL.Enabled = True
                Flag_CheckValidLimits = True
            Else
                ' The limits are inserted with their default number-to-text conversion. For
                ' example, Min 0, Max 500 and text 600 give "Value out of range [0, 500]".
                sErr = "Value out of range [MIN, MAX]".Replace("MIN", Min)
                LbLErr_Msg.Text = sErr.Replace("MAX", Max)

                LbLErr_Msg.BackColor = Color.Yellow
                sender.BackColor = LbLErr_Msg.BackColor
                ' Mode " " disables the other inputs but keeps the radio buttons enabled.
                Call Do_Disable_txt_btn(False, " ")
                TimerDL.Enabled = True
            End If

        Else
            LbLErr_Msg.Text = "Invalid Data"
            LbLErr_Msg.BackColor = Color.Yellow

            Call Do_Disable_txt_btn(False, " ")
            TimerDL.Enabled = True
            sender.BackColor = LbLErr_Msg.BackColor
        End If

        sender.enabled = True
        sender.Focus()

    End Sub

    Private Sub TimerDL_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDL.Tick
        If Flag_CheckValidLimits Then

        End If
        If printableStartTime <> 0 Then
            ' This closes the no-validation window opened when Save_Data_Logger_Parameters stamped
            ' the time.
            If GetTickCount() - printableStartTime > 5000 Then printableStartTime = 0
        End If

        ' The full check runs only while the counter is 0. The min box is checked only if its max
        ' passed. A failing graph max or min exits before the increment, so that pair is checked
        ' again on each 1000 ms tick.
        If TimerDLCounter = 0 Then
            Call TextBox_TextChanged(TxtGraphMaxWgt, fGraph_MaxWgt_Min, fGraph_MaxWgt_Max)
            If Flag_CheckValidLimits Then
                Call TextBox_TextChanged(TxtGraphMinWgt, fGraph_MinWgt_Min, fGraph_MinWgt_Max)
                TimerDLCounter = 0
            End If
            If Flag_CheckValidLimits = False Then Exit Sub
            ' A failing log max leaves Flag_CheckValidLimits False, so the log min check is
            ' skipped and control falls through to the increment.
            Call TextBox_TextChanged(txtLogMax, fLog_MaxWgt_Min, fLog_MaxWgt_Max)
            If Flag_CheckValidLimits Then
                Call TextBox_TextChanged(txtLogMin, fLog_MinWgt_Min, fLog_MinWgt_Max)
                TimerDLCounter = 0
                If Flag_CheckValidLimits = False Then Exit Sub
            End If
        End If

        ' After the first pass that reaches this line, the counter stays above 0 unless Load runs
        ' again. From then on, ticks only disable saving once and animate the label.
        TimerDLCounter += 1
        If TimerDLCounter = 1 Then
            Call Do_btnSave2fileDLconfig_Enabled(False)
        End If

        ' While an error is shown, the label alternates each tick: red and 2 px right on even
        ' counts, black and 2 px left on odd counts.
        If LbLErr_Msg.Text <> "" Then
            If TimerDLCounter Mod 2 = 0 Then
                LbLErr_Msg.ForeColor = Color.Red
                LbLErr_Msg.Left = StartLbLErr_Msg_Left + 2
            Else
                LbLErr_Msg.Left = StartLbLErr_Msg_Left - 2
                LbLErr_Msg.ForeColor = Color.Black
            End If
        End If

    End Sub
    ''' <summary>
    ''' Checks that the graph max is above the graph min. With marking off, that is enough and
    ''' saving is enabled. Otherwise the log range must also be in order and lie inside the graph
    ''' range; its ends may equal the graph limits. For example, graph 0..100 with log 20..80
    ''' passes, while log max 120 fails the third check.
    ''' </summary>
    Function Is_printable() As Boolean

        If TxtMax_Less_txtMin(LbLMinWgt.Text, TxtGraphMinWgt, "<=", LbLMaxWgt.Text, TxtGraphMaxWgt) = False Then Return False

        If RB_Log_ALL.Checked = True Then
            LbLErr_Msg.Text = ""
            Call Do_btnSave2fileDLconfig_Enabled(True)
            Return True
        End If

        If TxtMax_Less_txtMin(LbLLogMin.Text, txtLogMin, "<=", LbLLogMax.Text, txtLogMax) = False Then Return False


        If TxtMax_Less_txtMin(LbLLogMax.Text, txtLogMax, "<", LbLMaxWgt.Text, TxtGraphMaxWgt) = False Then Return False

        If TxtMax_Less_txtMin(LbLMinWgt.Text, TxtGraphMinWgt, "<", LbLLogMin.Text, txtLogMin) = False Then Return False

        Return True

    End Function

    Sub Do_btnSave2fileDLconfig_Enabled(ByVal FT As Boolean)
        Call Do_Button_Enabled(btnSave2fileDLconfig, FT)
        ' The final assignment leaves btnSave2fileDLconfig.Enabled equal to FT after the helper
        ' call.
        btnSave2fileDLconfig.Enabled = FT
    End Sub

End Class
