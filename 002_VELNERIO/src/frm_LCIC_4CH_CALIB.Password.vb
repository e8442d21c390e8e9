' Runs the parameter-lock password workflow for a four-channel load-cell calibration form. It also
' writes default WIM parameters, reads and parses board responses, checks board timing against the
' PC, and enables buttons for each wizard step. Get_ParamLock_Status reads the board password and
' either unlocks directly, marks the board locked, or shows the password dialog through
' Show__Password__Form and Show_Password_Form. All lock state is shared through ParamLockPW:
' status 1 means unlocked by a known board value, 2 means unlocked by the dialog with a timeout,
' and 3 means locked. After an OK, TimerPasswordTimeout_Tick shows the remaining seconds and
' Password_Timeout_Test asks for the password again once the timeout has passed. Focus, click,
' move and mouse-move handlers call Update_PW_Timeout.
Option Strict Off
Option Explicit On

Imports System.threading
Imports System.IO


Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

    'WIM
    'W1201-AUTO_WEIGHT_TIMEOUT-W1202-AUTO_WEIGHT_TIMEOUT-W1204-NO_WEIGHT_TIMEOUT-W1205-W1206-W1207-W1208-THRESHOLD
    'W1209-START_INTERVAL-W1210-ACCUMULATED_DELTA-W1211-EXPECTED_SPEED

    Public Sub Save_Default_WIM_Parameters()
        ' Each WIM parameter is sent as its bare command constant with format "0". Only the
        ' threshold gets a value appended.
        Dim sW1044_Width As String
        Dim sW1042_Threshold As String
        'WIM
        '        W1201-AUTO_WEIGHT_TIMEOUT-W1202-AUTO_WEIGHT_TIMEOUT
        '-W1204-NO_WEIGHT_TIMEOUT-W1205-W1206-W1207-W1208-THRESHOLD
        '-W1209-START_INTERVAL
        '-W1210-ACCUMULATED_DELTA-W1211-EXPECTED_SPEED

        Write_LCIC_WIM4(cW_Start_WgtAuto_Timeout_ms, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_End_WgtAuto_Timeout_ms, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_Start_WgtThre_Timeout_ms, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_Threshold_TimeoutLo_ms, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_Threshold_TimeoutUp_ms, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_Threshold_TimeoutLoUp_ms, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_Interval_perc, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_StartInterval_perc, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_AccumulatedDelta, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_ExpectedSpeed, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_CowmodeStartsByReSet, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_WIM_WITH_PC_N, LBLWork, "0", sW1044_Width)
        ' The threshold is 50 times the selected resolution, formatted with sResolution_Format.
        ' Option Strict Off lets the combo text take part in the multiplication, so a resolution
        ' of 0.5 gives 25.
        sW1042_Threshold = CSng(50 * CbxResolution.Text).ToString(sResolution_Format)
        ' The threshold command carries its value and a CR terminator inside the command string
        ' itself.
        Write_LCIC_WIM4(cW_WIM_THRESHOLD_N + sW1042_Threshold & vbCr, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_WIM_SCALE_WIDTH_N, LBLWork, "0", sW1044_Width)
        Write_LCIC_WIM4(cW_WIM_MAX_SPEED_N, LBLWork, "0", sW1044_Width)
    End Sub

    ''' <summary>
    ''' Sends R_command and keeps only the value part of the reply in sResponse. It checks the
    ''' echoed command prefix, an "e" four characters before the last CR, and that a CR exists after
    ''' the prefix. It retries on any mismatch. On success the control turns white. If the
    ''' board-default marker is in the reply, the control turns yellow and no parsing is done.
    ''' </summary>
    Friend Sub Read_LCIC_WIM3(ByVal R_command As String, ByVal R_command_number As String, _
    ByRef txtControl As System.Windows.Forms.Control, _
    ByVal sResponseFormat As String, ByRef sResponse As String)
        Dim LastCRPos, LenkR, LastBeginEscapeKf, LastCRcounter, i, K As Integer
        Dim sLastCRResponse(15) As String

        ' Numbers from 10 up are matched on their full text. Otherwise only the first character of
        ' the response is compared. Non-numeric text makes CDbl throw.
        If CDbl(R_command_number) >= 10 Then
            K = R_command_number.Length
        Else
            K = 1
        End If

        LastCRcounter = 0

