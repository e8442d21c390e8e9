' A partial class of a calibration form that exchanges commands with a multi-channel A/D interface
' card over a serial port and walks the user through zero, known-weight and sensitivity steps.
' Write_LCIC_WIM_6 and Do_High_Speed_LCIC_WIM_Command send frames and parse replies into controls,
' and the two CommunicationTest routines decide from an exception's message text whether to reopen
' the port, readdress the card or end the program. The form's display handlers are expected to
' feed each raw A/D reading to Do_New_zero and Do_Sample_Weight. Those two share step, password
' and averaging flags to update hint labels and buttons, and they average readings over a window
' of about 1000 ticks. The remaining helpers convert between A/D counts and weight and turn a
' resolution index into a display format.
#Region " Imports "

Imports System.IO.Ports
Imports System.Math
Imports System.Threading
Imports System.Convert
Imports System.String
Imports System.Int32
Imports System.Enum

Imports sdman
Imports sdman.DataPackage
Imports sdman.Device

Imports COMport_DirectUSB
Imports COMport_CP210x

Imports ADC_MAX11200_Calibration
Imports GlobalConsts
Imports CommonMessages
Imports Messages
Imports ParamLockPW
Imports Tooltips
Imports LCIC3_Firmware_Upgrade
Imports Param_Names
Imports Help_Names

#End Region ' Imports

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form
#Region " Variables "

