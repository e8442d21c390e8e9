' Tracks edits to the board-parameter text boxes of FrmTORLATOS and sends changed values to the
' board over the serial link. TextChanged handlers pass each box's range and last-read value to
' Txt_box_Changed. That function colours the box, sets Data1_are_changed_Flag and adjusts
' ProgressBar_max. The save helpers later compare the text with the old value or the box colour,
' then write a command string ending in a carriage return through Write_LCIC_WIM or
' Write_LCIC_WIM4. Test_1st_Char reads the first character of a board reply and, with
' sCard_version, picks the measuring mode that Exit_From_XXX_mode should leave; Get_Param40 and
' Read_Param40 map parameter 40 to and from radio buttons and a check box.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Threading

Imports SDMan
IMPORTS NineRays.Win.Widgets
Imports Microsoft.Win32

Imports TORLATO.PrintIt
Imports TORLATO.CommonMessages
Imports COMport_DirectUSB

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shows the "data not changed" message when a recorded click lands on the disabled save
    ''' button, and otherwise clears the click flag and hides the message. It returns early when all
    ''' three change flags are True, because the combined flag is their And.
    ''' </summary>
    Public Sub Show_data_not_changed()
        If Not User_Clicked_on_Form_Flag Then Exit Sub
        Data_are_changed_Flag = Data1_are_changed_Flag And Data2_are_changed_Flag And DataD_are_changed_Flag
        If Data_are_changed_Flag Then Exit Sub
        If btnSaveToBoard.Enabled = False Then
            ' Hit test on the stored cursor point: the bottom edge is excluded but the right edge
            ' is included, so with Top 100 and Height 30, rows 100 to 129 count. The text is
            ' filled in only when the label is empty, so an existing error stays shown.
            If Cursor_Y >= btnSaveToBoard.Top And Cursor_Y < (btnSaveToBoard.Top + btnSaveToBoard.Height) Then
                If Cursor_X >= btnSaveToBoard.Left And Cursor_X <= (btnSaveToBoard.Left + btnSaveToBoard.Width) Then
                    If lblErrMessage.Text = "" Then lblErrMessage.Text = cData_not_changed
                    lblErrMessage.Visible = True
                    Exit Sub
                End If
            End If
            ' Reached only when the button is disabled and the click missed it.
            User_Clicked_on_Form_Flag = False
            lblErrMessage.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Each click on the form refreshes the password timeout before the check, so clicking keeps
    ''' the parameter lock open.
    ''' </summary>
    Private Sub FrmLCIC_WIM_FILTERS_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.Click
        ParamLockPW.Update_PW_Timeout()
        Show_data_not_changed()
    End Sub
    ''' <summary>
    ''' Returns False (0) when the stored cursor point is on the save button and True (1) otherwise,
    ''' using the same edge rules as Show_data_not_changed: bottom edge excluded, right edge
    ''' included.
    ''' </summary>
    Private Function Cursor_out_of_Button() As Boolean
        If Cursor_Y >= btnSaveToBoard.Top And Cursor_Y < (btnSaveToBoard.Top + btnSaveToBoard.Height) Then
            If Cursor_X >= btnSaveToBoard.Left And Cursor_X <= (btnSaveToBoard.Left + btnSaveToBoard.Width) Then
                Return 0
            Else
                Return 1
            End If
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Range check for a board reply. A non-numeric reply, a failed conversion or a value outside
    ''' the inclusive Min..Max range sets i_Filter to 100 and returns True. An in-range value is
    ''' kept in i_Filter and the function ends without a Return, giving False. Example: "250" with
    ''' 0..200 gives 100 and True; "150" gives 150 and False.
    ''' </summary>
    Private Function Read_Filters_Test(ByRef i_Filter As Integer, ByVal i_Filter_Min As Integer, _
                                           ByVal i_Filter_Max As Integer, ByVal s_Response As String) As Boolean
        If IsNumeric2(s_Response) Then
            Try
                i_Filter = CInt(s_Response)
            Catch ex As Exception
                i_Filter = 100
                Return 1
            End Try

            If i_Filter < i_Filter_Min Then
                i_Filter = 100
                Return 1
            End If

            If i_Filter > i_Filter_Max Then
                i_Filter = 100
                Return 1
            End If
        Else
            i_Filter = 100
            Return 1
        End If
    End Function

    Private Sub If_Param_is_New_Then_Save_to_Board(ByVal txtBox As TextBox, ByVal iOld_param As Integer, ByVal W_Command As String)
        Dim dParam As Double
        Dim iNewParam As Integer
        Dim sReadAfterSAVE As String

        ' The index is everything after the first character of W_Command, so "W12" gives 12. This
        ' conversion is outside the Try, so a tail that is not a number raises to the caller.
        Dim iParam_Index = CInt(W_Command.Substring(1))

        Try
            If IsNumeric2(txtBox.Text) Then
                ' Text goes through Double and is rounded by CInt, which rounds halves to even:
                ' "12.5" sends 12 and "13.5" sends 14. The command is W_Command, then the rounded
                ' value, then a carriage return.
                dParam = CDbl(txtBox.Text)
                iNewParam = CInt(dParam)
                ' Save_all_parameters_Flag2 forces the write even when the value is unchanged.
                ' Only this branch marks the index in bReadAfterSave_Flag for a later read-back.
                If iNewParam <> iOld_param Or Save_all_parameters_Flag2 Then
                    txtBox.BackColor = Color.Green
                    Write_LCIC_WIM(W_Command & iNewParam.ToString("0") & vbCr, LBLWork, "0", sReadAfterSAVE)

                    bReadAfterSave_Flag(iParam_Index) = 1

                    Thread.Sleep(cSR200)
                Else
                    ' An unchanged value is still written when the box is yellow, and the box
                    ' turns white again only if the board gave a non-empty reply. Non-numeric text
                    ' writes nothing, and any exception in the Try is swallowed.
                    If txtBox.BackColor.Equals(Color.Yellow) Or Save_all_parameters_Flag2 Then ' change color to green before save new value
                        txtBox.BackColor = Color.Green
                        Write_LCIC_WIM(W_Command & iNewParam.ToString("0") & vbCr, LBLWork, "0", sReadAfterSAVE)

                        Thread.Sleep(cSR200)
                        If sReadAfterSAVE <> "" Then txtBox.BackColor = Color.White
                    End If
                End If
            Else

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' fNewParam starts as the old value. When the box shows cDefaultValueBackColor or
    ''' Save_all_parameters_Flag is set, it becomes the typed value minus 1, so the comparison fails
    ''' and the value is written. Example: typed 2.5 with old value 2.5 and the default colour gives
    ''' 1.5, so "2.5000" is sent after W_Command.
    ''' </summary>
    Public Sub If_fParam_is_New_Then_Save_to_Board4(ByVal txtBox As TextBox, ByVal fOld_param As Single, ByVal W_Command As String, ByVal pbProgressBAR As System.Windows.Forms.ProgressBar)
        Dim fParam As Single
        Dim fNewParam As Single
        Dim sReadAfterSAVE As String


        Dim iParam_Index As Integer

        If IsNumeric2(txtBox.Text) Then
            fParam = Convert.ToSingle(txtBox.Text)
            fNewParam = fOld_param
            If txtBox.BackColor.Equals(cDefaultValueBackColor) Then fNewParam = fParam - 1
            If Save_all_parameters_Flag Then fNewParam = fParam - 1
            If fParam = fNewParam And Not Save_all_parameters_Flag2 Then
            Else
                txtBox.BackColor = Color.Green ' change color to green before save new value

                Write_LCIC_WIM4(W_Command & fParam.ToString("0.0000") & vbCr, LBLWork, "0", sReadAfterSAVE)

                ' The index is read from the second character up to the first carriage return in
                ' W_Command; Convert.ToInt32 accepts the trailing CR as white space, so "W40" &
                ' vbCr gives 40. Without a CR past the second position, the index stays 0 and flag
                ' 0 is set.
                Dim iStart_indx As Integer = W_Command.IndexOf(vbCr)
                If iStart_indx > 1 Then iParam_Index = Convert.ToInt32(W_Command.Substring(1, iStart_indx))
                bReadAfterSave_Flag(iParam_Index) = 1

                ' The bar only advances while a full step still leaves room below Maximum: with
                ' Maximum 100 and step 10, 85 goes to 95 and then stays there.
                If pbProgressBAR.Maximum - dPBval > pbProgressBAR.Value Then pbProgressBAR.Value += dPBval
                Thread.Sleep(iProgressBAR_Save_Delay)
            End If
        Else
            ' Non-numeric text goes to DoStop instead of writing.
            DoStop()
        End If
    End Sub

    ''' <summary>
    ''' Same forcing rule as the Board4 variant, but keyed on a yellow box. It writes through
    ''' Write_LCIC_WIM with four decimals, colours the box green after the write, and sets no
    ''' read-back flag or progress.
    ''' </summary>
    Public Sub If_fParam_is_New_Then_Save_to_Board(ByVal txtBox As TextBox, ByVal fOld_param As Single, ByVal W_Command As String)
        Dim dParam As Single
        Dim dNewParam As Single
        Dim sReadAfterSAVE As String
        If IsNumeric2(txtBox.Text) Then
            dParam = Convert.ToSingle(txtBox.Text)

            dNewParam = fOld_param
            If txtBox.BackColor.Equals(Color.Yellow) Then dNewParam = dParam - 1
            If Save_all_parameters_Flag Then dNewParam = dParam - 1

            If dParam = dNewParam And Not Save_all_parameters_Flag2 Then
            Else
                Write_LCIC_WIM(W_Command & dParam.ToString("0.0000") & vbCr, LBLWork, "0", sReadAfterSAVE)

                txtBox.BackColor = Color.Green ' change color to green before save new value
                ' The seconds box and txtFill_Timeout share a colour, so both show the saved
                ' state.
                If txtBox.Name = "txtFill_Timeout_sec" Then txtFill_Timeout.BackColor = txtBox.BackColor
                Thread.Sleep(cSR200)

            End If
        Else
            DoStop()
        End If
    End Sub
    ''' <summary>
    ''' Shared TextChanged logic. It returns False without doing anything while AddressChanged_Flag
    ''' is set or before the form is activated. The Tag value "Yellow" or "White" selects the
    ''' colours restored when the text returns to OldValue; "Yellow" also shows the default-value
    ''' message.
    ''' </summary>
    Public Function Txt_box_Changed(ByVal sender As Object, ByVal Min As Single, ByVal max As Single, _
                                    ByVal OldValue As Single) As Boolean
        If AddressChanged_Flag Then Exit Function
        If Not Activated_form_Flag Then Exit Function
        Dim bRes As Boolean

        ParamLockPW.Update_PW_Timeout()
        If sender.Tag Is "Yellow" Then
            StartSender_BackColor = Color.Yellow
            StartSender_ForeColor = Color.Red
            lblErrMessage.Text = sDefaultValueMessage
            lblErrMessage.Visible = True
        ElseIf sender.Tag Is "White" Then
            StartSender_BackColor = Color.White
            StartSender_ForeColor = Color.Black
        End If
        Dim sNewValue As String
        Dim sSTR As String
        Dim fNewValue As Single
        Do
            ' txt_Test checks the text against Min..max. A valid value that differs from OldValue
            ' paints the box light gray and sets Data1_are_changed_Flag. The tooltip shows the old
            ' value when sOld_Value_flag is set for giCurChan.
            If txt_Test(sender, Min, max) Then
                sNewValue = sender.text

                If sNewValue = "" Then Continue Do
                fNewValue = Convert.ToSingle(sNewValue) ' this value from text box
                Dim fpValue As Single
                fpValue = fNewValue
                ' The gray colour is read before repainting, so ProgressBar_max counts each box
                ' once. Example: with old value 4, typing 5 and then 6 adds 10 only on the 5, and
                ' typing 4 back takes the 10 off.
                Dim bWasChanged As Boolean = sender.backcolor.Equals(Color.LightGray)
                If fpValue <> OldValue Then
                    sender.backcolor = Color.LightGray
                    sender.Forecolor = Color.Black
                    Data1_are_changed_Flag = True
                    If sOld_Value_flag(giCurChan) Then
                        sSTR = gsOld_Value & CStr(OldValue)
                    Else
                        sSTR = cData_not_changed
                    End If
                    ' Each changed field adds 10 to the progress maximum once, and a return to the old
                    ' value takes 10 off.
                    If Not bWasChanged Then ProgressBar_max = ProgressBar_max + 10
                Else
                    sSTR = cData_not_changed
                    ' The flag is shared by every box handled here, so this clears it whichever
                    ' box returned to its old value.
                    Data1_are_changed_Flag = False
                    sender.backcolor = StartSender_BackColor
                    sender.Forecolor = StartSender_ForeColor
                    If bWasChanged Then ProgressBar_max = ProgressBar_max - 10
                End If
                toolTip1.SetToolTip(sender, sSTR)
                Are_data_changed()
                ErrorLoControl.ForeColor = Color.Black
                ErrorHiControl.ForeColor = Color.Black
                bRes = True
            Else
                ' Invalid text disables the save button and returns False, so callers skip their
                ' display updates.
                bRes = False
                Do_btnSaveToBord_Enabled(False)
            End If
            Exit Do
        Loop

        ' Mirrors the message to Frm_Sensors when that form exists.
        If Not Frm_Sensors Is Nothing Then
            Frm_Sensors.lblErrMessage.Text = lblErrMessage.Text
            Frm_Sensors.lblErrMessage.Visible = lblErrMessage.Visible
        End If

        ' In read-with-disabled mode, the edited box is re-enabled and given focus so typing can
        ' continue.
        If ParamLockPW.Flag_Read_Board_With_Disabled Then
            sender.Enabled = True
            sender.Focus()
        End If

        Return bRes
    End Function

    Private Sub txtThreshold_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtThreshold.TextChanged
        ' The resolution display is refreshed only for a valid entry.
        If Txt_box_Changed(sender, f_Threshold_Min, f_Threshold_Max, f_Threshold) Then _
                        ShowWeightWithResolution(sender)
    End Sub


    Private Sub txtAutoZero_TimeLimit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoZero_TimeLimit.TextChanged
        Txt_box_Changed(sender, f_AutoZero_TimeLimit_Min, _
                               f_Autozero_TimeLimit_Max, f_AutoZero_TimeLimit)
    End Sub

    Private Sub txtZeroMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZeroMin.TextChanged
        If Txt_box_Changed(sender, f_AutoZeroMin_Min, _
                                f_AutoZeroMin_Max, f_AutoZeroMin) Then ShowWeightWithResolution(sender)
    End Sub

    Private Sub txtZeroMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZeroMax.TextChanged
        If Txt_box_Changed(sender, f_AutoZeroMax_Min, _
                               f_AutoZeroMax_Max, f_AutoZeroMax) Then ShowWeightWithResolution(sender)
    End Sub
    Private Sub txtScaleWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScaleWidth.TextChanged
        If Txt_box_Changed(sender, f_ScaleWidth_Min, _
                               f_ScaleWidth_Max, f_ScaleWidth) Then ShowActualIntegration()
    End Sub

    ''' <summary>
    ''' Cross-checks the zero limits and is skipped while either box is non-numeric. Equal values
    ''' pass. A max of 5 with a min of 10 marks the sender, disables every box except the two
    ''' limits, and disables the save button.
    ''' </summary>
    Private Sub AutoTareSettingTest2(ByVal sender As Object)
        If Not Activated_form_Flag Then Exit Sub
        If Not IsNumeric2(txtZeroMax.Text) Then Exit Sub ' Prevent the value restoration after moving the speed slide 
        If Not IsNumeric2(txtZeroMin.Text) Then Exit Sub ' Prevent the value restoration after moving the speed slide 

        If Convert.ToSingle(txtZeroMax.Text) < Convert.ToSingle(txtZeroMin.Text) Then
            lblErrMessage.Visible = True
            sender.ForeColor = Color.Red
            sender.BackColor = Color.Yellow
            lblErrMessage.Text = LbLZeroMin.Text & _
                    " must be less than " & LbLZeroMax.Text
            Do_txt_enabled(False)
            txtZeroMin.Enabled = True
            txtZeroMax.Enabled = True
            Do_btnSaveToBord_Enabled(False)
        End If

    End Sub

    Private Sub txtKoeff_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKoeff.TextChanged
        Txt_box_Changed(sender, f_WIM_KOEF_Min, _
                               f_WIM_KOEF_Max, f_WIM_KOEF)
    End Sub
    ''' <summary>
    ''' Returns 3 when Card_Response lacks the first seven characters of the mode name, 0 when the
    ''' user answers No, and 1 after an exit attempt, including one that timed out. Test_1st_Char
    ''' chains further modes on 3.
    ''' </summary>
    Private Function Exit_From_XXX_mode(ByVal Card_Response As String, ByVal XXX_mode As String) As Integer
        Dim iNumBytesRead As Integer
        Dim iNumofBytes As Integer = cSR800
        Dim iDelay As Integer = cSR200
        Dim iExitTimeout As Integer = 1500
        Dim iStartProgBarVal As Integer = 150
        Dim ss As String
        Dim XXX_Small As String
        Dim sClickNo As String

        ' "Cow-mode" gives "Cow-mod", and "CW-mode" is exactly seven characters, so the mode name
        ' must be at least that long.
        XXX_Small = XXX_mode.Substring(0, 7)
        If iEnd1_or_Ignore0 = 1 Then
            sClickNo = sClickNotoEnd1
        Else
            sClickNo = sClickNotoIgnore0
        End If
        ' Per-mode exit timeout in milliseconds; a name not listed keeps 1500.
        Select Case XXX_mode
            Case "Cow-mode"
                iExitTimeout = 2300
                sMake_sure_input1 = ""
            Case "Wim-mode"
                iExitTimeout = 6000
            Case "CW-mode"
                sMake_sure_input1 = ""
                iExitTimeout = 6000
            Case "CHW-mode"
                sMake_sure_input1 = ""
                iExitTimeout = 6000
            Case "CAW-mode"
                sMake_sure_input1 = ""
                iExitTimeout = 6000

            Case "Fill-mode"
                iExitTimeout = cSR5000
                sMake_sure_input1 = ""
            Case "Liw-mode"
                iExitTimeout = cSR5000
                sMake_sure_input1 = ""

            Case "Catch-mode", "Sort-mode"
                sMake_sure_input1 = ""
                iExitTimeout = 6000
            Case "FLW-mode"
                sMake_sure_input1 = ""
                iExitTimeout = 6000
        End Select

        iStartProgBarVal = 0.1 * iExitTimeout
        If Card_Response.IndexOf(XXX_Small) > -1 Then ' Yes we in XXX mode then exit from 
            ' After the blanking in the Select, Wim-mode is the only mode whose prompt keeps
            ' sMake_sure_input1.
            If Not XXX_mode = "Wim-mode" And Not XXX_mode = "Liw-mode" Then sMake_sure_input1 = ""

            ParamLockPW.Update_PW_Timeout()
            ss = BoardIsBusyIn & vbCrLf & DoUwantToExitFrom & vbCrLf
            ss = ss.Replace("XXXXX", XXX_mode)
            ss = ss & sMake_sure_input1 & vbCrLf & _
                        sClickNo
            Dim iButton As DialogResult
            ' Flag_SaveDefaultParamExitWimMode answers Yes once without a dialog and is then
            ' cleared, so the next call asks again. The dialog defaults to No.
            If Not Flag_SaveDefaultParamExitWimMode Then
                iButton = MessageBox.Show(ss, cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                Me.Refresh()
                ParamLockPW.Update_PW_Timeout()
            Else
                iButton = DialogResult.Yes
                Flag_SaveDefaultParamExitWimMode = False
            End If

            If iButton = DialogResult.Yes Then

                ' get out from current mesure without saving answer
                Try
                    Me.Refresh()
                    F_SEL_PRT.Refresh()

                    ' "t" is sent once, then "x" is repeated until the board reports the exit,
                    ' prints an "ms=" line or echoes "x". The loop ends on one of these
                    ' replies, when the mode's exit timeout has passed or on an exception.
                    m_CommPort.WriteCOM("t")
                    Thread.Sleep(iDelay)

                    ' Elapsed time comes from the TickCount difference. A timeout leaves the loop
                    ' and still returns 1, like a confirmed exit.
                    Dim iStartTick As Integer = Environment.TickCount
                    While True
                        If Environment.TickCount - iStartTick > iExitTimeout Then
                            lblErrMessage.Visible = False
                            ProgressBar1.Visible = False
                            Exit While
                        End If
                        m_CommPort.WriteCOM("x")
                        ' With A2D_WGT_Flag set, each pass shows the wait message with the bar at
                        ' 80 of 100.
                        If A2D_WGT_Flag Then
                            lblErrMessage.Text = csRS485Please_Wait0
                            lblErrMessage.Visible = True
                            ProgressBar1.Value = 80
                            ProgressBar1.Maximum = 100
                            ProgressBar1.Visible = True
                            Me.Refresh()
                        End If

                        Thread.Sleep(iNumofBytes)
                        iNumBytesRead = m_CommPort.ReadCOM(50)
                        Thread.Sleep(150)
                        If iNumBytesRead > 0 Then
                            Card_Response = m_CommPort.InputStreamString
                            If Card_Response.IndexOf("Exit from") >= 0 Or _
                                Card_Response.IndexOf("ms=") >= 0 Or Card_Response.IndexOf("x" & vbCr) >= 0 Then
                                ' After an accepted reply, the code waits 1200 ms before clearing
                                ' the message and the bar.
                                Thread.Sleep(1200)
                                lblErrMessage.Text = ""
                                lblErrMessage.Visible = False
                                ProgressBar1.Visible = False
                                Exit While
                            Else
                                Thread.Sleep(iDelay)
                                Continue While
                            End If
                        Else
                            Thread.Sleep(iDelay)
                        End If
                    End While
                Catch ex As Exception
                    ' On an exception, the port is reopened at iBaudRateCur with 8 data bits, no
                    ' parity and one stop bit. "x" is then repeated with no time limit until "Exit
                    ' from" or "ms=" arrives; an echoed "x" is not accepted here. Read errors go
                    ' to DoStop.
                    m_CommPort.Close()
                    m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                    While True
                        m_CommPort.WriteCOM("x")
                        Thread.Sleep(iNumofBytes)
                        Try
                            iNumBytesRead = m_CommPort.ReadCOM(50)
                        Catch exx As Exception
                            DoStop()
                        End Try
                        If iNumBytesRead > 0 Then
                            Card_Response = m_CommPort.InputStreamString
                            If Card_Response.IndexOf("Exit from") >= 0 Or _
                                Card_Response.IndexOf("ms=") >= 0 Then
                                lblErrMessage.Text = ""
                                lblErrMessage.Visible = False
                                ProgressBar1.Visible = False
                                Return 1
                            Else
                                ' Steps the bar by 10 but keeps it below Maximum.
                                If ProgressBar1.Value + 10 < ProgressBar1.Maximum Then ProgressBar1.Value += 10
                                Thread.Sleep(iDelay)
                            End If
                        Else
                            If ProgressBar1.Value + 10 < ProgressBar1.Maximum Then ProgressBar1.Value += 10
                            Thread.Sleep(iDelay)
                        End If
                    End While
                End Try
                F_SEL_PRT.Refresh()
                Return 1
            Else
                Return 0
            End If
        End If
        Return 3
    End Function

    Private Sub TxtThreshold_In_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtThreshold_In.TextChanged
        Txt_box_Changed(sender, f_CowThreshold_In_Min, _
                               f_CowThreshold_In_Max, f_CowThreshold_In)
    End Sub
    Private Sub TxtThreshold_Out_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtThreshold_Out.TextChanged
        Txt_box_Changed(sender, f_CowThreshold_Out_Min, _
                               f_CowThreshold_Out_Max, f_CowThreshold_Out)
    End Sub

    Private Sub txtSampleRate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSampleRate.TextChanged
        If GrCowParam.Visible Then
            Txt_box_Changed(sender, f_CowSamplingRate_Min, _
                                f_CowSamplingRate_Max, f_CowSamplingRate)
        End If
    End Sub
    ''' <summary>
    ''' Encodes parameter 40: adds 4 for immediate results, 1 for start/end by input1 on/off, and 3
    ''' for input1 on/input2 on; start by PC adds 0. The possible sums are 0, 1, 3, 4, 5 and 7, so a
    ''' checked box with the input1/input2 option gives 7.
    ''' </summary>
    Private Function Get_Param40() As Integer
        Dim i_Param40 As Integer
        i_Param40 = 0
        If ChkGetResultsimmediately.CheckState = CheckState.Checked Then i_Param40 = i_Param40 + 4
        If RB_Starts_Ends_by_input1_on_off.Checked Then
            i_Param40 = i_Param40 + 1
        ElseIf RB_Starts_Ends_by_input1_on_input2_on.Checked Then
            i_Param40 = i_Param40 + 3
        End If
        If i_Param40 = 2 Or i_Param40 = 2 Or i_Param40 < 0 Then DoStop()
        Return i_Param40
    End Function

    ''' <summary>
    ''' Decodes i_WIM_PARAM40_D. The value 3 is tested first because it includes bit 1, so 5 selects
    ''' the input1 on/off option and checks the box. All six card/PC flags are reset, and then the
    ''' pair for the chosen mode is set to 1.
    ''' </summary>
    Private Sub Read_Param40()
        iStartByInp1on_EndByInp2onCard = 0
        iStartByInp1on_EndByInp2on_PC = 0
        iStartEnd_by_Input1_on_off_Card = 0
        iStartEnd_by_Input1_on_off_PC = 0
        iStart_by_PC_only_Card = 0
        iStart_by_PC_only_PC = 0
        If (i_WIM_PARAM40_D And 3) = 3 Then
            RB_Starts_Ends_by_input1_on_input2_on.Checked = True
            iStartByInp1on_EndByInp2onCard = 1 : iStartByInp1on_EndByInp2on_PC = 1
        ElseIf (i_WIM_PARAM40_D And 1) = 1 Then
            RB_Starts_Ends_by_input1_on_off.Checked = True
            iStartEnd_by_Input1_on_off_Card = 1 : iStartEnd_by_Input1_on_off_PC = 1
        Else
            RB_Starts_by_PC.Checked = True
            iStart_by_PC_only_Card = 1 : iStart_by_PC_only_PC = 1
        End If

        If (i_WIM_PARAM40_D And 4) = 4 Then
            ChkGetResultsimmediately.CheckState = CheckState.Checked
        Else
            ChkGetResultsimmediately.CheckState = CheckState.Unchecked
        End If
        RB_Starts_by_PC.BackColor = System.Drawing.SystemColors.Control
        RB_Starts_Ends_by_input1_on_input2_on.BackColor = System.Drawing.SystemColors.Control
        RB_Starts_Ends_by_input1_on_off.BackColor = System.Drawing.SystemColors.Control
    End Sub

    ''' <summary>
    ''' Looks at the first character of the reply: a line feed returns -10 and an exception returns
    ''' -1. An empty reply leaves ss unset and falls to Case Else. Each mode is then matched against
    ''' a prefix of sCard_version, not the reply, so sCard_version must be long enough for each
    ''' Substring.
    ''' </summary>
    Private Function Test_1st_Char(ByVal Card_Response As String) As Integer
        Dim ss As String
        Dim iRes As Integer
        If Card_Response.Length >= 1 Then
            Try
                ss = Card_Response.Substring(0, 1)
                If Asc(ss) = 10 Then Return -10
            Catch ex As Exception
                Return -1
            End Try
        End If

        Select Case ss
            Case "S" ' Try exit from Sort-mode
                iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 9), "Sort-mode")
            Case "W" ' Try exit from Wim-mode
                iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Wim-mode")
            ' Tries the C modes in order while the result is 3. Example: a version starting
            ' "CAW-mode" fails Cow, CW, Catch and CHW, then matches CAW.
            Case "C"
                ' Try exit from Cow-mode
                iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Cow-mode")
                If iRes = 3 Then
                    iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CW-mode")
                    If iRes = 3 Then
                        iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "Catch-mode")
                        If iRes = 3 Then
                            iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CHW-mode")
                            If iRes = 3 Then
                                iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CAW-mode")
                            End If
                        End If
                    End If
                End If
            Case "F" ' Try exit from Fill-mode
                ' "FLW-mode" anywhere in the version selects FLW; otherwise Fill-mode is tried.
                If sCard_version.IndexOf("FLW-mode") >= 0 Then
                    iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "FLW-mode")
                Else
                    iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 9), "Fill-mode")
                End If
            Case "L" ' and or Liw-mode yes we are in this mode
                ' A version starting "LCIC-4CH" returns 9 without any exit attempt. A "Liw" prefix
                ' tries the exit, and any other version returns -9.
                If sCard_version.Substring(0, 8) = "LCIC-4CH" Then
                    iRes = 9
                Else
                    If sCard_version.Substring(0, 3) = "Liw" Then
                        iRes = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Liw-mode")
                    Else
                        iRes = -9
                    End If
                End If
            Case Else ' No, we have another object in Wim-mode yet.
                ' For any other first character, the version is checked for "Wim-mode" starting at
                ' its third character, which needs at least ten characters. A match warns the user
                ' and calls Do_End_Application; otherwise the function returns -10.
                If sCard_version.Substring(2, 8) = "Wim-mode" Then
                    ParamLockPW.Update_PW_Timeout()
                    MessageBox.Show(BoardIsBusyIn & "Wim-mode." & vbLf & vbCr & ProgramWillTerminate, _
                                                cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ParamLockPW.Update_PW_Timeout()
                Else
                    Return -10
                End If
                Do_End_Application()
        End Select
        Return iRes
    End Function
End Class
