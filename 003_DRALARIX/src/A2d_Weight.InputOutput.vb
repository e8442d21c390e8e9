' Turns raw strain readings into display text rounded to a resolution step, reacts to controller
' communication failures, and drives the weight display, error flashing and the eight input/output
' indicators on the form. GetFinalResolution picks a resolution string, GetNewFormat derives from
' it the format, decimal count and trailing digits, and GetFinalStrain rounds and formats a value
' with those three results. Overflow_test feeds Do_Overflow_disable, which sets Overflow_Flag and
' starts Timer1, whose ticks flash every active error through Do_Flash_Text. InitOutputButtons
' must run before Show_Inputs_Status, which paints the created lights from the 8-character strings
' that Read_I_O_Status returns.
Option Strict Off
Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects NewFormat, FinalDecimal and lastDigits as produced by GetNewFormat; the rounded text
    ''' plus lastDigits goes into strFinalStrain, which is left as passed in when the resolution
    ''' matches no case.
    ''' </summary>
    Private Sub GetFinalStrain(ByVal sngStrain As Single, ByVal StartDecimal As Byte, ByVal FinalDecimal As Byte, ByVal strFinalResolution As String, ByVal lastDigits As String, ByVal NewFormat As String, ByRef strFinalStrain As String)
        Dim IntDiff As String, NewStrain1 As Single, PluNewStrain3 As Single, PluNewStrain4 As Single
        Dim DiffPluNewStrain3 As Single, DiffMinusNewStrain4 As Single, IntNewStrain1 As String, Last_Digit_Int1 As Byte
        Dim IntNewStrain3 As String
        Dim NewFinalDecimal As Byte, ftypeMultiplier As Byte
        Dim OffsetMultiplierDiff As Integer

        ' Get Final Decimal:
        NewFinalDecimal = FinalDecimal
        ' A StartDecimal above 4 means 10 plus a count of trailing digits kept outside the number,
        ' e.g. 12 divides the strain by 10^2 and formats it with no decimals.
        If StartDecimal > 4 Then
            ftypeMultiplier = CByte(StartDecimal - 10)
            NewFinalDecimal = 0
            sngStrain = sngStrain / 10 ^ ftypeMultiplier
        End If

        Select Case strFinalResolution
            ' Steps that are powers of ten need no extra work, because Format already rounds to
            ' the decimals in NewFormat.
            Case "1", "0.1", "0.01", "0.001", "0.0001"
                strFinalStrain = Format(sngStrain, NewFormat) & lastDigits
            ' Steps of 2 are rounded by formatting first and then moving an odd last digit half a
            ' step toward the raw value, e.g. resolution "0.02", format "0.00", strain 1.234:
            ' "1.23" is odd, 1.23 < 1.234, so 1.23 + 0.01 = 1.24.
            Case "0.0002", "0.002", "0.02", "0.2", "2"
                'Decimals stay the same in the original format ("0.0000")
                'Round strain to the closest "2" value:
                IntNewStrain1 = Format(sngStrain, NewFormat)
                NewStrain1 = CSng(IntNewStrain1)
                IntNewStrain1 = Right_VB7(IntNewStrain1, 1)
                ' Subtracting the character code of "0" gives the digit's value.
                Last_Digit_Int1 = Asc(IntNewStrain1) - 48
                If Last_Digit_Int1 Mod 2 <> 0 Then
                    'I am in "odd" level
                    IntDiff = Val(strFinalResolution) / 2
                    If NewStrain1 < sngStrain Then
                        NewStrain1 += IntDiff
                    Else
                        NewStrain1 -= IntDiff
                    End If
                End If 'End If IntNewStrain1 Mod 2 <> 0 Then
                'End of calculations
                strFinalStrain = Format(NewStrain1, NewFormat) & lastDigits
            ' Steps of 5 are handled by flooring to ten times the step and then choosing the
            ' nearest of floor, floor + step and floor + 2 × step.
            Case "0.0005", "0.005", "0.05", "0.5", "5", "0.050", "0.500"
                NewStrain1 = sngStrain
                ' A nonzero Byte counts as True, so this branch takes any resolution with
                ' decimals.
                If NewFinalDecimal Then
                    'decimal:
                    OffsetMultiplierDiff = CDbl("1" & Right_VB7(strFinalResolution, NewFinalDecimal)) / 10
                    PluNewStrain3 = Int(NewStrain1 * OffsetMultiplierDiff) / OffsetMultiplierDiff 'decimal
                Else
                    'non-decimal:
                    OffsetMultiplierDiff = 10 ^ (NewFinalDecimal + 1)
                    ' With no decimals the floor is to tens, e.g. resolution "5", strain 23 gives
                    ' 20.
                    PluNewStrain3 = Int(NewStrain1 / OffsetMultiplierDiff) * OffsetMultiplierDiff
                End If 'If NewFinalDecimal Then

                PluNewStrain4 = PluNewStrain3 + Val(strFinalResolution)
                DiffPluNewStrain3 = PluNewStrain3 + 2 * Val(strFinalResolution)
                ' Positive means the strain lies below floor + step; negative means above it.
                DiffMinusNewStrain4 = PluNewStrain4 - NewStrain1
                If DiffMinusNewStrain4 = 0 Then
                    NewStrain1 = PluNewStrain4
                ElseIf DiffMinusNewStrain4 > 0 Then
                    'Going UP
                    If DiffMinusNewStrain4 > NewStrain1 - PluNewStrain3 Then
                        NewStrain1 = PluNewStrain3
                    Else
                        NewStrain1 = PluNewStrain4
                    End If
                Else
                    'Going DOWN
                    If Math.Abs(DiffMinusNewStrain4) > DiffPluNewStrain3 - NewStrain1 Then
                        NewStrain1 = DiffPluNewStrain3
                    Else
                        NewStrain1 = PluNewStrain4
                    End If
                End If ' If DiffMinusNewStrain4 = 0 Then

                IntNewStrain3 = Format(NewStrain1, NewFormat)
                'End of calculations
                strFinalStrain = IntNewStrain3 & lastDigits
            Case Else
                'Using 0/no-resolution
        End Select

        ' With no decimals a leading "0" means the value is zero, so text such as "0" & "00"
        ' collapses to "0"; strFinalStrain must hold at least one character here or Substring
        ' throws.
        If NewFinalDecimal = 0 Then
            If Left_VB7(strFinalStrain, 1) = "0" Then
                strFinalStrain = "0"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the last i characters, or "" when the string is shorter than i.
    ''' </summary>
    Private Function Right_VB7(ByVal s As String, ByVal i As Integer) As String
        Dim n As Integer
        n = s.Length
        If n >= i Then
            Return s.Substring(n - i)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Has no length check, unlike Right_VB7: s must hold at least i characters or Substring
    ''' throws.
    ''' </summary>
    Private Function Left_VB7(ByVal s As String, ByVal i As Integer) As String
        Return s.Substring(0, i)
    End Function
    ''' <summary>
    ''' Indexes up to GlobalConsts.LastResolutionIndex read ResolutionCalib directly; indexes
    ''' &amp;H86 to &amp;H8B reuse entries 6 to 11 with zeros appended.
    ''' </summary>
    Private Sub GetFinalResolution(ByVal bytResolutionIndex As Byte, ByRef strFinalResolution As String)

        If bytResolutionIndex < 0 Then
            MsgBox("Index of Array <0")
        Else
            Dim FinRes As String
            If bytResolutionIndex <= GlobalConsts.LastResolutionIndex Then
                FinRes = GlobalConsts.ResolutionCalib(bytResolutionIndex)

            Else
                ' E.g. &H87 gives entry 7 plus "0", and &H8A gives entry 10 plus "00".
                If (bytResolutionIndex >= &H86) And (bytResolutionIndex <= &H8B) Then
                    If bytResolutionIndex <= &H88 Then
                        FinRes = GlobalConsts.ResolutionCalib(bytResolutionIndex - &H80) & "0"
                    Else
                        FinRes = GlobalConsts.ResolutionCalib(bytResolutionIndex - &H80) & "00"
                    End If
                Else
                    ' Any other index is reported and falls back to a resolution of "1".
                    MsgBox("Index of Array out of limits")
                    FinRes = "1"
                    strFinalResolution = FinRes
                End If 'If (bytResolutionIndex >= &H86) And (bytResolutionIndex <= &H8B) Then
            End If
            strFinalResolution = FinRes
        End If
    End Sub

    ''' <summary>
    ''' Moves trailing zeros of the resolution into lastDigits so the strain is formatted with fewer
    ''' decimals and the zeros are appended afterwards as text.
    ''' </summary>
    Private Sub GetNewFormat(ByVal StartDecimal As Byte, ByVal StartResolution As String, ByRef FinalDecimal As Byte, ByRef FinalResolution As String, ByRef FinalFormat As String, ByRef lastDigits As String)
        'strFinRes will be always with STARTdecimal
        FinalDecimal = StartDecimal 'Init
        FinalResolution = StartResolution 'Init
        If StartDecimal <= 4 Then
            'FinalDecimal<=4
            lastDigits = Right_VB7(StartResolution, 2)
            ' The fixed cut lengths fit five-character resolutions: "0.500" becomes "0.5" with
            ' lastDigits "00" and two fewer decimals.
            If lastDigits = "00" Then 'Non-decimal
                FinalResolution = Left_VB7(StartResolution, 3) 'Minus 2 chars
                FinalDecimal = StartDecimal - 2
            Else
                lastDigits = Right_VB7(StartResolution, 1)
                ' E.g. "0.050" becomes "0.05" with lastDigits "0" and one decimal fewer.
                If lastDigits = "0" Then 'Decimal
                    FinalResolution = Left_VB7(StartResolution, 4) 'Minus 1 char
                    FinalDecimal = StartDecimal - 1
                Else 'No need to reduce the format
                    lastDigits = ""
                End If
            End If 'If lastDigits = "00" then
        Else
            ' E.g. StartDecimal 12 with "500" keeps the first character "5" as the resolution and
            ' "00" as lastDigits.
            lastDigits = Right_VB7(StartResolution, StartDecimal - 10)
            FinalResolution = Left_VB7(StartResolution, 1)
            FinalDecimal = 0 'All characters of "final resolution"
        End If
        ' get "new" format, used for new strain
        If Len(FinalResolution) > 1 Then
            If Mid(FinalResolution, 2, 1) = "." Then
                Dim zeros As String
                zeros = New String("0"c, FinalDecimal)
                FinalFormat = "0." & zeros
            End If
        Else
            FinalFormat = "0"
        End If
    End Sub
    ''' <summary>
    ''' Messages containing "rite Error - Bytes Written " after position 0 and the two listed exact
    ''' messages fall through to the retry prompt; the port-not-open message reopens the port and
    ''' returns, and every other message calls Activate485_adress and returns.
    ''' </summary>
    Private Sub CommunicationTest(ByVal place As Integer, ByVal exp As Exception)

        Dim retryCount As Integer
        Dim msgbox_result As DialogResult
        Dim bycnt As Integer

        Dim msg As String = exp.Message
        Dim find_index As Integer = msg.IndexOf("rite Error - Bytes Written ")
        Select Case find_index
            Case Is > 0
            Case Else
                Select Case msg
                    Case "Write Error - Bytes Written 0 of 1"
                    Case "Input string was not in a correct format."
                    Case "Please initialize and open port before using this method"
                        GlobalConsts.m_CommPort.Close()
                        Print_Log_A2D_Wgt("Comm Error: Please initialize and open port before using this method")
                        A2D_WGT_Flag = True
                        ' Reopens at the current baud rate with 8 data bits, no parity and one
                        ' stop bit.
                        GlobalConsts.m_CommPort.Open(m_LCICPort, GlobalConsts.iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                        Exit Sub
                    Case Else
                        Activate485_adress()
                        Exit Sub
                End Select
        End Select
' Target of the retry jump; retryCount is a local that keeps its value across the jump.
LabelRetryCom16:

        Print_Log_A2D_Wgt("Controller not connected " & place)

        For bycnt = 1 To 10
            ' Ten short beeps falling from 5000 Hz to 500 Hz.
            GlobalConsts.Beep(CInt(5000 / bycnt), 50)
        Next
        msgbox_result = MessageBox.Show("Controller not connected " & place, "Attention!!!", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        A2D_WGT_Flag = False

        Try
            ' Answering Yes closes the port and ends the application instead of retrying.
            If msgbox_result = DialogResult.Yes Then
                GlobalConsts.m_CommPort.Close()
                End_Application()
            End If
            A2D_WGT_Flag = True
            LbLErrorMessage.Text = csPerhaps_card_was_reset
            LbLErrorMessage.Visible = True
            Me.Refresh()
            GlobalConsts.Delay(5000)
            Me.Focus()
            ' Waits 5 seconds for the card before checking the port again; success clears the
            ' reset message and returns.
            If Is_LCIC_Port(m_LCICPort) Then
                LbLErrorMessage.Text = ""
                LbLErrorMessage.Visible = False
                Exit Sub
            End If
            retryCount = retryCount + 1
            ' The prompt is shown at most three times before the application ends.
            If retryCount < 3 Then
                GoTo LabelRetryCom16
            End If
            End_Application()

        Catch ex1 As System.Exception

            MessageBox.Show(ex1.Message, "Attention!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End_Application()
        End Try
        End

    End Sub

    ''' <summary>
    ''' Readings at or beyond ±8388408 hide the digital display and show the overflow or underflow
    ''' text; the text is set after Do_Overflow_disable has made the label visible.
    ''' </summary>
    Private Sub Overflow_test(ByVal a2d As Integer)
        If a2d >= 8388408 Then
            Do_Overflow_disable(False)
            LbLWeight.Text = csOverflow
        ElseIf a2d <= -8388408 Then
            Do_Overflow_disable(False)
            LbLWeight.Text = csUnderflow
        Else
            Do_Overflow_disable(True)
        End If
    End Sub
    ''' <summary>
    ''' FT True means a normal reading: the digital display and unit name show and the text label
    ''' hides.
    ''' </summary>
    Private Sub Do_Overflow_disable(ByVal FT As Boolean)
        DLED_Weight.Visible = FT
        LbLWeight.Visible = Not FT
        lblUnitNameWGT.Visible = FT
        Dim wasOverflow As Boolean = Overflow_Flag
        Overflow_Flag = Not (FT)
        ' Entering overflow starts the flashing timer and locks the controls; they are unlocked
        ' only on the first normal reading after an overflow, so repeated normal readings do not
        ' rerun Blok_AllTxtBoxes.
        If Overflow_Flag Then
            Timer1.Enabled = Overflow_Flag
            Blok_AllTxtBoxes(LbLWeight, True)
        ElseIf wasOverflow Then
            Blok_AllTxtBoxes(LbLWeight, False)
        End If
        ' Any invalid-entry or too-big flag also keeps Timer1 running; nothing in this method
        ' turns Timer1 off.
        If txt_AutoStop_Invalid_flag Then
            Timer1.Enabled = True
        ElseIf txt_IN_Invalid_flag Then
            Timer1.Enabled = True
        ElseIf txt_Out_Invalid_flag Then
            Timer1.Enabled = True
        ElseIf txt_Diff_Invalid_flag Then
            Timer1.Enabled = True
        ElseIf MaxLoadApplied_is_too_big_Flag Then
            Timer1.Enabled = True
        Else
            Exit Sub 'only if we have an error do the timer

        End If
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer_counter += 1
        ' Wraps the counter so it stays within Integer range.
        If Timer_counter > 10000 Then
            Timer_counter = 0
        End If
        ' Blanks the error label each tick; every later call with a true condition overwrites
        ' LbLErrorMessage.Text, so the last true flag in this order is the one shown.
        Do_Flash_Text(True, Timer_counter, LbLErrorMessage, " ", 2)
        Do_Flash_Text(Board_isBuzy_by_another_Application, Timer_counter, LbLErrorMessage, csBoard_isBuzy_by_another_Application, 2)
        ' Passes the label's current text, i.e. whatever the earlier calls in this tick left
        ' there.
        Do_Flash_Text(Card_was_Reset_flag, Timer_counter, LbLErrorMessage, LbLErrorMessage.Text, 3)
        Do_Flash_Text(txt_IN_Invalid_flag, Timer_counter, LbLErrorMessage, txt_IN_ErrMsg, 3)
        Do_Flash_Text(txt_Out_Invalid_flag, Timer_counter, LbLErrorMessage, txt_Out_ErrMsg, 3)
        Do_Flash_Text(txt_AutoStop_Invalid_flag, Timer_counter, LbLErrorMessage, txt_AutoStop_ErrMsg, 5)
        Do_Flash_Text(txt_Diff_Invalid_flag, Timer_counter, LbLErrorMessage, txt_Diff_ErrMsg, 3)
        Do_Flash_Text(MaxLoadApplied_is_too_big_Flag, Timer_counter, LbLErrorMessage, "err16", 3)
        ' Do_Flash_Text also copies the overflow text into LbLErrorMessage while flashing
        ' LbLWeight.
        Do_Flash_Text(Overflow_Flag, Timer_counter, LbLWeight, LbLWeight.Text, 5)
        Do_Flash_Text(Setpoint_is_defined_Flag(1), Timer_counter, LbLErrorMessage, cSetpointMsg, 2)
    End Sub
    ''' <summary>
    ''' Creates eight output switches in Gr_Outputs and eight labels and lights in Gr_Inputs,
    ''' copying size and style from the hidden design-time templates LBL_In and Light_In.
    ''' </summary>
    Private Sub InitOutputButtons()
        Dim ii As Integer
        Dim iNbOfRollers As Integer = ciTruckStatusReady
        Dim iNbOfLights As Short = 10

        ' This method populates the outputs
        LanroBexOUT.Visible = False
        For ii = 1 To 8
            Try
                swtOutput(ii) = New LanroBex.LanroBex
                Output_button_Clicked_Flag2(ii) = 0
                Gr_Outputs.Controls.Add(swtOutput(ii))
                Dim pw As Single
                Dim ph As Single
                Dim pl As Single
                Dim pt As Single
                ' Example: a group 800 wide gives switches 60 wide, with switch 1 at x = 90 and
                ' switch 2 at x = 174.
                pw = 0.075 * Gr_Outputs.Width ' Element Width = 87/1200(image)
                ph = Gr_Outputs.Height
                pl = ph * 0.2 - 2 'Element Left = 7.25/10.25(image)
                pt = 30 + pw + (ii - 1) * 1.4 * pw  '10.25/14(image)
                ph = ph * 0.62 + 7 '6.5/10

                ' pt holds the horizontal position and pl the vertical one.
                swtOutput(ii).Location = New Point(pt, pl)
                swtOutput(ii).Size = New Size(pw, ph)

                swtOutput(ii).Name = "swtOutput"
                swtOutput(ii).Text = ii.ToString
                swtOutput(ii).Text_Off = ii.ToString
                swtOutput(ii).Font = New System.Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))
                swtOutput(ii).Depth = 6
                swtOutput(ii).Bevel.Style = 3
                swtOutput(ii).ActiveLedColor = Color.OrangeRed
                swtOutput(ii).Tag = ii.ToString
                swtOutput(ii).Visible = True

                ' All switches share these handlers; Tag holds the switch number.
                AddHandler swtOutput(ii).Click, AddressOf ImsSwtchOut_Click
                AddHandler swtOutput(ii).MouseMove, AddressOf ImsSwtchOut_MouseMove
                ' In mode 1 the switch bounds are recorded and the switch disabled; otherwise the
                ' bounds are set to −10.
                If OutputMode(ii) = 1 Then
                    OutputTop(ii) = swtOutput(ii).Top
                    OutputBottom(ii) = swtOutput(ii).Top + swtOutput(ii).Height
                    OutputLeft(ii) = swtOutput(ii).Left
                    OutputRight(ii) = swtOutput(ii).Left + swtOutput(ii).Width
                    swtOutput(ii).Enabled = False
                Else
                    OutputTop(ii) = -10
                    OutputBottom(ii) = -10
                    OutputLeft(ii) = -10
                    OutputRight(ii) = -10
                    swtOutput(ii).Enabled = True
                End If

                ' I have to create the label => (new...)
                LBL_In.Visible = False
                LBL_In_Arr(ii) = New Label
                Gr_Inputs.Controls.Add(LBL_In_Arr(ii))

                pw = 0.08 * Gr_Inputs.Width ' Element Width = 87/1200(image)
                ph = Gr_Inputs.Height
                pt = LBL_In.Top
                pl = LBL_In.Left + (ii - 1) * 1.3 * pw
                ' Resizes the template itself; each created label takes this width.
                LBL_In.Width = CInt(pw + 2 + 3)

                ph = ph * 0.65

                LBL_In_Arr(ii).Location = New Point(pl, pt)
                LBL_In_Arr(ii).Size = New Size(LBL_In.Width, LBL_In.Height)
                LBL_In_Arr(ii).Name = "LBL_In_Arr"

                LBL_In_Arr(ii).BorderStyle = LBL_In.BorderStyle
                LBL_In_Arr(ii).TextAlign = LBL_In.TextAlign
                LBL_In_Arr(ii).BackColor = LBL_In.BackColor

                LBL_In_Arr(ii).BringToFront()
                LBL_In_Arr(ii).Text = ii.ToString
                LBL_In_Arr(ii).Font = New System.Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))
                LBL_In_Arr(ii).Tag = ii.ToString
                LBL_In_Arr(ii).Visible = True

                Light_In.Visible = False
                Light_In_Arr(ii) = New NineRays.Win.Widgets.Light
                Gr_Inputs.Controls.Add(Light_In_Arr(ii))

                pw = Gr_Inputs.Width
                ph = Gr_Inputs.Height
                pt = Light_In.Top
                pw /= 7
                ph = ph * 0.65
                Light_In_Arr(ii).BringToFront()
                ' Each light reuses its label's horizontal position, so the two stay aligned.
                Light_In_Arr(ii).Location = New Point(pl, pt)
                Light_In_Arr(ii).Size = New Size(LBL_In.Width - 2, Light_In.Height + 2)

                Light_In_Arr(ii).Name = "Light_In_Arr"
                Light_In_Arr(ii).Text = ii.ToString
                Light_In_Arr(ii).Font = New System.Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))
                Light_In_Arr(ii).Tag = ii.ToString
                Light_In_Arr(ii).Bevel.Style = 6
                Light_In_Arr(ii).Visible = True
                Light_In_Arr(ii).BackColor = Light_In.BackColor
                Light_In_Arr(ii).ForeColor = Light_In.ForeColor

            Catch ex As Exception
                Print_Log_A2D_Wgt("InitOutputButtons() ex " & ex.Message)
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Repaints only the lights whose character changed since the previous status string.
    ''' </summary>
    Private Sub Show_Inputs_Status()
        If Prev_Input_Status_String = Cur__Input_Status_String Then Exit Sub 'not change
        ' An empty previous string becomes "22222222", so every "0" or "1" differs and all lights
        ' are painted the first time.
        If Prev_Input_Status_String = "" Then Prev_Input_Status_String = "22222222"
        Dim ichar As Char
        Dim ii As Integer
        Dim jj As Integer
        For ii = 1 To 8
            Try
                ichar = Cur__Input_Status_String.Substring(ii - 1, 1)
                If Prev_Input_Status_String.Substring(ii - 1, 1) <> ichar Then
                    ' Characters map in reverse: the first character drives light 8 and the eighth
                    ' drives light 1.
                    jj = 8 - ii + 1
                    Try
                        If ichar = "1" Then
                            Light_In_Arr(jj).BackColor = Inp_BackColor_On
                            Light_In_Arr(jj).ForeColor = Inp_ForeColor_On
                            Light_In_Arr(jj).Value = 100
                            Light_In_Arr(jj).Maximum = 100
                        Else
                            Light_In_Arr(jj).BackColor = Inp_BackColor_Off
                            Light_In_Arr(jj).ForeColor = Inp_ForeColor_Off
                            Light_In_Arr(jj).Value = 0
                            Light_In_Arr(jj).Maximum = 100
                        End If
                    Catch ex As Exception
                        Print_Log_A2D_Wgt("Show_Inputs_Status() ex1 " & ex.Message)
                    End Try
                End If
            Catch ex As Exception
                Print_Log_A2D_Wgt("Show_Inputs_Status() ex2 " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Returns the first 8 reply characters only when all are "0" or "1"; a short or malformed
    ''' reply returns "" without retrying.
    ''' </summary>
    Private Function Read_I_O_Status(ByVal I_O As String) As String
        Dim strError As String

        ' Reset on each call, so every read gets its own retry budget.
        cExErrorTimeOutCounter = 0

        While True '' in case Error - check again
            Try
                GlobalConsts.m_CommPort.WriteCOM(I_O)
                GlobalConsts.Delay(10)
                'Read from LCIC
                Dim iLength As Integer
                iLength = GlobalConsts.m_CommPort.ReadCOM(10)
                If iLength >= 8 Then
                    Dim ImputStatus_ As String
                    ImputStatus_ = GlobalConsts.m_CommPort.InputStreamString
                    ImputStatus_ = ImputStatus_.Substring(0, 8)
                    Dim strOK As String
                    Dim ii As Integer
                    strOK = "0"
                    For ii = 0 To 7
                        Select Case ImputStatus_.Substring(ii, 1)
                            Case "0", "1"
                            Case Else
                                strOK = ""
                                Exit For
                        End Select
                    Next ii
                    If strOK = "" Then
                        Return ""
                    End If
                    Return ImputStatus_
                Else
                    Print_Log_A2D_Wgt("I_O2= " & I_O)
                    Return ""
                End If
            Catch ex As Exception
                strError = ex.Message
                Print_Log_A2D_Wgt("#" & LbLCounterD.Text & "I_O3= " & I_O & "   ex.Message" & ex.Message)
                ' A timeout only retries; any other error also shows the communication error after
                ' 100 ms.
                If strError <> "Read Error: Timeout error" Then
                    GlobalConsts.Delay(100)
                    ShowCommunicationError()
                End If
                cExErrorTimeOutCounter += 1
                ' Failures 1 to 4 retry after 20, 40, 60 and 80 ms; the fifth shows the error and
                ' returns "".
                Select Case cExErrorTimeOutCounter
                    Case Is < 5
                        GlobalConsts.Delay(20 * cExErrorTimeOutCounter)
                        Continue While
                    Case Else
                        ShowCommunicationError()
                        Read_I_O_Status = ""
                        Exit While
                End Select
            End Try
        End While
    End Function

    ''' <summary>
    ''' With Min_nod n the control turns black at multiples of 2n and red at the odd multiples of n,
    ''' e.g. n = 3 gives red at 3, 9, 15 and black at 6, 12; other ticks leave it unchanged.
    ''' </summary>
    Private Sub Do_Flash_Text(ByVal Condition As Boolean, ByVal Counter_ As Integer, ByVal Control_Err As Control, ByVal ErrText As String, ByVal Min_nod As Integer)
        If Condition Then
            LbLErrorMessage.Text = ErrText
            If Counter_ Mod (2 * Min_nod) = 0 Then
                Control_Err.ForeColor = Color.Black
                Control_Err.Font = Get__Font(Control_Err, 1)
            ElseIf Counter_ Mod Min_nod = 0 Then
                Control_Err.ForeColor = Color.Red
                Control_Err.Font = Get__Font(Control_Err, 3)
            End If
        Else
            ErrText = ""
        End If
    End Sub

    ''' <summary>
    ''' Does nothing until Activated_form_Flag is set; FT True disables btnStart, btnSuspendResume
    ''' and the other controls, and False re-enables them and clears the error label.
    ''' </summary>
    Private Sub Blok_AllTxtBoxes(ByVal sender As System.Object, ByVal FT As Boolean)
        If Not Activated_form_Flag Then
            Exit Sub
        End If
        SetButtonAsEnabled(btnStart, Not FT)
        btnSuspendResume.Enabled = Not FT
        ' sender ends enabled in both branches, so the locked control itself stays usable.
        If FT Then
            sender.Enabled = FT
        Else
            sender.Enabled = Not (FT)
            LbLErrorMessage.Text = ""
        End If

        Do_controls_Enabled(Not (FT))
    End Sub

    ''' <summary>
    ''' Repaints the form whenever it is moved.
    ''' </summary>
    Private Sub A2d_Weight_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Me.Refresh()
    End Sub
End Class
