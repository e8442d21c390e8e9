' Handles the parameter-lock side of the main form. It reads values and the serial number from the
' board over the LCIC command link, works out the lock status from the board password, and runs
' the password dialog and its countdown. Get_ParamLock_Status calls Show__Password__Form when a
' password is needed; an OK sets status 2, records the start tick and enables
' TimerPasswordTimeout, which then shows the seconds left. All state is shared through ParamLockPW
' fields: iPARAM_LOCK_Status (1 accepted without a prompt, 2 unlocked by password, 3 locked),
' Flag_PARAM_LOCK_CORRECT_PW, and FLag_TMP_Save_Board, which Get_Right_To_Save later consumes. The
' many focus, click and popup handlers all call Update_PW_Timeout, so user activity is reported to
' one place.
Option Strict Off
Option Explicit On

Imports SDMan


Imports LanroBex.IAS600_Switch_2016


Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------
    '                     Parameters that are read from the Board at OPEN
    '---------------------------------------------------------------------------------------

#Region "Property Controls"

#End Region


    ''' <summary>
    ''' Rejects numeric text that is not a whole number before the normal range check runs, and
    ''' keeps the user on this box until the text is corrected.
    ''' </summary>
    Private Sub txtRecoveryTimeout_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRecoveryTimeout.TextChanged

        ' While AddressChanged_Flag is set, a text change is ignored completely, so neither the
        ' integer check nor the range check runs.
        If AddressChanged_Flag Then Exit Sub
        Dim sr, intPart As Single
        Dim sTxt As String
        sTxt = sender.Text
        If IsNumeric2(sTxt) Then
            sr = CSng(sTxt)
            intPart = Int(sr)
            ' Tolerance of 0.001: "12.0005" gives 12.0005 - 12 = 0.0005 and passes, while "12.5"
            ' gives 0.5 and is flagged.
            If Math.Abs(sr - intPart) > 0.001 Then
                lblErrMessage.Text = "Value should be an integer"
                lblErrMessage.Visible = True
                txtRecoveryTimeout.BackColor = Color.LightYellow
                txtRecoveryTimeout.ForeColor = Color.Red
                ' Disables saving and every text box, then re-enables and focuses only this box,
                ' so nothing else can be edited until the value is fixed.
                Do_btnSaveToBord_Enabled(False)
                Do_txt_enabled(False)
                sender.Enabled = True
                sender.Focus()
                Exit Sub
            End If
        End If


        ' Non-numeric text and whole numbers both reach here; Txt_box_Changed applies the
        ' recovery-timeout min/max limits and updates i_RecoveryTimeout.
        Txt_box_Changed(sender, i_RecoveryTimeout_Min, i_RecoveryTimeout_Max, i_RecoveryTimeout)
    End Sub

    ''' <summary>
    ''' Sends R_command through Get_Response_From_LCIC and checks that the reply starts with
    ''' R_command_number. It then returns in sResponse the text between the number and the last CR,
    ''' with '.' replaced by DecSym. txtControl's back colour shows the outcome: white for a parsed
    ''' value, yellow for the special extreme value.
    ''' </summary>
    Friend Sub Read_LCIC_WIM3(ByVal R_command As String, ByVal R_command_number As String, ByRef txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String)

        Dim iTryNumberOvf, iReadCounter, nPos, iLengthAns, kR, kE As Integer 'iReadCounter counts how many times the loops executes
        Const R_Resend_Number_MAX As Integer = 2   'only 2 loops are allowed

        ' arrAns stores replies by iTryNumberOvf. The counter stops the loop once it passes 10, so
        ' indexes stay between 0 and 11.
        Dim arrAns(15) As String

        ' Command numbers from 10 up are matched over their full length, smaller ones only against
        ' the first character of the reply. A non-numeric R_command_number throws here.
        If CDbl(R_command_number) >= 10 Then
            ' Example: "1066" gives kR = 4, so the reply must begin with "1066"; "5" gives kR = 1,
            ' so only the first character is compared.
            kR = R_command_number.Length
        Else
            kR = 1
        End If
        iTryNumberOvf = 0
        ' The outer loop runs a single time. Every retry goes back through READ_AGAIN3, and every
        ' finish leaves the inner loop with Exit Do.
        Do