' Every retry path jumps back here and clears sResponse before the next request.
Read_LCIC_WIM3_again:
        sResponse = ""
        ' If the request itself fails, nothing further is done and sResponse is left as the call
        ' set it.
        If Get_Response_From_LCIC(R_command, 25, sResponse) = True Then
            LenkR = sResponse.Length
            ' A reply shorter than K characters makes Substring throw here rather than count as a
            ' mismatch.
            If sResponse.Substring(0, K) = R_command_number Then
                LastCRPos = sResponse.LastIndexOf(vbCr)
                LastBeginEscapeKf = sResponse.LastIndexOf("e")
                ' The empty branch is the passing case. For example, a last CR at index 10 needs
                ' the last "e" at index 6. A reply with no "e" gives -1 and fails unless the CR is
                ' at index 3.
                If LastBeginEscapeKf = (LastCRPos - 4) Then
                Else
                    ' Only a marker found after index 0 counts, so a reply starting with it is not
                    ' treated as a default value.
                    If sResponse.IndexOf(csBoardDefaultValue) > 0 Then
                        txtControl.BackColor = Color.Yellow
                        Exit Sub
                    End If
                    ' This counter is shared with the CR check below, so both checks together
                    ' allow about 10 retries, 10 ms apart. After that a message is shown and
                    ' parsing goes on with the last response if it has a CR after the prefix.
                    LastCRcounter = LastCRcounter + 1
                    If LastCRcounter > 10 Then
                        MessageBox.Show("kE <> kR - 4 " & CStr(LastBeginEscapeKf) & _
                        " " & CStr(LastCRPos - 4))
                        Update_PW_Timeout()
                    Else
                        Delay(10)
                        GoTo Read_LCIC_WIM3_again
                    End If
                End If

                ' The value needs a CR beyond index K. Each failed reply is kept in
                ' sLastCRResponse at the current counter index, which stays within the 16 slots
                ' because the counter stops at 11.
                If LastCRPos > K Then
                Else
                    sLastCRResponse(LastCRcounter) = sResponse
                    LastCRcounter = LastCRcounter + 1
                    If LastCRcounter > 10 Then
                        MessageBox.Show("LastCRcounter " & CStr(LastCRcounter))
                        Exit Sub
                    Else
                        Delay(10)
                        GoTo Read_LCIC_WIM3_again
                    End If
                End If
                ' The value runs from K+1 to just before the last CR, skipping the prefix and one
                ' separator. For example, with K = 1 and the CR at index 6, Substring(2, 4) takes
                ' four characters.
                Dim kleft As String = sResponse.Substring(K + 1, LastCRPos - 1 - K)
                sResponse = kleft
                ' A point at index 0 is not counted, so such a value keeps its point. Otherwise
                ' the point is converted to the local decimal symbol when that symbol differs.
                If sResponse.IndexOf(".") > 0 Then
                    If DecSym = "." Then
                    Else
                        sResponse = kleft.Replace(".", DecSym)
                    End If
                End If
                txtControl.BackColor = Color.White

            Else
                ' A wrong prefix waits 100 ms and pumps UI messages before retrying. i starts at
                ' 0, so the third mismatched reply ends the sub with sResponse unparsed.
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
                i = i + 1
                If i > 2 Then Exit Sub
                GoTo Read_LCIC_WIM3_again
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' An empty password from the board leaves all lock state unchanged. Two fixed values unlock
    ''' with status 1 and no timeout. "InvalidPassword" locks with status 3 and no dialog. Any other
    ''' value asks the user through the password dialog.
    ''' </summary>
    Public Sub Get_ParamLock_Status()
        Dim frm_PSW_R As DialogResult
        ParamLockPW.txtNewPassWord_Text = ParamLockPW.Get_PARAM_LOCK_PW_From_board()
        ParamLockPW.sCurrentBoardPassWord = ParamLockPW.txtNewPassWord_Text
        If ParamLockPW.txtNewPassWord_Text = "" Then
        Else
            Select Case ParamLockPW.txtNewPassWord_Text
                Case "_____", "PATUAH"
                    ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True
                    ParamLockPW.iPARAM_LOCK_Status = 1
                Case "InvalidPassword"
                    ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
                    ParamLockPW.iPARAM_LOCK_Status = 3
                Case Else
                    Show__Password__Form()
                    Master_M_Form.Refresh()

            End Select
        End If
    End Sub

    ''' <summary>
    ''' The form is locked and its fields disabled before the dialog opens, so a cancelled dialog
    ''' leaves them that way. On OK the start tick is recorded, which starts the countdown used by
    ''' the timer and Password_Timeout_Test. Any other result sets the start tick to 0, which both
    ''' treat as "no countdown running".
    ''' </summary>
    Public Sub Show__Password__Form()
        Dim frm_PSW_R As DialogResult

        ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
        ParamLockPW.iPARAM_LOCK_Status = 3
        Do_txt_enabled(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
        frm_PSW_R = Show_Password_Form()

        Select Case frm_PSW_R
            Case DialogResult.OK
                ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True
                ParamLockPW.iStartTimeCurrentPassword = GetTickCount()
                ParamLockPW.iPARAM_LOCK_Status = 2
                TimerPasswordTimeout.Enabled = True
            Case Else
                ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
                ParamLockPW.iStartTimeCurrentPassword = 0
                ParamLockPW.iPARAM_LOCK_Status = 3
                TimerPasswordTimeout.Enabled = False
        End Select

    End Sub

    ''' <summary>
    ''' The shared result is preset to None so that a value set by FrmPassword itself takes
    ''' priority. The ShowDialog result is used only when nothing was set. OK starts disabled.
    ''' </summary>
    Public Function Show_Password_Form() As DialogResult
        ParamLockPW.frm_Password_DialogResult = DialogResult.None
        ParamLockPW.frm_Password = New FrmPassword
        ParamLockPW.frm_Password.btnOK_Password.Enabled = False
        ParamLockPW.frm_Password.LbLPW_msg.Text = "The board is locked." & vbCrLf
        ParamLockPW.frm_Password.LbLPW_msg.Text = ParamLockPW.frm_Password.LbLPW_msg.Text & _
        "Currently, you are authorized only to read (view) the parameters, but not to change them." & vbCrLf
        ParamLockPW.frm_Password.LbLPW_msg.Text = ParamLockPW.frm_Password.LbLPW_msg.Text & _
        "However, if you do want to change them, please enter the password and click 'OK'."
        Dim drf1 As DialogResult = ParamLockPW.frm_Password.ShowDialog()
        If ParamLockPW.frm_Password_DialogResult = DialogResult.None Then
            ParamLockPW.frm_Password_DialogResult = drf1
        End If
        Return ParamLockPW.frm_Password_DialogResult
    End Function


    ''' <summary>
    ''' Remaining seconds are 0.001 × (timeout − elapsed), rounded by CInt. For example, a 300000 ms
    ''' timeout with 120500 ms elapsed gives 179.5, which rounds to 180. Once negative, the start
    ''' tick is pushed 1000 ms later, the display is clamped to 0, and Flag_Msg_NO is set.
    ''' </summary>
    Private Sub TimerPasswordTimeout_Tick(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles TimerPasswordTimeout.Tick
        Dim Temp As Integer
        Dim sTextMess As String
        If ParamLockPW.iStartTimeCurrentPassword <> 0 Then
            Temp = CInt(0.001 * (ParamLockPW.iCurrentPasswordTimeout - (GetTickCount() - ParamLockPW.iStartTimeCurrentPassword)))
            If Temp < 0 Then
                ParamLockPW.iStartTimeCurrentPassword = ParamLockPW.iStartTimeCurrentPassword + 1000
                Temp = 0
                ParamLockPW.Flag_Msg_NO = True
            End If
            ' The message template holds "XXXXX" as the placeholder for the seconds.
            sTextMess = CommonMessages.LbLTimeoutMessage_Text
            sTextMess = CommonMessages.LbLTimeoutMessage_Text.Replace("XXXXX", CStr(Temp))
            LbLTimeoutMessage.Text = sTextMess
            ' The label alternates between two horizontal positions one pixel apart on each tick.
            ' An even Left becomes odd and an odd Left becomes even.
            If LbLTimeoutMessage.Left Mod 2 = 0 Then
                LbLTimeoutMessage.Left = LbLTimeoutMessage.Left + 1
            Else
                LbLTimeoutMessage.Left = LbLTimeoutMessage.Left - 1
            End If

        End If
    End Sub

    ''' <summary>
    ''' The form grows by one label height and the label is placed three label heights above the new
    ''' bottom edge. It is centred horizontally, with the half-width product converted to an integer
    ''' under Option Strict Off.
    ''' </summary>
    Public Sub Locate_LbLTimeoutMessage()
        Me.Height = Me.Height + 1 * LbLTimeoutMessage.Height
        LbLTimeoutMessage.Top = Me.Height - 3 * LbLTimeoutMessage.Height
        LbLTimeoutMessage.Left = 0.5 * (Me.Width - LbLTimeoutMessage.Width)
    End Sub

    ''' <summary>
    ''' This handler and the other GotFocus and click handlers below all call Update_PW_Timeout on
    ''' user activity.
    ''' </summary>
    Private Sub txtSerialNumber_GotFocus(ByVal sender As Object, ByVal e As _
    System.EventArgs) Handles txtSerialNumber.GotFocus
        Update_PW_Timeout()
    End Sub

    Private Sub txtCalib_Name_GotFocus(ByVal sender As Object, ByVal e As _
    System.EventArgs) Handles txtCalib_Name.GotFocus
        Update_PW_Timeout()
    End Sub

    Private Sub txtLoadCellsCapacity_GotFocus(ByVal sender As Object, ByVal e As _
    System.EventArgs) Handles txtLoadCellsCapacity.GotFocus
        Update_PW_Timeout()
    End Sub

    Private Sub txtStatus_GotFocus(ByVal sender As Object, ByVal e As _
    System.EventArgs) Handles txtStatus.GotFocus
        Update_PW_Timeout()
    End Sub

    Private Sub ChkSave2Library_GotFocus(ByVal sender As Object, ByVal e As _
    System.EventArgs) Handles ChkSave2Library.GotFocus
        Update_PW_Timeout()
    End Sub

    Private Sub ChkSave2Library_Click(ByVal sender As Object, ByVal e As _
    System.EventArgs) Handles ChkSave2Library.Click
        Update_PW_Timeout()
    End Sub


    ''' <summary>
    ''' Does nothing when the board password is one of the two fixed unlock values, or when no
    ''' countdown is running. When elapsed ticks exceed the timeout, the timer stops and the
    ''' password dialog reopens.
    ''' </summary>
    Public Sub Password_Timeout_Test()
        If ParamLockPW.sCurrentBoardPassWord <> "PATUAH" And ParamLockPW.sCurrentBoardPassWord <> "_____" Then
            If ParamLockPW.iStartTimeCurrentPassword <> 0 Then
                TimerPasswordTimeout.Enabled = True
                If GetTickCount() - ParamLockPW.iStartTimeCurrentPassword > ParamLockPW.iCurrentPasswordTimeout Then
                    LbLTimeoutMessage.Text = ""
                    TimerPasswordTimeout.Enabled = False
                    Show__Password__Form()
                    ' A start tick of 0 means the dialog was not confirmed with OK. If any data is
                    ' marked as changed, the parameters are read back from the board with the
                    ' read-disabled flag cleared during the read. The fields are then disabled.
                    If ParamLockPW.iStartTimeCurrentPassword = 0 Then
                        If Are_data_changed() > 0 Then
                            ParamLockPW.Flag_Read_Board_With_Disabled = False
                            Do_txt_enabled(False)
                            Read_All_Calib_Parameters(2)
                            ParamLockPW.Flag_Read_Board_With_Disabled = True
                            ParamLockPW.iStartTimeCurrentPassword = 0
                            TimerPasswordTimeout.Enabled = False

                        End If
                        Do_txt_enabled(False)
                    Else

                        ' After OK the fields follow the lock flag, and so does the library form
                        ' when it exists.
                        Do_txt_enabled(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)

                        If Not (Lib_Calib_Form Is Nothing) Then
                            Lib_Calib_Form.Do_txt_enabled(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
                        End If


                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when the form is hidden, -1 when an error message is shown, and -2 when the zero
    ''' balance is empty. Otherwise it returns 1 if any control in Coll has the changed colour and 0
    ''' if none does, because the loop stops at the first match. In fast digital calibration at step
    ''' 2, it also switches Next to its save caption.
    ''' </summary>
    Private Function Are_data_changed_For_New_Calib() As Integer
        Dim ctl As Control
        Dim TextBackColor As Color
        Dim MyNumOfChanged As Integer = 0
        If Me.Visible = False Then
            Are_data_changed_For_New_Calib = 0
            Exit Function
        ElseIf lblErrMessage.Text <> "" Then
            Are_data_changed_For_New_Calib = -1
            Exit Function
        ElseIf txtZeroBalance_REAL.Text = "" Then
            Are_data_changed_For_New_Calib = -2
            Exit Function
        Else

            MyNumOfChanged = 0
            Try
                For Each ctl In Coll
                    TextBackColor = ctl.BackColor
                    If TextBackColor.Equals(Color_Data_Changed) = True Then
                        MyNumOfChanged = MyNumOfChanged + 1
                        Exit For
                    End If
                Next
                If ChkFast_digital_calibration.Checked Then
                    If CurStep = 2 Then
                        btnNext.Text = btnNextSave2Board_Text
                        LbLNext.Text = cNext2_XXXXX.Replace("XXXXX", btnNext.Text)
                        If GrSteps.Text <> GrSteps_Text2_of_2 Then
                            GrSteps.Text = GrSteps_Text2_of_2
                        End If

                    End If
                End If

            Catch ex As Exception
                ' A thrown exception is only logged, and the count reached so far is returned.
                Print_Log_A2D_Wgt("Sub: Are_data_changed()// ex.Message" & ex.Message)
            End Try

            Are_data_changed_For_New_Calib = MyNumOfChanged

        End If
    End Function

    ''' <summary>
    ''' Uses the same rules as Are_data_changed_For_New_Calib but without the zero-balance check or
    ''' the button updates. It returns 0, 1, or -1.
    ''' </summary>
    Private Function Are_data_changed() As Integer
        Dim ctl As Control
        Dim TextBackColor As Color
        Dim MyNumOfChanged As Integer = 0
        If Me.Visible = False Then
            Are_data_changed = 0
            Exit Function
        ElseIf lblErrMessage.Text <> "" Then
            Are_data_changed = -1
            Exit Function
        Else
            MyNumOfChanged = 0
            Try
                For Each ctl In Coll
                    TextBackColor = ctl.BackColor
                    If TextBackColor.Equals(Color_Data_Changed) = True Then
                        MyNumOfChanged = MyNumOfChanged + 1
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Print_Log_A2D_Wgt("Sub: Are_data_changed()// ex.Message=" & ex.Message)
            End Try

            Are_data_changed = MyNumOfChanged

        End If
    End Function

    ''' <summary>
    ''' Sets only the buttons that belong to the current step. Step 1 has no Back and step 6 has no
    ''' Next. Any step outside 1 to 6 calls DoStop instead.
    ''' </summary>
    Public Sub Do_Mmm_button_Enabled(ByVal FT As Boolean)

        Select Case CurStep
            Case 1
                btnNext.Enabled = FT
                btnCancel.Enabled = FT
            Case 2
                btnBack.Enabled = FT
                btnNext.Enabled = FT
                btnCancel.Enabled = FT
            Case 3
                btnBack.Enabled = FT
                btnNext.Enabled = FT
                btnCancel.Enabled = FT
                btnLibrary.Enabled = FT
            Case 4
                btnBack.Enabled = FT
                btnNext.Enabled = FT
                btnCancel.Enabled = FT
                btnZero.Enabled = FT
            Case 5
                btnBack.Enabled = FT
                btnNext.Enabled = FT
                btnCancel.Enabled = FT
                btnSkip.Enabled = FT
            Case 6
                btnBack.Enabled = FT
                btnCancel.Enabled = FT
            Case Else
                DoStop()
        End Select

    End Sub

    Public Sub Do_Step2_with_PW(ByVal FT As Boolean)

        txtCalib_Name.Enabled = FT
        CbxLoadCellmV_V.Enabled = FT
        txtLoadCellsCapacity.Enabled = FT
        txtMaximumLoad.Enabled = FT
        Cbx_Unit.Enabled = FT
        CbxResolution.Enabled = FT
    End Sub

    ''' <summary>
    ''' The click-zero prompt follows the lock flag and not FT. This lets the caller disable Zero
    ''' while still showing the unlocked text.
    ''' </summary>
    Public Sub Do_Step3_with_PW(ByVal FT As Boolean)

        btnZero.Enabled = FT
        If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True Then
            LbLClickZero.Text = sClickZero
        Else
            LbLClickZero.Text = csLbLClickZero_Text_NO_PW
        End If

    End Sub

    Public Sub Do_Step4_with_PW(ByVal FT As Boolean)

        txtSpecifyWeight.Enabled = FT
    End Sub

    ''' <summary>
    ''' Next is only ever set to disabled here, and only when the lock flag is false. Otherwise Next
    ''' keeps whatever state it had.
    ''' </summary>
    Public Sub Do_Step5_with_PW(ByVal FT As Boolean)
        If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False Then
            btnNext.Enabled = ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW
        End If
    End Sub

    Private Sub frm_LCIC_WIM_CALIB_Move(ByVal sender As Object, ByVal e As _
    System.EventArgs) Handles MyBase.Move
        Update_PW_Timeout()
    End Sub


    ''' <summary>
    ''' Returns True only when the first line of Serial_Number.txt in the parent of the working
    ''' directory equals one fixed text. A missing file, any other line, or a read error gives
    ''' False. The file handle is closed on every path once the file is opened.
    ''' </summary>
    Private Function Allow_Find_Board_Using_AppL() As Boolean
        Dim flname, str1 As String
        Dim Serial_Number_file_N As Integer
        flname = "..\Serial_Number.txt"
        Serial_Number_file_N = FreeFile()
        If File.Exists(flname) Then
            Try
                FileOpen(Serial_Number_file_N, flname, OpenMode.Input, , )
                str1 = LineInput(Serial_Number_file_N)
                If str1 = "Dana from Example Labs" Then
                    FileClose(Serial_Number_file_N)
                    Allow_Find_Board_Using_AppL = True
                    Exit Function
                Else
                    FileClose(Serial_Number_file_N)
                    Allow_Find_Board_Using_AppL = False
                End If
            Catch
                FileClose(Serial_Number_file_N)
                Allow_Find_Board_Using_AppL = False
                Exit Function
            End Try
        Else
            Allow_Find_Board_Using_AppL = False
            Exit Function
        End If

    End Function

    Private Sub frm_LCIC_WIM_CALIB_Click(ByVal sender As Object, ByVal e As _
    System.EventArgs) Handles MyBase.Click
        Update_PW_Timeout()

    End Sub

    ''' <summary>
    ''' Activity is counted only when the squared move since the last event exceeds 100, that is,
    ''' more than 10 pixels. For example, a move of (6, 8) gives 100 and is ignored, while (6, 9)
    ''' gives 117 and counts.
    ''' </summary>
    Private Sub frm_LCIC_WIM_CALIB_MouseMove(ByVal sender As Object, ByVal e _
    As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        MouseXprev = MouseX
        MouseYprev = MouseY
        MouseX = e.X
        MouseY = e.Y
        If (MouseXprev - MouseX) ^ 2 + (MouseYprev - MouseY) ^ 2 > 100 Then
            Update_PW_Timeout()
        End If

    End Sub

    ''' <summary>
    ''' Acts only while FLag_TMP_Save_Board is set. With the older-firmware flag, the save flag is
    ''' cleared without any command. With status 2, "{" is sent until the reply contains "{"
    ''' followed by CR. The tenth failure shows a message and ends the application. With status 1 or
    ''' 3, the flag stays set and nothing is sent.
    ''' </summary>
    Public Sub Get_Right_To_Save()
        Dim Myck As Integer
        Dim Response As String
        If ParamLockPW.FLag_TMP_Save_Board = True Then
            If ParamLockPW.FLag_Version_Before_Param_Locked = True Then
                ParamLockPW.FLag_TMP_Save_Board = False
                Exit Sub
            End If
            If ParamLockPW.iPARAM_LOCK_Status = 2 Then
Get_Right_To_Save_again:
                Do_High_Speed_LCIC_WIM_Command("{", Response)
                If Response.IndexOf("{" & vbCr) >= 0 Then
                    ParamLockPW.FLag_TMP_Save_Board = False
                Else
                    Myck = Myck + 1
                    If Myck >= 10 Then
                        MessageBox.Show(PleaseRestartTheBoard, sCOMMproblem1)
                        Do_End_Application()
                        Exit Sub
                    End If
                    GoTo Get_Right_To_Save_again
                End If
            End If
        Else
        End If


    End Sub

    ''' <summary>
    ''' Writes the counter for the current channel only when the typed value differs from the board
    ''' value shown and is numeric. Non-numeric text leaves the field unchanged and uncoloured.
    ''' </summary>
    Public Sub Update_CalibrationNnumber()
        Dim icounter As Integer
        Dim Response As String
        If LbLCounterD.Text <> txtCalibCounter.Text Then
            If IsNumeric2(txtCalibCounter.Text) Then
                icounter = CType(txtCalibCounter.Text, Integer)
                Write_LCIC_WIM_6(sW9_CalibNumber_CH(giCurChan) & CStr(icounter) & vbCr, _
                sA9_CalibNumber_CH(giCurChan), LbLCounterD, "000000", Response, ProgressBar1)
                txtCalibCounter.BackColor = Color.White
            Else
            End If
        End If

    End Sub

    ''' <summary>
    ''' Changes are ignored until the form has been activated. Text that differs from the serial
    ''' read from the board gets the changed colour, and the new serial is stored before the
    ''' progress bar maximum is recomputed.
    ''' </summary>
    Private Sub txtSerialNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSerialNumber.TextChanged
        If Activated_form_Flag = False Then
        Else
            If txtSerialNumber.Text <> LbLSerialNumberD.Text Then
                txtSerialNumber.BackColor = Color_Data_Changed
            Else
                txtSerialNumber.BackColor = Color.White
            End If
            sCur_Board_Serial_Number_New = txtSerialNumber.Text
            MaxProgrBar = Is_new_calibration(1)
        End If
    End Sub

    ''' <summary>
    ''' Sends "x", waits 100 ms, then parses the text between index 3 and the first CR as a number.
    ''' For example, a reply of six characters then a CR at index 9 gives Substring(3, 6). It
    ''' returns -1 when there is no CR beyond index 3, -2 when nothing is read, and -3 on any
    ''' exception.
    ''' </summary>
    Public Function GetTickCountBRD() As Long
        Dim kf, kr As Integer
        Dim strResponse As String
        GetTickCountBRD = 0
        kf = -10
        Try
            m_CommPort.WriteCOM("x")
            kf = -1
            Delay(100)
            kf = m_CommPort.ReadCOM(20)
            If kf > 0 Then
                strResponse = m_CommPort.InputStreamString
                kr = strResponse.IndexOf(vbCr) - 3
                If kr > 0 Then
                    GetTickCountBRD = Convert.ToInt64(strResponse.Substring(3, kr))
                Else
                    GetTickCountBRD = -1
                End If
            Else
                GetTickCountBRD = -2
            End If

        Catch ex As Exception
            ' kf is -10 before the write and -1 between the write and the read. A communication
            ' test therefore runs only when the port calls themselves throw, and not on a parse
            ' error.
            If kf = -10 Or kf = -1 Then
                CommunicationTest(ex)
            End If
            GetTickCountBRD = -3
        End Try
    End Function

    ''' <summary>
    ''' Compares board elapsed ms with PC elapsed ms. For example, 1150 against 1000 gives a ratio
    ''' of 1.15, which is more than 10% off. A deviating call returns 0 the first two times in a row
    ''' and -1 from the third, copying the count to TimingCounter. A ratio within 10% resets the
    ''' count and returns 1. A non-positive PC delta returns -2 and a non-positive board delta
    ''' returns -3.
    ''' </summary>
    Public Function Timing_Test() As Integer
        Dim rate_t As Single
        Dim rate_t_abs As Single
        Dim deltaB As Long
        Dim deltaP As Long
        deltaB = EndTimingBRD_ms - StartTimingBRD_ms
        deltaP = EndTimingPC_ms - StartTimingPC_ms
        If deltaB > 0 Then
            If deltaP > 0 Then
                rate_t = CSng(deltaB) / CSng(deltaP)
                rate_t_abs = Math.Abs(1 - rate_t)
                If rate_t_abs > 0.1 Then
                    Timing_Test_countr = Timing_Test_countr + 1
                    If Timing_Test_countr > 2 Then
                        Timing_Test = -1
                        TimingCounter = Timing_Test_countr
                    Else
                        Timing_Test = 0
                    End If

                Else
                    Timing_Test_countr = 0
                    Timing_Test = 1
                End If
            Else
                Timing_Test = -2
            End If

        Else
            Timing_Test = -3
        End If
    End Function

    Public Sub Timing_Test_Sound()
        Dim jayn As Integer
        lblErrMessage.BackColor = Color.Red
        lblErrMessage.ForeColor = Color.White
        GrBoxParameters.ForeColor = Color.Red
        ' Beep gets 5000 / jayn and 50 on each pass, so the first value falls from 5000 through
        ' 2500 to 500.
        For jayn = 1 To 10
            Beep(5000 / jayn, 50)
        Next jayn
        lblErrMessage.Visible = True

        lblErrMessage.Text = "   " & csBoard_Timing_Error & " "
        GrBoxParameters.Text = "===>>>   " & csBoard_Timing_Error & " "
    End Sub

    ''' <summary>
    ''' Releasing a key without Alt held removes the mnemonic markers from the buttons.
    ''' </summary>
    Private Sub frm_LCIC_WIM_CALIB_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.Alt = True Then
        ElseIf e.Alt <> True Then
            Make_Hot_Keys(False)
        End If
    End Sub

    ''' <summary>
    ''' When FT is set, Cancel, Skip, Back, Zero, Ready and Library get an "&amp;" prefix. Next
    ''' never gets one. Next shows the save caption at step 5, and in fast digital calibration at
    ''' every step after 1.
    ''' </summary>
    Private Sub Make_Hot_Keys(ByVal FT As Boolean)
        Dim stt As String
        If FT = True Then
            stt = "&"
        Else
            stt = ""
        End If
        btnCancel.Text = stt & btnCancel_Text
        If CurStep = 5 Then
            btnNext.Text = btnNextSave2Board_Text
        Else
            If ChkFast_digital_calibration.Checked = False Then
                btnNext.Text = btnNext_Text
            Else
                If CurStep = 1 Then
                    btnNext.Text = btnNext_Text
                Else
                    btnNext.Text = btnNextSave2Board_Text
                End If
            End If
        End If
        btnSkip.Text = stt & btnSkip_Text
        btnBack.Text = stt & btnBack_Text
        btnZero.Text = stt & btnZero_Text
        btnReady.Text = stt & btnReady_Text
        btnLibrary.Text = stt & btnLibrary_Text
    End Sub

End Class