#End Region ' Variables
#Region " Functions "
    ''' <summary>
    ''' Sends a write frame in two parts: the command number up to and including the first CR, then
    ''' the value text. It echoes the number if the card returns it, then extracts the value between
    ''' the number and "OK" and formats it into txtControl.
    ''' </summary>
    Private Sub Write_LCIC_WIM_6(ByVal W_command As String, ByVal R_command_number As String, _
                                 ByVal txtControl As Control, ByVal sResponseFormat As String, _
                                 ByRef sResponse As String, ByVal Progress_Bar1 As ProgressBar)
        Dim Rcmd_len As Integer

        Dim W_command_number As String
        Dim CR_position As Integer
        Dim W_NoCommandNumber As String

        Dim Read_repeats As Integer = 0
        Dim timeout As Integer
        Dim New_Response As String

        Dim findOK As Integer
        Dim Current_scale As String

        Try


            ' Rcmd_len is taken from the caller's R_command_number before that argument is
            ' replaced below, so the slice taken after "OK" is found relies on the caller's
            ' length.
            Rcmd_len = R_command_number.Length

            ' A CR at index 1 or later splits the frame; character 0 is excluded from the command
            ' number, while W_command_number keeps the trailing CR. The value part is converted to
            ' a "." decimal separator for the card.
            CR_position = W_command.IndexOf(vbCr)
            If CR_position >= 1 Then ' exist command number in frame     
                R_command_number = W_command.Substring(1, CR_position - 1)
                W_command_number = W_command.Substring(0, CR_position + 1)
                W_NoCommandNumber = W_command.Substring(CR_position + 1)
                If DecSym <> "." Then
                    W_NoCommandNumber = W_NoCommandNumber.Replace(DecSym, ".")
                End If
            End If

            ' The wait passed to Get_Response_From_LCIC grows with the frame length.
            timeout = W_command.Length + 1
NextTry2:
            '================================================== 
            If Get_Response_From_LCIC(W_command_number, timeout, sResponse) = False Then
            Else
                ' A reply without a CR after index 0 is resent. Read_repeats allows five attempts
                ' in all before the code continues with whatever was last received.
                CR_position = sResponse.IndexOf(vbCr)
                If CR_position >= 1 Then ' exist command number in frame     
                    sResponse = sResponse.Substring(0, CR_position)
                Else
                    Read_repeats = Read_repeats + 1
                    If Read_repeats < 5 Then
                        GoTo NextTry2
                    End If
                End If
                ' When the card echoes the command number exactly, the echo without CR replaces
                ' W_command_number, so one CR is inserted when the reply is rebuilt below.
                If sResponse = R_command_number Then
                    W_command_number = sResponse
                Else
                End If
            End If
            '==================================================
            If Get_Response_From_LCIC(W_NoCommandNumber, timeout, sResponse) = False Then
            Else
            End If
            '=========================================================
            sResponse = W_command_number & vbCr & sResponse
            New_Response = sResponse

            ' "OK" must sit beyond index 2 to be treated as a completed write; otherwise only a
            ' log entry is made and the control keeps its text.
            findOK = New_Response.IndexOf("OK")
            If findOK > 2 Then
                ' Skips the command number and one separator, and stops one character before "OK".
                ' For example, with a 2-character number and the text "12"+CR+"5.00"+CR+"OK", OK
                ' is at 8, so 4 characters from index 3 give "5.00".
                Current_scale = New_Response.Substring(Rcmd_len + 1, findOK - Rcmd_len - 2)
                If IsNumeric2(Current_scale) = True Then 'numeric, scale
                    txtControl.Text = (System.Convert.ToSingle(Current_scale)).ToString(sResponseFormat)
                Else 'bar type
                    txtControl.Text = Current_scale
                End If
            Else 'no OK
                Add_to_LogFile("Write_LCIC_WIM_6() no OK in response")
            End If
            Show_ProgressBar(Progress_Bar1)

        Catch ex As Exception
            Add_to_LogFile("Write_LCIC_WIM_6() ex=" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs one command on a freshly opened 115200 baud, 8N1 port with a 4096 buffer. It returns
    ''' True with the reply, or False with an empty string, and the port is closed on every path.
    ''' </summary>
    Private Function Do_High_Speed_LCIC_WIM_Command(ByVal CommandString As String, ByRef ResponseString As String) As Boolean
        Try
            m_CommPort.Close()
            A2D_WGT_Flag = True
            m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            Dim j As Long = 0
            Try
                m_CommPort.WriteCOM(CommandString)
                Delay(20)
                m_CommPort.ReadCOM(16)
                ResponseString = m_CommPort.InputStreamString
                ' Numeric replies are normalised to three decimals, so 12.3456 becomes "12.346";
                ' non-numeric replies are returned unchanged.
                If IsNumeric2(ResponseString) = True Then
                    ResponseString = ToSingle(ResponseString).ToString("0.000")
                End If
                m_CommPort.Close()
                Return True
            Catch excom As Exception
                ResponseString = ""
                m_CommPort.Close()
                Return False
            End Try
        Catch ex As Exception
            ResponseString = ""
            m_CommPort.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the position of the unit text in Cbx_Unit, or -1 when the list does not contain it.
    ''' </summary>
    Private Function Get_Unit_Index(ByVal Unit_String As String) As Integer
        Dim index As Integer

        index = Cbx_Unit.Items.IndexOf(Unit_String)

        Return index
    End Function

    ''' <summary>
    ''' Reacts to a failed port operation by its message text. A timeout skips straight to the port
    ''' check, an uninitialised port is reopened, and unknown messages trigger readdressing to the
    ''' first RS-485 address. Write errors and bad-number messages beep, warn and then check the
    ''' port.
    ''' </summary>
    Private Sub CommunicationTest(ByVal exp As Exception)
        Dim CurI As Integer
        Dim MessageString As String

        MessageString = exp.Message
        Dim bytePos As Integer
        ' Matching from "rite" catches both "Write" and "write". Because the match must start at
        ' index 1 or later, such messages never reach the Select below and go straight to the
        ' alarm.
        bytePos = MessageString.IndexOf("rite Error - Bytes Written ")
        If bytePos > 0 Then
        Else

            ' A bad-number message matches a Case with no statements, so it falls out of the
            ' Select and also gets the alarm and warning.
            Select Case MessageString
                Case "Read Error: Timeout error"
                    GoTo GetLCIC_4CH_LB_Info
                Case "Write Error - Bytes Written 0 of 1", "Input string was not in a correct format."

                Case "Please initialize and open port before using this method"
                    m_CommPort.Close()
                    A2D_WGT_Flag = True
                    m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                    Exit Sub
                Case Else
                    ' A zero result from ActivateNewAddress_New ends the handling without updating
                    ' the stored address.
                    If ActivateNewAddress_New(GlobalConsts.iFirstRS485Address) = 0 Then
                        Exit Sub
                    End If
                    Update_RS485Address(GlobalConsts.iFirstRS485Address)
                    Exit Sub
            End Select
        End If

        ' Ten descending beeps of 50 each, from 5000 down to 500 (5000 / CurI, rounded by CInt).
        For CurI = 1 To 10
            GlobalConsts.Beep(CInt(5000 / CurI), 50)
        Next
        ParamLockPW.Update_PW_Timeout()
        MessageBox.Show(Card_not_connected, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)