READ_AGAIN3:
            sResponse = ""
            Do
                ' If no response arrives, control drops to the Exit Do below, and sResponse keeps
                ' whatever text the call left in it.
                If Get_Response_From_LCIC((R_command), 25, sResponse) Then
                    iLengthAns = sResponse.Length
                    If sResponse.Substring(0, kR) = R_command_number Then
                        '--------------------------------Find last before <CR> "e"  and  check format "e-00X"<CR>
                        kE = sResponse.LastIndexOf(vbCr)
                        nPos = sResponse.LastIndexOf("e")
                        ' The code requires an 'e' exactly four characters before the CR, which is
                        ' a sign plus two exponent digits. Example: "1066 1.5e+03"+CR has CR at 12
                        ' and 'e' at 8, so it is accepted.
                        If nPos = kE - 4 Then

                            GoTo CHK_overflow4

                        Else
                            ' A reply containing the text of the most negative Double marks the
                            ' control yellow and ends the read, with sResponse left as the raw
                            ' reply.
                            If sResponse.IndexOf("-1.797693e+308") > 0 Then
                                txtControl.BackColor = Color.Yellow
                                Exit Do
                            End If
                            ' Any other badly formatted reply is re-read after 10 ms. After more
                            ' than 10 such replies a diagnostic message is shown and parsing goes
                            ' ahead anyway.
                            iTryNumberOvf = iTryNumberOvf + 1
                            If iTryNumberOvf > 10 Then
                                MessageBox.Show("kE <> kR - 4 " & nPos & " " & kE - 4, "", MessageBoxButtons.OK)
                                GoTo CHK_overflow4
                            End If
                            Delay(10)
                            GoTo READ_AGAIN3
                        End If
CHK_overflow4:
                        ' kE > kR means there is room for a value after the command number.
                        ' Otherwise the reply is stored in arrAns and read again, until the
                        ' counter passes 10.
                        If kE > kR Then GoTo CHKoverflow5
ALRIGHT4:
                        arrAns(iTryNumberOvf) = sResponse
                        iTryNumberOvf = iTryNumberOvf + 1
                        If iTryNumberOvf > 10 Then
                            MessageBox.Show("LastCRcounter " & iTryNumberOvf, "", MessageBoxButtons.OK) ' for debugging
                            Exit Do
                        Else
                            Delay(10)
                            GoTo READ_AGAIN3
                        End If