' Shared tail for timeouts and write errors: the port is closed and the program carries on only if
' Is_LCIC_Port still recognises m_LCICPort; otherwise End_Application is called.
GetLCIC_4CH_LB_Info:
        ParamLockPW.Update_PW_Timeout()
        A2D_WGT_Flag = False
        Try
            m_CommPort.Close()
            A2D_WGT_Flag = True
            If Is_LCIC_Port(m_LCICPort) = True Then
                Exit Sub
            End If
            End_Application()
        Catch EX As Exception
            End_Application()
        End Try
        End_Application()
    End Sub

    ''' <summary>
    ''' Handles only write-error messages: it warns the user and, if the port is no longer
    ''' recognised, the End statement terminates the process at once, without further form events.
    ''' </summary>
    Private Sub CommunicationTest2(ByVal exp As Exception)
        Dim findposition As Integer
        Dim MessageString As String

        MessageString = exp.Message
        findposition = MessageString.IndexOf("rite Error - Bytes Written ")
        If findposition > 0 Then
            ParamLockPW.Update_PW_Timeout()
            MessageBox.Show(Card_not_connected, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ParamLockPW.Update_PW_Timeout()
            If Is_LCIC_Port(m_LCICPort) = True Then
                Exit Sub
            End If
            End

        End If
    End Sub

    ''' <summary>
    ''' Shows the A/D span used by Wgt as a percentage of 2^24 counts. Example: zero 0, weight 100,
    ''' gain 0.001, resolution 1 gives 100000 counts, shown as "0.60 %". A non-positive gain
    ''' short-circuits to "0 %".
    ''' </summary>
    Private Sub Show_Calibration_Efficiancy(ByRef lbLCalib_Efficiency As Label, ByVal A2Dzero As Integer, ByVal Wgt As Single, _
                                            ByVal gain As Single, ByVal resolution As Single)
        Dim A2D As Integer
        If gain <= 0 Then
            lbLCalib_Efficiency.Text = "0 %"
            Exit Sub
        End If
        A2D = Get_A2D_from_A2Dzero_W_G_R(A2Dzero, Wgt, gain, resolution)
        lbLCalib_Efficiency.Text = (100 * Convert.ToSingle(A2D - A2Dzero) / 16777216).ToString("0.00") & " %"
    End Sub
    ''' <summary>
    ''' Inverse of Get_WGT_from_A2D_A2Dzero_G_R: count offset = weight / (gain * resolution). A zero
    ''' product with positive weight yields infinity, which is caught by the clamp below.
    ''' </summary>
    Private Function Get_A2D_from_A2Dzero_W_G_R(ByVal A2Dzero As Integer, ByVal Wgt As Single, ByVal gain As Double, ByVal resolution As Single) As Integer
        Dim Delta_A2D As Single
        Delta_A2D = CSng(Wgt) / (gain * resolution)

        ' Quotients beyond Int32 range are replaced by 6500000 so Convert.ToInt32 cannot overflow
        ' on the positive side; ToInt32 rounds halves to even.
        If Delta_A2D > 2147483647 Then Delta_A2D = 6500000
        Return A2Dzero + Convert.ToInt32(Delta_A2D)
    End Function
    ''' <summary>
    ''' Weight equals the count offset from zero times gain times resolution. For example, (100000 -
    ''' 0) * 0.001 * 1 gives 100.
    ''' </summary>
    Private Function Get_WGT_from_A2D_A2Dzero_G_R(ByVal A2Dzero As Integer, ByVal A2D As Integer, ByVal gain As Double, ByVal resolution As Single) As Single
        Dim WGT As Single
        WGT = Convert.ToSingle((A2D - A2Dzero) * gain * resolution)
        Return WGT
    End Function

    ''' <summary>
    ''' True enables the calibration parameter inputs and disables the efficiency label; False does
    ''' the opposite, so the two are never active together.
    ''' </summary>
    Private Sub Do_GrBoxParameters_disnable(ByVal FT As Boolean)
        txtLoadCellsCapacity.Enabled = FT : txtMaximumLoad.Enabled = FT
        Cbx_Unit.Enabled = FT : CbxLoadCellmV_V.Enabled = FT
        CbxResolution.Enabled = FT : txtCalib_Name.Enabled = FT

        lbLCalib_EfficiencyD.Enabled = Not FT
    End Sub

    ''' <summary>
    ''' Colours a late-bound control as changed or white by comparing its text with CurText. It
    ''' returns True when it is marked changed and always returns False before the form has finished
    ''' activating.
    ''' </summary>
    Private Function Do_BackColor(ByVal sender As Object, ByVal CurText As String) As Boolean
        Dim Retcol As Color
        If Activated_form_End_Flag = False Then Return False

        Retcol = Color_Data_Changed

        ' Numeric texts are compared as Single, so "5.0" against "5" counts as unchanged; a
        ' numeric control against non-numeric CurText counts as changed.
        If IsNumeric2(sender.Text) = True Then
            If IsNumeric2(CurText) = True Then
                If ToSingle(CurText) <> ToSingle(sender.Text) Then
                    sender.BackColor = Retcol
                    Return True
                Else
                    sender.BackColor = Color.White
                    Return False
                End If
            Else
                sender.BackColor = Retcol
                Return True
            End If
        End If
        ' For the mV/V box, a stored value of zero is treated as equal to the box's first item.
        ' CurText must be numeric here, or CDbl throws.
        If sender.Name = "CbxLoadCellmV_V" Then
            If CurText <> sender.Text Then
                If (CDbl(CurText) = 0 And sender.Text = CbxLoadCellmV_V.Items(0)) = True Then
                    sender.BackColor = Color.White
                    Return False
                Else
                    sender.BackColor = Retcol
                    Return True
                End If
            Else
                sender.BackColor = Color.White
                Return False
            End If
        End If
        ' All other controls fall back to exact text comparison.
        If CurText <> sender.Text Then
            sender.BackColor = Retcol
            Return True
        Else
            sender.BackColor = Color.White
            Return False
        End If
    End Function
    ''' <summary>
    ''' Called for each new A/D reading during calibration. It sets step hints according to CurStep
    ''' and whether the parameter-lock password was correct, flags readings outside the zero window,
    ''' and while a zero capture is active accumulates readings into an average.
    ''' </summary>
    Private Sub Do_New_zero(ByVal cur_A2D As Integer)
        ' Inside [cMin_Zero_A2D, cMax_Zero_A2D] the overflow flag is cleared and step-specific
        ' texts are set. At step 2 with the password and fast digital calibration checked, LbLNext
        ' keeps its text.
        If cur_A2D >= cMin_Zero_A2D And cur_A2D <= cMax_Zero_A2D Then
            Overflow_Zero_Flag = False
            Select Case CurStep
                Case 1
                    If Flag_PARAM_LOCK_CORRECT_PW = True Then
                        LbLNext.Text = cNext1
                    Else
                        LbLNext.Text = cNext1_NO_PW
                    End If

                Case 2
                    If Flag_PARAM_LOCK_CORRECT_PW = True Then
                        If ChkFast_digital_calibration.CheckState = CheckState.Unchecked Then
                            LbLNext.Text = cNext2 & "."
                        End If
                    Else
                        LbLNext.Text = cNext2_NO_PW & "."
                    End If

                Case 3 ' and zero not defined
                    If Flag_PARAM_LOCK_CORRECT_PW = True Then
                        LbLClickZero.Text = sClickZero
                    Else
                        LbLClickZero.Text = csLbLClickZero_Text_NO_PW
                        LbLNext.Text = cNext3_NO_PW
                    End If

                ' At step 4 btnReady is enabled only for a numeric weight above zero while the
                ' sample weight is valid. A numeric weight of zero or less leaves btnReady as it
                ' was.
                Case 4 'load weight
                    If Flag_PARAM_LOCK_CORRECT_PW = True Then
                        LbLSpecifyWeight.Text = sLbL_Put_a_Known_Weight
                    Else
                        LbLSpecifyWeight.Text = sLbL_Specify_Weight_NO_PW
                    End If
                    txtSpecifyWeight.Enabled = Flag_PARAM_LOCK_CORRECT_PW
                    If IsNumeric2(txtSpecifyWeight.Text) = True Then
                        If CSng(txtSpecifyWeight.Text) > 0 Then
                            If Invalid_sample_weight_Flag = False Then
                                btnReady.Enabled = Flag_PARAM_LOCK_CORRECT_PW
                            End If
                        End If
                    Else
                        btnReady.Enabled = False
                    End If
                    If Flag_PARAM_LOCK_CORRECT_PW = True Then
                        If Sample_Weight_A2D_Flag = False Then
                            LbLNext.Text = cClick_Skip_Weight & "."
                        Else
                            LbLNext.Text = cNext4 & " or " & cClick_Skip_Weight & "."
                        End If
                    Else
                        If Sample_Weight_A2D_Flag = False Then
                            LbLNext.Text = cClick_Skip_Weight & "."
                        Else
                            LbLNext.Text = cNext4_NO_PW & " or " & cClick_Skip_Weight & "."
                        End If
                    End If
                ' Step 5 texts change only once MaxProgrBar is positive.
                Case 5 'sensitifity
                    If MaxProgrBar > 0 Then
                        If Flag_PARAM_LOCK_CORRECT_PW = False Then
                            btnNext.Enabled = Flag_PARAM_LOCK_CORRECT_PW
                            LbLNext.Text = cNext5_NO_PW & "."
                        Else
                            LbLNext.Text = cNext5
                        End If

                    End If
            End Select
        Else

            ' Out-of-window readings tell the user which way to trim and set Overflow_Zero_Flag,
            ' but are still averaged below if a capture is running.
            If cur_A2D < cMin_Zero_A2D Then
                LbLClickZero.Text = cTo_Activate_Zero_increase
            ElseIf cur_A2D > cMax_Zero_A2D Then
                LbLClickZero.Text = cTo_Activate_Zero_decrease
            End If
            LbLClickZero.Visible = True
            Overflow_Zero_Flag = True
        End If
        ' Zero_A2D_Aver holds the running sum until the window ends and is then overwritten by the
        ' mean. It and Zero_A2D_index must start at zero, and Zero_A2D_Start must hold the
        ' starting tick.
        If Zero_A2D_Flag = True Then
            Zero_A2D_Aver = Zero_A2D_Aver + Convert.ToInt32(cur_A2D)
            Zero_A2D_index = (Zero_A2D_index + 1)
            LbLZeroZeroA2D.Text = sWait_1_sec
            Dim Cur_Time As Integer
            Cur_Time = GetTickCount()
            ' The mean is formed on the first reading after more than 1000 ticks. For example, 50
            ' readings summing to 1000050 give 20001, shown as "0020001".
            If Cur_Time - Zero_A2D_Start > 1000 Then
                Zero_A2D_Aver = CLng(Zero_A2D_Aver / Zero_A2D_index)
                btnZero.Enabled = True
                btnZero.BackColor = System.Drawing.SystemColors.Control
                LbLClickZero.Text = ""
                Zero_A2D_Flag = False
                ' Only means strictly within ±7,000,000 are accepted. iZeroA2D_new is read back
                ' from the zero-padded label text and logged to the protocol.
                If Zero_A2D_Aver > -7000000 And Zero_A2D_Aver < 7000000 Then ' Ver3.20
                    LbLZeroZeroA2D.Text = Zero_A2D_Aver.ToString("0000000")
                    btnNext.Enabled = True
                    New_ZeroA2D_Tip = gsNew_ZeroA2D__Tip & LbLZeroZeroA2D.Text
                    iZeroA2D_new = CInt(LbLZeroZeroA2D.Text)
                    Do_current_protocoll(New_ZeroA2D_Tip & vbCrLf)
                    Do_ZeroA2D_Tip()
                    btnZero.Enabled = True
                    If btnNext.Enabled = True Then btnNext.Focus()
                Else
                    ParamLockPW.Update_PW_Timeout()
                    MessageBox.Show(cA2D_WGT_out_of_range, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ParamLockPW.Update_PW_Timeout()
                    GlobalConsts.Do_current_protocoll("MessageBox" & vbCrLf)
                    GlobalConsts.Do_current_protocoll(cA2D_WGT_out_of_range & vbCrLf)
                    LbLZeroZeroA2D.Text = CStr(Zero_A2D_Aver)
                    Zero_A2D_Flag = False
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Per-reading handler for the known-weight step. It flags readings outside the sample window,
    ''' completes a skip request, and otherwise averages readings like Do_New_zero, with a wider
    ''' ±7,500,000 limit. Any exception calls DoStop.
    ''' </summary>
    Private Sub Do_Sample_Weight(ByVal cur_A2D As Integer, ByVal Zero_A_2_D As Integer)
        Dim Cur_Time As Integer
        Try
            If cur_A2D >= Min_Sample_Weight_A2D And cur_A2D <= Max_Sample_Weight_A2D Then
                If IsNumeric2(txtSpecifyWeight.Text) Then
                    LbLClickWeight.Text = ""
                    LbLClickWeight.Visible = False
                End If
                Overflow_Sample_Weight_Flag = False
            Else
                LbLClickWeight.Visible = True
                LbLNext2.Visible = False
                Overflow_Sample_Weight_Flag = True
            End If
            ' While skip is requested, each reading only retries the maximum-load test: success
            ' marks the weight defined and moves step 4 to 5, and failure cancels the skip and any
            ' sampling. Nothing else runs for that reading.
            If Weight_SkipTrue_NextFalse_Flag = True Then
                If Test_A2D_Max_Load_Next(Zero_A_2_D) = True Then
                    Weight_defined_flag = True
                    If CurStep = 4 Then
                        CurStep = CurStep + 1
                        btnNext.BackColor = Control.DefaultBackColor
                        Show_Step_Number(CurStep)
                    End If
                Else
                    Weight_SkipTrue_NextFalse_Flag = False
                    Weight_defined_flag = False
                    Sample_Weight_A2D_Flag = False
                End If
                Return
            End If

            ' An invalid weight disables btnReady and shows the maximum applied capacity, unless
            ' the label already shows the invalid-data text.
            If Invalid_sample_weight_Flag = True Then
                btnReady.Enabled = False
                If LbLClickWeight.Text <> csInvalid_Data Then
                    LbLClickWeight.Text = csMaxAppliedCapacity2 & LbLMaximumLoad.Text & " = " & txtMaximumLoad.Text & " " & LbLFullUnit.Text
                    LbLClickWeight.Visible = True
                End If
            End If

            ' Sample_Weight_A2D_Aver is a running sum until more than 1000 ticks have passed since
            ' Sample_Weight_A2D_Start, then becomes the rounded mean stored in A2D_WGT_AVER.
            If Sample_Weight_A2D_Flag Then
                Sample_Weight_A2D_Aver = Sample_Weight_A2D_Aver + Convert.ToInt32(cur_A2D)
                Sample_Weight_A2D_index = (Sample_Weight_A2D_index + 1)
                Cur_Time = GetTickCount()
                If Cur_Time - Sample_Weight_A2D_Start > 1000 Then
                    Sample_Weight_A2D_Aver = CLng(Sample_Weight_A2D_Aver / Sample_Weight_A2D_index)
                    ' In range, the mean ends sampling, enables Next at step 4 and is accepted
                    ' only if Test_A2D_Max_Load_Next passes. Out of range, the user is warned,
                    ' Next is disabled and the weight stays undefined.
                    If Sample_Weight_A2D_Aver > -7500000 And Sample_Weight_A2D_Aver < 7500000 Then
                        Sample_Weight_A2D_Flag = False
                        btnReady.BackColor = System.Drawing.SystemColors.Control
                        If Invalid_sample_weight_Flag = False Then
                            btnReady.Enabled = Flag_PARAM_LOCK_CORRECT_PW
                            txtSpecifyWeight.Enabled = Flag_PARAM_LOCK_CORRECT_PW
                        End If
                        If CurStep = 4 Then btnNext.Enabled = True
                        A2D_WGT_AVER = CInt(Sample_Weight_A2D_Aver)
                        txtA2D_Wgt_Aver.Text = CStr(A2D_WGT_AVER)
                        If Test_A2D_Max_Load_Next(Zero_A_2_D) = True Then
                            Weight_defined_flag = True
                            Do_current_protocoll("(Next) A2D_WGT_AVER = " & CStr(A2D_WGT_AVER))
                            If Weight_SkipTrue_NextFalse_Flag = True Then
                                Do_current_protocoll("(Skip) A2D_WGT_AVER = " & CStr(A2D_WGT_AVER))
                                If CurStep = 4 Then
                                    CurStep = CurStep + 1
                                    btnNext.BackColor = Control.DefaultBackColor
                                    Show_Step_Number(CurStep)
                                End If
                            End If
                        Else
                            Weight_defined_flag = False
                        End If

                    Else
                        ParamLockPW.Update_PW_Timeout()
                        MessageBox.Show(cA2D_WGT_out_of_range, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ParamLockPW.Update_PW_Timeout()
                        Do_current_protocoll("Sub Do_Sample_Weight()->  MessageBox: " & cA2D_WGT_out_of_range)
                        Sample_Weight_A2D_Flag = False
                        btnReady.Enabled = Flag_PARAM_LOCK_CORRECT_PW
                        btnReady.BackColor = System.Drawing.SystemColors.Control
                        btnNext.Enabled = False
                        Weight_defined_flag = False
                    End If
                End If
            Else
                ' When no sampling is active at step 4, the hint offers Next only if btnNext is
                ' already enabled.
                LbLNext.Visible = True
                If CurStep = 4 Then ' to set "Skip in this state"
                    If btnNext.Enabled = True Then
                        LbLNext.Text = cClick_Skip_or_Next_Weight & "."
                    Else
                        LbLNext.Text = cClick_Skip_Weight & "."
                    End If
                End If
            End If
        Catch ex As Exception
            DoStop()
        End Try
    End Sub
    ''' <summary>
    ''' Trims trailing zeros from a resolution string and builds a matching number format. For
    ''' example, "0.500" with 3 decimals becomes "0.5" with 1 decimal and format "0.0"; "0.010"
    ''' becomes "0.01" with format "0.00".
    ''' </summary>
    Private Sub GetNewFormat(ByVal StartDecimal As Byte, ByVal StartResolution As String, _
         ByRef FinalDecimal As Byte, ByRef FinalResolution As String, ByRef FinalFormat As String, ByRef lastDigits As String)
        FinalDecimal = StartDecimal : FinalResolution = StartResolution
        ' For up to 4 decimals, two trailing zeros cut the string to 3 characters and one cuts it
        ' to 4; lastDigits returns the removed zeros, or "" when none were removed.
        If StartDecimal <= 4 Then
            lastDigits = Right_VB7(StartResolution, 2)
            If lastDigits = "00" Then
                FinalResolution = Left_VB7(StartResolution, 3)
                FinalDecimal = CByte(StartDecimal - 2)
            Else
                lastDigits = Right_VB7(StartResolution, 1)
                If lastDigits = "0" Then
                    FinalResolution = Left_VB7(StartResolution, 4)
                    FinalDecimal = CByte(StartDecimal - 1)
                Else
                    lastDigits = ""
                End If
            End If
        Else
            ' Larger decimal codes are treated as 10 plus a digit count: that many trailing
            ' characters go to lastDigits, only the first character is kept, and the format has no
            ' decimals.
            lastDigits = Right_VB7(StartResolution, StartDecimal - 10)
            FinalResolution = Left_VB7(StartResolution, 1)
            FinalDecimal = 0
        End If
        ' A longer resolution without "." in position 2 leaves FinalFormat as the caller passed
        ' it.
        If Len(FinalResolution) > 1 Then
            If Mid(FinalResolution, 2, 1) = "." Then
                Dim strZero As String = New String("0"c, CInt(FinalDecimal))
                FinalFormat = "0" & "." & strZero
            End If
        Else
            FinalFormat = "0"
        End If
    End Sub
    ''' <summary>
    ''' Resolves a resolution index to its text. Indexes up to LastResolutionIndex read
    ''' ResolutionCalib directly; 134–139 reuse entries 6–11 with "0" (134–136) or "00" (137–139)
    ''' appended, so 135 gives ResolutionCalib(7) &amp; "0". Anything else warns and yields "1".
    ''' </summary>
    Private Sub GetFinalResolution(ByVal bytResolutionIndex As Byte, ByRef strFinalResolution As String)
        Dim tempResolution As String
        If bytResolutionIndex < 0 Then
            MsgBox("Index of Array <0")
            Exit Sub
        ElseIf bytResolutionIndex <= LastResolutionIndex Then
            tempResolution = ResolutionCalib(bytResolutionIndex)
        ElseIf bytResolutionIndex >= 134 And bytResolutionIndex <= 139 Then
            If bytResolutionIndex <= 136 Then
                tempResolution = ResolutionCalib(bytResolutionIndex - 128) & "0"
            Else
                tempResolution = ResolutionCalib(bytResolutionIndex - 128) & "00"
            End If
        Else
            MsgBox("Index of Array out of limits")
            tempResolution = "1" : strFinalResolution = tempResolution
            Exit Sub
        End If
        strFinalResolution = tempResolution
    End Sub

    ''' <summary>
    ''' Chains the resolution helpers: resolution text and decimal count for the index, then
    ''' trimming in GetNewFormat, then GetFinalStrain, which produces the returned string from
    ''' Strain. The decimal count passes through a String and back to Byte.
    ''' </summary>
    Private Function Get_WeightInReosolutionFormat(ByVal Strain As Single, ByVal ResolutionIndex As Byte) As String
        Dim lastDigits, Format, strFinalResolution, strFinalStrain, FinalResolution, StartDecimal As String
        Dim FinalDecimal As Byte
        GetFinalResolution(ResolutionIndex, strFinalResolution)
        StartDecimal = CStr(GetDecimals(ResolutionIndex))
        GetNewFormat(CByte(StartDecimal), strFinalResolution, FinalDecimal, FinalResolution, Format, lastDigits)
        GetFinalStrain(Strain, CByte(StartDecimal), FinalDecimal, FinalResolution, lastDigits, Format, strFinalStrain)
        Return strFinalStrain
    End Function

    ''' <summary>
    ''' Maps resolution indexes, in groups of three, to decimal counts from 4 down to 0. The
    ''' extended indexes 134–139 share 3 with indexes 3–5, and unknown indexes warn and fall back to
    ''' 4.
    ''' </summary>
    Private Function GetDecimals(ByVal indexResol As Byte) As Byte
        Dim Decimals As Byte
        Select Case indexResol
            Case 0, 1, 2
                Decimals = 4
            Case 3, 4, 5, 134, 135, 136, 137, 138, 139
                Decimals = 3
            Case 6, 7, 8
                Decimals = 2
            Case 9, 10, 11
                Decimals = 1
            Case 12, 13, 14
                Decimals = 0
            Case 15, 16, 17
                ' Counts of 12 to 15 in the cases below are above 4, so they send GetNewFormat
                ' down its trailing-character branch rather than its zero-trimming branch.
                Decimals = ciFlag_StartZeroNLSAStatus
            Case 18, 19, 20
                Decimals = 12
            Case 21, 22, 23
                Decimals = 13
            Case 24, 25, 26
                Decimals = 14
            Case 27
                Decimals = 15
            Case Else
                MsgBox("Bad decimal Resolution Index" & CStr(indexResol)) : Decimals = 4 : indexResol = 0
        End Select
        Return Decimals
    End Function
#End Region ' Functions
End Class