CHKoverflow5:
                        ' Skips the separator after the number and stops before the CR. Example:
                        ' kR = 4, kE = 12 gives Substring(5, 7) = "1.5e+03".
                        sResponse = sResponse.Substring(kR + 1, kE - 1 - kR)
                        If sResponse.IndexOf(".") > 0 Then
                            If DecSym <> "." Then
                                ' The value is converted to the local decimal symbol, so that
                                ' later numeric conversions in this culture read it correctly.
                                sResponse = sResponse.Replace(".", DecSym)
                            End If
                        End If
                        txtControl.BackColor = Color.White
                        Exit Do
                    Else
                        ' When the reply belongs to another command, the code waits 100 ms and
                        ' pumps UI messages before reading again. With R_Resend_Number_MAX = 2
                        ' this allows at most three reads.
                        System.Threading.Thread.Sleep(100)
                        Application.DoEvents()
                        iReadCounter = iReadCounter + 1                       'iReadCounter=iReadCounter+1 means iReadCounter++
                        If iReadCounter <= R_Resend_Number_MAX Then GoTo READ_AGAIN3
                    End If
                End If

                Exit Do
            Loop
        Loop While False

    End Sub

    ''' <summary>
    ''' Reads the serial number as up to four words, using command numbers 1066 to 1069 and the
    ''' matching R commands prepared by Init_SerialNumber_R_Command. It then has ParamLockPW build
    ''' the text form from those words.
    ''' </summary>
    Private Sub Get_Serial_Number()

        ParamLockPW.Init_SerialNumber_R_Command()
        Dim iCalibPosition As Integer
        Dim sResponse As String
        Dim iSerial_Number_length As Byte
        Dim s As String = "1"
        Dim i_Calib_Speed As Double
        iCalibPosition = 0
        ' The loop stops after position 3, or earlier once a reply converts to 0. Positions that
        ' are not read keep whatever values they held before.
        While CDbl(s) <> 0 And iCalibPosition <= 3
            Read_LCIC_WIM3(ParamLockPW.iCalib_SerialNumberR(iCalibPosition), CStr(1066 + iCalibPosition), LBLWork, "0", sResponse)
            s = sResponse 'This is only in case of Error - returns Speed=0
            If IsNumeric2(sResponse) Then i_Calib_Speed = CDbl(sResponse) Else i_Calib_Speed = 6250335
            ' A non-numeric reply, or one whose magnitude is above 16777215 (the largest 24-bit
            ' unsigned value), is stored as the fixed 6250335.
            If Math.Abs(i_Calib_Speed) > 16777215 Then
                ParamLockPW.iCalib_SerialNumber(iCalibPosition) = 6250335
            Else
                If IsNumeric2(s) Then
                    ' With Option Strict Off, the numeric value is converted back to a string
                    ' here, so the next loop test can run CDbl on it again.
                    s = i_Calib_Speed
                Else
                    s = 6250335
                End If
                ParamLockPW.iCalib_SerialNumber(iCalibPosition) = CLng(s)
            End If
            iCalibPosition = iCalibPosition + 1
        End While

        ParamLockPW.txtSerialNumber__Text = ParamLockPW.Get_SerialNumber_From_Int32_Array()
        ParamLockPW.LbLSerialNumberD__Text = ParamLockPW.txtSerialNumber__Text
        iSerial_Number_length = CByte(ParamLockPW.LbLSerialNumberD__Text.Length)
        ' The length test comes first so that Substring(0, 5) cannot fail on a shorter text. A
        ' value that starts with five underscores triggers the warning.
        If iSerial_Number_length > 4 Then
            If ParamLockPW.LbLSerialNumberD__Text.Substring(0, 5) = "_____" Then
                MessageBox.Show("Controller Serial Number is not set.", CommonMessages.cAttention & " for Contoso staff!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a new password dialog with OK disabled and a three-part explanation, then shows it
    ''' modally and returns its result.
    ''' </summary>
    Function Show_Password_Form() As DialogResult
        ParamLockPW.frm_Password_DialogResult = Nothing
        ParamLockPW.frm_Password = New FrmPassword
        ParamLockPW.frm_Password.btnOK_Password.Enabled = False
        ParamLockPW.frm_Password.LbLPW_msg.Text = "The controller is locked." & vbNewLine
        ParamLockPW.frm_Password.LbLPW_msg.Text = ParamLockPW.frm_Password.LbLPW_msg.Text & "Currently, you are authorized only to read (view) the parameters, but not to change them." & vbNewLine

        ParamLockPW.frm_Password.LbLPW_msg.Text = ParamLockPW.frm_Password.LbLPW_msg.Text & "However, if you do want to change them, please enter the password and click 'OK'."

        Dim dr As DialogResult = ParamLockPW.frm_Password.ShowDialog()
        ' If the dialog already stored a result in frm_Password_DialogResult, that result wins.
        ' Only when the field is still Nothing, which for this enum is DialogResult.None, is the
        ' ShowDialog return value used.
        If ParamLockPW.frm_Password_DialogResult = Nothing Then ParamLockPW.frm_Password_DialogResult = dr
        Return ParamLockPW.frm_Password_DialogResult

    End Function

    Private Sub TimerPasswordTimeout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPasswordTimeout.Tick
        ' A nonzero start tick means a password session is running. Show__Password__Form sets it
        ' to 0 when the password is rejected.
        If ParamLockPW.iStartTimeCurrentPassword Then
            Dim s As String
            Dim delta_ms As Integer

            delta_ms = ParamLockPW.iCurrentPasswordTimeout - (GetTickCount() - ParamLockPW.iStartTimeCurrentPassword)
            ' Remaining milliseconds become rounded seconds. Example: a timeout of 300000 ms with
            ' 120400 ms elapsed leaves 179600 ms, which is shown as 180.
            delta_ms = CInt(0.001 * delta_ms)

            ' After expiry the display stays at 0, Flag_Msg_NO is set, and the stored start tick
            ' moves 1000 ms later on each such tick.
            If delta_ms < 0 Then
                ParamLockPW.iStartTimeCurrentPassword = ParamLockPW.iStartTimeCurrentPassword + 1000
                delta_ms = 0
                ParamLockPW.Flag_Msg_NO = True
            End If
            s = CommonMessages.LbLTimeoutMessage_Text
            ' The "XXXXX" placeholder in the message template is replaced with the number of
            ' seconds.
            s = CommonMessages.LbLTimeoutMessage_Text.Replace("XXXXX", delta_ms)
            LbLTimeoutMessage.Text = s

            ' Moves the label between two neighbouring x positions on alternate ticks, for example
            ' 120 to 121 and back to 120.
            If LbLTimeoutMessage.Left Mod 2 = 0 Then
                LbLTimeoutMessage.Left = LbLTimeoutMessage.Left + 1
            Else
                LbLTimeoutMessage.Left = LbLTimeoutMessage.Left - 1
            End If
        Else
            'ParamLock is off
        End If

    End Sub

    ''' <summary>
    ''' Opening this menu counts as user activity for the password timeout. The popup, focus and
    ''' click handlers that follow do the same for their own controls.
    ''' </summary>
    Private Sub MenuTools_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTools.Popup
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub MenuSelectBaudRate_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSelectBaudRate.Popup
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub txtAutoZero_TimeLimit_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoZero_TimeLimit.GotFocus
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub MenuSamplingRate_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSamplingRate.Popup
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub Menu_USB_port_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_USB_port.Popup
        ' Records which port menu was opened last, either "USB" or "SCI", in Flag_Sampling_Rate.
        Flag_Sampling_Rate = "USB"
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub Menu_SCI_port_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_SCI_port.Popup
        Flag_Sampling_Rate = "SCI"
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub MenuSetpoints_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSetpoints.Popup
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtZeroMin_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZeroMin.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtZeroMax_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZeroMax.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtThreshold_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtThreshold.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtStartNoise_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartNoise.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtWim_Timeout_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWim_Timeout.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtSpeedCorrectionFactor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpeedCorrectionFactor.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtScaleWidth_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScaleWidth.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtMaxSpeed_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxSpeed.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub TxtIntegration_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtIntegration.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtKoeff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKoeff.Click
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtAverZeroTime_ms_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAverZeroTime_ms.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtDecimator_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtFilter1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter1.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtFilter2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtInput3_ZT_sec_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput3_ZT_sec.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtRecoveryTimeout_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRecoveryTimeout.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub

    Private Sub txtResetInp4Time_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResetInp4Time.GotFocus
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub txtExpectedSpeed_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExpectedSpeed.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtTime_Limit_ms_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTime_Limit_ms.TextChanged
        ' Range is 1 to cMax_Start_WgtAuto_Timeout_ms. When Txt_box_Changed returns True,
        ' ValueShouldBeAnInteger is applied to this box.
        If Txt_box_Changed(sender, 1, cMax_Start_WgtAuto_Timeout_ms, fStart_WgtAuto_Timeout_ms) Then ValueShouldBeAnInteger(txtTime_Limit_ms)

    End Sub


    Private Sub txtTime_Limit_ms_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTime_Limit_ms.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtMainReadings_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMainReadings.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub TimerMenu_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerMenu.Tick

        ' One-shot timer: it turns itself off on its first tick.
        TimerMenu.Enabled = False

    End Sub


    ''' <summary>
    ''' Asks the user to confirm a baud-rate change chosen from the menu item passed as sender. The
    ''' item is kept in BaudRateSender only when the answer is Yes.
    ''' </summary>
    Private Sub Check_menu_Baudrate(ByVal sender As Object)
        Dim RR As DialogResult
        Dim s As String
        Me.Refresh()
        ParamLockPW.Update_PW_Timeout()


        ' A pending default-baud-rate request is accepted without asking. The flag is cleared so
        ' that only one change skips the prompt.
        If Flag_Default_baudrate Then
            ' YES
            RR = DialogResult.Yes
            Flag_Default_baudrate = False
        Else
            s = CommonMessages.sNewBaudRate_WarningLeft & " " & CommonMessages.sNewBaudRate_WarningRight
            ' The "XXXXX" in the warning is replaced with the menu item's text, for example
            ' "57600".
            s = s.Replace("XXXXX", sender.Text)


            ' The default button is No, so pressing Enter keeps the current baud rate.
            RR = MessageBox.Show(s, CommonMessages.cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            ParamLockPW.Update_PW_Timeout()
        End If
        Me.Refresh()


        If RR = System.Windows.Forms.DialogResult.Yes Then
            New_baudRate_Flag = True
            ' When the password is correct, a board save is marked as pending; Get_Right_To_Save
            ' acts on that flag later.
            If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then ParamLockPW.FLag_TMP_Save_Board = True
        Else
            Exit Sub
        End If
        ' MenuBR_Enabled later uses this item to keep the selected rate checked and not
        ' selectable.
        BaudRateSender = sender

    End Sub

    ''' <summary>
    ''' Sets the Checked state of all five baud-rate menu items together.
    ''' </summary>
    Sub MenuBR_Checked(ByVal FT As Boolean)
        MenuBR19200.Checked = FT
        MenuBR28800.Checked = FT
        MenuBR38400.Checked = FT
        MenuBR57600.Checked = FT
        MenuBR115200.Checked = FT
    End Sub

    ''' <summary>
    ''' Sets Enabled on all five baud-rate items, then checks and disables the remembered
    ''' BaudRateSender. Any error there, such as no item having been chosen yet, goes to the Stop
    ''' statement.
    ''' </summary>
    Sub MenuBR_Enabled(ByVal FT As Boolean)
        MenuBR19200.Enabled = FT
        MenuBR28800.Enabled = FT
        MenuBR38400.Enabled = FT
        MenuBR57600.Enabled = FT
        MenuBR115200.Enabled = FT
        Try
            BaudRateSender.Checked = True
            BaudRateSender.Enabled = False
        Catch ex As Exception
            Stop
        End Try

    End Sub


    ''' <summary>
    ''' Reads the parameter-lock password from the board and decides the lock state. An empty reply
    ''' leaves the state unchanged.
    ''' </summary>
    Sub Get_ParamLock_Status()

        ParamLockPW.txtNewPassWord_Text = ParamLockPW.Get_PARAM_LOCK_PW_From_board()
        ParamLockPW.sCurrentBoardPassWord = ParamLockPW.txtNewPassWord_Text
        If ParamLockPW.txtNewPassWord_Text = "" Then Exit Sub
        Select Case ParamLockPW.txtNewPassWord_Text
            ' Either of these two fixed replies gives status 1, meaning editing is allowed without
            ' a prompt.
            Case "_____", "PATUAH"      'Accept Param LOCK
                ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True
                ParamLockPW.iPARAM_LOCK_Status = 1


            ' An "InvalidPassword" reply gives status 3, locked, without showing the dialog.
            Case "InvalidPassword"
                ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
                ParamLockPW.iPARAM_LOCK_Status = 3

            Case Else
                ' Any other password requires the user to enter it before editing is allowed.
                Show__Password__Form()
                Master_M_Form.Refresh()
        End Select


    End Sub

    Sub Show__Password__Form()
        ' Starts out locked and with editing disabled before the dialog opens, so a cancelled or
        ' closed dialog leaves the form read-only.
        ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
        Dim dr As DialogResult
        ParamLockPW.iPARAM_LOCK_Status = 3

        Do_txt_enabled(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
        Do_btnSaveToBord_Enabled(False)


        dr = Show_Password_Form()
        Select Case dr

            ' vbOK has the same value as DialogResult.OK. Only OK unlocks, setting status 2 and
            ' starting the countdown from the current tick.
            Case vbOK

                ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True '1=OK
                ParamLockPW.iStartTimeCurrentPassword = GetTickCount()
                ParamLockPW.iPARAM_LOCK_Status = 2
                TimerPasswordTimeout.Enabled = True
                lblErrMessage.Text = ""
            Case Else
                ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
                ' A start tick of 0 makes TimerPasswordTimeout_Tick do nothing, even if the timer
                ' were running.
                ParamLockPW.iStartTimeCurrentPassword = 0
                ParamLockPW.iPARAM_LOCK_Status = 3
                TimerPasswordTimeout.Enabled = False
        End Select

    End Sub

    Private Sub cbxInput3Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxInput3xStatus.SelectedIndexChanged
        Dim Input3_Param As Integer
        ' CInt throws if the combo text is not numeric. Values from 0 to 2 are copied into
        ' txtInput3Status, and any other value calls DoStop.
        Input3_Param = CInt(cbxInput3xStatus.Text)
        ParamLockPW.Update_PW_Timeout()
        If Input3_Param >= 0 And Input3_Param <= 2 Then
            txtInput3Status.Text = Input3_Param
            Are_data_changed()
        Else
            DoStop()
        End If


        Do_Input3_Status_toolTip(Input3_Param)

    End Sub

    Private Sub txtInput3Status_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInput3Status.TextChanged

        ParamLockPW.Update_PW_Timeout()
        'iInputStatus = Input3_Param, only 2 Bits[0,1]=0,1,2,3,; [2,3]=nextPosition
        Txt_box_Changed(sender, i_Input3Status_Min, i_Input3Status_Max, i_Input3Status)

        ' The combo copies the text box's back colour, so it shows the same validation state that
        ' Txt_box_Changed gave the box.
        cbxInput3xStatus.BackColor = txtInput3Status.BackColor

    End Sub

    ''' <summary>
    ''' Builds one tooltip for each Input3 mode plus a combined text with all three. The combo shows
    ''' the selected mode's tooltip, and LbLInput3Mode shows the combined one.
    ''' </summary>
    Sub Do_Input3_Status_toolTip(ByVal iInput3_Param As Integer)
        Dim sToolTip3x0, sToolTip3x1, sToolTip3x2, sTTT As String
        sToolTip3x0 = TooltipsSettings.gToolTip3Text0 & vbLf & vbCr
        sToolTip3x1 = TooltipsSettings.gToolTipText1a & vbLf & vbCr
        sToolTip3x1 = sToolTip3x1 & TooltipsSettings.gToolTipText1b & vbLf & vbCr
        sToolTip3x2 = TooltipsSettings.gToolTipText2a & vbLf & vbCr
        sToolTip3x2 = sToolTip3x2 & TooltipsSettings.gToolTipText2b & vbLf & vbCr
        Dim sTT3_All As String = sToolTip3x0 & vbLf & vbCr
        sTT3_All = sTT3_All & sToolTip3x1 & vbLf & vbCr
        sTT3_All = sTT3_All & sToolTip3x2

        Select Case iInput3_Param
            Case 0
                sTTT = sToolTip3x0
            Case 1
                sTTT = sToolTip3x1
            Case 2
                sTTT = sToolTip3x2
        End Select
        toolTip1.SetToolTip(cbxInput3xStatus, sTTT)
        toolTip1.SetToolTip(LbLInput3Mode, sTT3_All)

    End Sub


    Private Sub cbxInput3Status_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput3xStatus.Click
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub cbxInput3Status_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput3xStatus.DoubleClick

        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub cbxInput3Status_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput3xStatus.DropDown

        ParamLockPW.Update_PW_Timeout()


    End Sub


    Private Sub cbxInput3Status_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxInput3xStatus.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub

    Private Sub cbxInput3Status_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles cbxInput3xStatus.DragOver
        ParamLockPW.Update_PW_Timeout()

    End Sub

    Sub ChkWiMmodeStartByReset___Click()
        ' Does nothing until the form has been activated, so setup code that changes the check box
        ' does not mark the data as changed.
        If Not Activated_form_Flag Then Exit Sub

        ParamLockPW.Update_PW_Timeout()
        Show_how_starts_vehicle()
        toolTip_Big.SetToolTip(ChkWiMmodeStartByReset, sTTT_AfterBoardReset_runs)

        ' When the PC value differs from the board value, the box turns grey and
        ' Data1_are_changed_Flag is set. When they match, the colour and the flag are reset.
        If i_WiMStartByReSet_PC <> i_WIMStartByReSet_BRD Then
            Me.ChkWiMmodeStartByReset.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else
            Data1_are_changed_Flag = False
            ChkWiMmodeStartByReset.BackColor = Me.BackColor
        End If
        Are_data_changed()
        Switch_T_Mode_Interface()
        Exit Sub


    End Sub

    ''' <summary>
    ''' Each click shows the warning and forces the box back to Checked, so the user cannot clear it
    ''' from here.
    ''' </summary>
    Private Sub ChkWiMmodeStartByReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkWiMmodeStartByReset.Click
        Dim s As String
        s = Messages.msgbxBoardRunWimModeByReset1 & vbNewLine
        s = s & Messages.msgbxBoardRunWimModeByReset2 & vbNewLine
        ' The check box caption is placed between typographic single quotes (U+2018 and U+2019).
        s = s & ChrW(&H2018) & ChkWiMmodeStartByReset.Text & ChrW(&H2019) & vbNewLine
        s = s & Messages.msgbxBoardRunWimModeByReset4 & vbNewLine
        MessageBox.Show(s, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ChkWiMmodeStartByReset.Checked = True


        Exit Sub
    End Sub


    ''' <summary>
    ''' Returns True only when the file exists and its first line equals a fixed phrase. A missing
    ''' file, a read error or any other text gives False.
    ''' </summary>
    Private Function Allow_Find_Board_Using_AppL() As Boolean
        Dim FileNumber As Integer
        Dim sFile As String
        Dim sWord As String

        ' The relative path is resolved from the process's current directory, not from the
        ' executable's folder.
        sFile = "..\Serial_Number.txt"
        FileNumber = FreeFile()
        If System.IO.File.Exists(sFile) Then
            Try 'Check if file is on the disk
                FileOpen(FileNumber, sFile, OpenMode.Input, OpenAccess.Default, OpenShare.Default)

                sWord = LineInput(FileNumber)

                If sWord = "Jane Roe from Contoso" Then
                    FileClose(FileNumber)
                    Allow_Find_Board_Using_AppL = True
                    Exit Function
                Else
                    FileClose(FileNumber)
                    Allow_Find_Board_Using_AppL = False
                End If
            Catch ex As Exception
                FileClose(FileNumber)
                Allow_Find_Board_Using_AppL = False
            End Try
        Else
            Allow_Find_Board_Using_AppL = False
        End If

    End Function


    ''' <summary>
    ''' Runs only when a board save is pending. For boards flagged as predating the parameter lock,
    ''' it just clears the flag.
    ''' </summary>
    Sub Get_Right_To_Save()
        Dim iTmp As Integer
        Dim sTmp As String
        If Not ParamLockPW.FLag_TMP_Save_Board Then Exit Sub 'Parameters where not changed.

        If ParamLockPW.FLag_Version_Before_Param_Locked Then
            ParamLockPW.FLag_TMP_Save_Board = False
            Exit Sub
        End If

        ' When unlocked (status 2), the code sends "{" until the reply contains "{"+CR, and only
        ' then clears the pending flag. In any other status the flag stays set.
        If ParamLockPW.iPARAM_LOCK_Status = 2 Then

LOOP1:
            Do_High_Speed_LCIC_WIM_Command("{", sTmp)
            If sTmp.IndexOf("{" & vbCr) >= 0 Then GoTo Read_OK

            iTmp = iTmp + 1
            ' Delays grow by 10 ms per attempt: 10, 20, up to 90 ms. The tenth failed attempt
            ' shows a restart message and ends the application.
            If iTmp < 10 Then
                Delay(iTmp * 10)
            Else
                MessageBox.Show(CommonMessages.PleaseRestartTheBoard, CommonMessages.sCOMMproblem1, MessageBoxButtons.OK)
                Do_End_Application()
                Exit Sub
            End If

            GoTo LOOP1
Read_OK:
            ParamLockPW.FLag_TMP_Save_Board = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the success message once. It also arms the ErrMessage timer with cSR10000 as the
    ''' duration, so that TemporaryErrMsg can hide the message later.
    ''' </summary>
    Public Sub Operation_completed_successfully()
        If Flag_Default_paparm_Operation_completed_successfully Then
            lblErrMessage.Text = csOperation_completed_successfully
            lblErrMessage.Visible = True
            lblErrMessage.Refresh()

            ErrMessageDuration_ms = cSR10000
            ErrMessageStartTime = GetTickCount()
            Flag_Default_paparm_Operation_completed_successfully = False
        End If
    End Sub

    Public Sub TemporaryErrMsg(ByVal Duration_ms As Integer)

        ' A start time of 0 means no timed message is showing. Example: start 50000, now 60500 and
        ' a duration of 10000 give an elapsed 10500, which is more than 10000, so the label is
        ' cleared.
        If ErrMessageStartTime Then
            If (GetTickCount() - ErrMessageStartTime) > Duration_ms Then
                lblErrMessage.Text = ""
                lblErrMessage.Visible = False
                ErrMessageStartTime = 0
            End If
        End If

    End Sub

    Public Sub Show_Password_window_by_CtrL_P()
        ' Ctrl+P only offers the dialog while locked (status 3). Parameters are unlocked only when
        ' the dialog leaves the status at 2.
        If ParamLockPW.iPARAM_LOCK_Status = 3 Then
            Show__Password__Form()
            If ParamLockPW.iPARAM_LOCK_Status = 2 Then Lock_OR_Unlock_parameters(True) 'Unlocked

        End If

    End Sub


    ''' <summary>
    ''' iTmp gains 1 when this form has an invalid-parameter control and 4 when the setpoint form
    ''' has one, so it can only be 0, 1, 4 or 5. Each invalid control found is re-enabled whatever
    ''' FT is.
    ''' </summary>
    Public Sub Lock_OR_Unlock_parameters_old2(ByVal FT As Boolean)

        Dim iTmp As Integer = 0
        If Ctrl_InvalidParamControl IsNot Nothing Then
            Ctrl_InvalidParamControl.Enabled = True
            iTmp = iTmp + 1
        End If
        If SetpointForm IsNot Nothing Then
            If SetpointForm.Ctrl_InvalidParamControl_SP IsNot Nothing Then
                SetpointForm.Ctrl_InvalidParamControl_SP.Enabled = True
                iTmp = iTmp + 4
            End If
        Else
            'Setpoints are not checked
        End If

        Select Case iTmp
            ' With no invalid controls, FT is applied to the text boxes of both forms. With a
            ' total of 1 or 4, only the affected form is enabled and the text-box state is left
            ' alone. A total of 5 matches no case.
            Case 0
                Do_txt_enabled(FT)
                If SetpointForm IsNot Nothing Then SetpointForm.Do_txt_enabled(FT)

            Case 1
                Me.Enabled = True
            Case 2
                Me.Enabled = True
            Case 4
                Me.Enabled = True
                SetpointForm.Ctrl_InvalidParamControl_SP.Enabled = True
                SetpointForm.Enabled = True
        End Select

        Exit Sub

    End Sub
    ''' <summary>
    ''' Public entry point for locking and unlocking; it passes FT straight on to
    ''' Lock_OR_Unlock_parameters_old2.
    ''' </summary>
    Public Sub Lock_OR_Unlock_parameters(ByVal FT As Boolean)

        Lock_OR_Unlock_parameters_old2(FT)
        Exit Sub


    End Sub

    ''' <summary>
    ''' The tare, setpoint, filling and stabilization fields below also report focus as activity for
    ''' the password timeout.
    ''' </summary>
    Private Sub txtTareLoLimit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTareLoLimit.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtTareHiLimit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTareHiLimit.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtStartFromNumber_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartFromNumber.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub ChkAutoTare_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAutoTare.GotFocus
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub chkSplitted_1st_Batch_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSplitted_1st_Batch.GotFocus
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub txtBufferSize_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBufferSize.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtDeltaTime_ms_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDeltaTime_ms.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtFill_Timeout_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFill_Timeout.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtFill_Timeout_sec_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFill_Timeout_sec.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtSetpoint1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetpoint1.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtSetpoint2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetpoint2.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtSetpoint3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetpoint3.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub TxtStabilizationTime_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtStabilizationTime.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtStabilizationTimeout_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStabilizationTimeout.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtStableDeltaWeight_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStableDeltaWeight.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtSlowSpeedAmount_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSlowSpeedAmount.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub ChkLazyFillingActive_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkLazyFillingActive.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


    Private Sub txtHiLimit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHiLimit.GotFocus
        ParamLockPW.Update_PW_Timeout()

    End Sub


End Class
