' Exchanges values with the LCIC controller over m_CommPort and shows the results on this form.
' Read_LCIC_WIM, Read_LCIC_WIM3 and Write_LCIC_WIM send through Get_Response_From_LCIC, which
' reopens the port and makes up to five attempts. They accept a reply only if it starts with the
' register number, then cut the value out before the last CR or before "OK". When Read_LCIC_WIM
' keeps getting mismatched replies, Exit_From_XXX_mode asks the user, then sends "t" and repeated
' "x" until the board reports an exit. Read_Filters_Parameters fills per-channel arrays through
' these reads, while Show_Outputs_Status, Card_was_Reset and the key handler update the display
' from status strings and key presses.
Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    Private Const ciMainLed_Axle_Accepted As Integer = 73
    ''' <summary>
    ''' Marker value in Output_button_Clicked_Flag2: when Show_Outputs_Status meets it, it
    ''' re-enables the matching output switch and resets the entry to 0.
    ''' </summary>
    Private Const ciTruckStatusStop As Integer = 22

    ''' <summary>
    ''' Default for each channel's max zero shift. It is preloaded into LBLWork and also passed to
    ''' Read_LCIC_WIM, so the CSng conversion still gets a number when the board read fails.
    ''' </summary>
    Private Const cD_MaxZeroShift As String = "500"

    ''' <summary>
    ''' Same text that Read_LCIC_WIM3 searches for literally in a reply, to mark the control yellow
    ''' instead of taking a value.
    ''' </summary>
    Private Const csBoardDefaultValue As String = "-1.797693e+308"
    ''' <summary>
    ''' Card_was_Reset compares the error label with this text so that it is never saved as the
    ''' previous message to restore.
    ''' </summary>
    Private Const csPerhaps_card_was_reset As String = "Perhaps controller was reset"

#Region "--- Receive response from LCIC during Communication on MUX line  ---"

    ''' <summary>
    ''' Maps form shortcuts to actions; most keys only set or toggle form flags rather than talking
    ''' to the board at once, and letters pressed without Ctrl do nothing.
    ''' </summary>
    Private Sub Control_Key_I(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.A
                ' Needs both Ctrl and Shift; the hello flag is raised only when the board search
                ' is allowed and Flag_Version_APPL is set, and the label then shows the APPL
                ' marker.
                If e.Control And e.Shift Then
                    Flag_Allow_Find_Board_Using_AppL = Allow_Find_Board_Using_AppL()

                    If Flag_Allow_Find_Board_Using_AppL Then
                        If Flag_Version_APPL Then
                            LbLErrorMessage.Text = "APPL----"
                            LbLErrorMessage.Visible = True
                            Flag_Apllication_Send_to_board_Hello = True
                        End If
                    End If
                End If
            Case Keys.D
                If e.Control Then
                    ' Ctrl+D cycles the detail level through five values: 0, 1, 2, 3, 4, then back
                    ' to 0.
                    iFlag_Show_Details4Garlevik += 1
                    If iFlag_Show_Details4Garlevik > 4 Then
                        iFlag_Show_Details4Garlevik = 0
                    End If
                End If


            Case Keys.F
                If e.Control Then
                    Run_Find_Best_Filters()
                End If


            Case Keys.I
                If e.Control Then
                    Do_CTRL_I()
                End If

            Case Keys.L
                If e.Control Then
                    Flag_CTRL_L = True
                End If

            Case Keys.R
                If e.Control Then
                    Flag_CTRL_R = True
                End If

            Case Keys.S
                If e.Control Then
                    Flag_CTRL_S = True
                End If

                'ctrl - W - For Current Status
            Case Keys.W
                If e.Control Then
                    Flag_Read_Truck_Report_from_Board = True
                End If

            Case Keys.Q
                If e.Control Then
                    Frm_Simulator.Show()
                End If

            Case Keys.B
                If e.Control Then
                    ' Ctrl+B toggles rather than sets, so a second press switches the display
                    ' back.
                    Flag_CTRL_B_Show_LAW = Not Flag_CTRL_B_Show_LAW
                End If


        End Select
    End Sub
    Private Sub A2d_Weight_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Control_Key_I(e)
    End Sub

    ''' <summary>
    ''' Sends a write command and shows the echoed value in txtControl. The value is the text after
    ''' the one separator that follows the number and before the character that precedes "OK".
    ''' Example: number "12" and reply "12 3.5 OK" put OK at index 7, so Substring(3, 7 - 2 - 2)
    ''' gives "3.5", which is then formatted with sResponseFormat. sResponse is cleared when no
    ''' reply arrives or the reply is shorter than the number; otherwise it keeps the raw reply.
    ''' </summary>
    Private Sub Write_LCIC_WIM(ByVal W_command As String, ByVal R_command_number As String, ByVal txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String)
        Dim iRespStartIndex, iRespFinishIndex, iRespLength, iRCNLength, iRespOKIndex As Int32
        Dim sRPrevResponse As String

        If Get_Response_From_LCIC(W_command, 25, sResponse) Then
            sRPrevResponse = sResponse

            iRespLength = sResponse.Length

            iRCNLength = R_command_number.Length
            If iRespLength >= iRCNLength Then
                If sResponse.Substring(0, iRCNLength) = R_command_number Then

                    iRespOKIndex = sRPrevResponse.IndexOf("OK")

                    ' If OK sits at or before the number length (but is present), the control is
                    ' left unchanged; a non-numeric value is shown as received.
                    If iRespOKIndex > iRCNLength Then
                        sRPrevResponse = sRPrevResponse.Substring(iRCNLength + 1, iRespOKIndex - iRCNLength - 2)
                        If GlobalConsts.IsNumeric2(sRPrevResponse) Then
                            txtControl.Text = Convert.ToSingle(sRPrevResponse).ToString(sResponseFormat)
                        Else
                            txtControl.Text = sRPrevResponse

                        End If
                    ElseIf iRespOKIndex = -1 Then
                        ' With no OK in the reply, another ReadCOM(6) is made and its text taken
                        ' from InputStreamString.
                        GlobalConsts.m_CommPort.ReadCOM(6)
                        sRPrevResponse = GlobalConsts.m_CommPort.InputStreamString
                    End If
                Else
                End If
            Else
                sResponse = ""
            End If

        Else
            sResponse = ""
        End If
    End Sub

#End Region

#Region "--- Read response from LCIC  ---"

    ''' <summary>
    ''' Single-attempt exchange that bypasses Write_R_W and Read_Data_from_Board. The command is
    ''' written whole, and after Delay(20) ReadCOM(16) is taken. A numeric reply is reformatted to
    ''' three decimals, e.g. "12.5" becomes "12.500" under the current culture. The port is closed
    ''' on each return path, and any exception gives False with an empty ResponseString.
    ''' </summary>
    Private Function Do_High_Speed_LCIC_WIM_Command(ByVal CommandString As String, ByRef ResponseString As String) As Boolean
        Try
            ' Closing first means the Open below always starts from a closed port; the port is
            ' then opened at the current baud rate with 8 data bits, no parity and one stop bit,
            ' as in Get_Response_From_LCIC.
            GlobalConsts.m_CommPort.Close()
            A2D_WGT_Flag = True

            GlobalConsts.m_CommPort.Open(m_LCICPort, GlobalConsts.iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            Dim ldwWriteInfinity As Long = 0

            Try

                GlobalConsts.m_CommPort.WriteCOM(CommandString)
                GlobalConsts.Delay(20)
                GlobalConsts.m_CommPort.ReadCOM(16)
                ResponseString = GlobalConsts.m_CommPort.InputStreamString

                If GlobalConsts.IsNumeric2(ResponseString) Then
                    ResponseString = Convert.ToSingle(ResponseString).ToString("0.000")
                End If

                GlobalConsts.m_CommPort.Close()
                Return True
            Catch ex As Exception
                ResponseString = ""
                GlobalConsts.m_CommPort.Close()
                Return False
            End Try
        Catch ex As Exception
            ResponseString = ""
            GlobalConsts.m_CommPort.Close()
            Return False
        End Try
    End Function

#End Region

    Private Sub MenuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        Close()
    End Sub
    ''' <summary>
    ''' Repaints the eight output switches from Cur__Output_Status_String, one character per output.
    ''' It returns early when the string equals the previous one and the entries of
    ''' Output_button_Clicked_Flag2 for 1 to 8 add up to 0. The string needs at least eight
    ''' characters, since each of the first eight is read with Substring.
    ''' </summary>
    Private Sub Show_Outputs_Status()
        Dim i As Int32
        Dim sChar As Char
        Dim iButtonNumber, iSumButtonPressed As Integer

        iSumButtonPressed = 0

        If Cur__Output_Status_String = Prev_Output_Status_String Then
            For i = 1 To 8
                iSumButtonPressed += Output_button_Clicked_Flag2(i)
            Next
            If iSumButtonPressed = 0 Then
                Exit Sub
            End If
        End If

        ' An empty previous string is replaced by one whose characters match neither "0" nor "1",
        ' so on that call every switch differs and is repainted.
        If Prev_Output_Status_String = "" Then Prev_Output_Status_String = "22222222"

        Dim InactiveColor As System.Drawing.Color = System.Drawing.Color.Red
        Dim ActiveColor As System.Drawing.Color = System.Drawing.Color.Green

        For i = 1 To 8
            sChar = CChar(Cur__Output_Status_String.Substring(i - 1, 1))
            If Prev_Output_Status_String.Substring(i - 1, 1) <> CStr(sChar) Then
                ' Characters map to switches in reverse order: character 1 drives switch 8 and
                ' character 8 drives switch 1. E.g. "10000000" makes switch 8 red and unchecked
                ' and, where changed, the other seven green and checked.
                iButtonNumber = (8 - i) + 1
                ' A "1" paints both LED colors red and unchecks the switch; any other character
                ' paints both green and checks it.
                If CStr(sChar) = "1" Then
                    swtOutput(iButtonNumber).ActiveLedColor = InactiveColor
                    swtOutput(iButtonNumber).InactiveLedColor = InactiveColor
                Else
                    swtOutput(iButtonNumber).ActiveLedColor = ActiveColor
                    swtOutput(iButtonNumber).InactiveLedColor = ActiveColor
                End If
                swtOutput(iButtonNumber).Checked = Not (CStr(sChar) = "1")
            End If

            ' Unlike the repaint above, this uses index i directly, not the reversed switch
            ' number.
            If Output_button_Clicked_Flag2(i) = ciTruckStatusStop Then
                swtOutput(i).Enabled = True
                Output_button_Clicked_Flag2(i) = 0
            End If

        Next

    End Sub
    ''' <summary>
    ''' Loads the speed format and, for channels 1 and 2, the filter, max zero shift and WIM
    ''' threshold; nothing is read when the virtual controller is in use. Each channel value passes
    ''' through LBLWork, which is first set to the same default given to Read_LCIC_WIM. That way the
    ''' label still holds a convertible number when the read exits without writing to it.
    ''' </summary>
    Private Sub Read_Filters_Parameters()
        If GlobalConsts.Virtual_LCIC_Flag Then Exit Sub

        GlobalConsts.Delay(300)

        Dim dSpeedDec As String
        Read_LCIC_WIM(getRAddr(0, ciA315_SpeedFormat), LBLWork, "0", dSpeedDec, "0")
        ' An empty or unset reply counts as 0 decimals; 1 gives "0.0", 2 gives "0.00", and
        ' anything else, such as 0 or 3, gives "0".
        If dSpeedDec = "" Then dSpeedDec = "0"
        Select Case CInt(dSpeedDec)
            Case 1
                Speed_Format = "0.0"
            Case 2
                Speed_Format = "0.00"
            Case Else
                Speed_Format = "0"
        End Select

        'Read Filter from board to Ch array.
        Dim sDQuautDec As String
        LBLWork.Text = "50"
        Read_LCIC_WIM(getRAddr(1, ciA23_Filter1), LBLWork, "0", sDQuautDec, "50")
        iFilterForCh(1) = CInt(LBLWork.Text)

        LBLWork.Text = "50"
        Read_LCIC_WIM(getRAddr(2, ciA23_Filter1), LBLWork, "0", sDQuautDec, "50")
        iFilterForCh(2) = CInt(LBLWork.Text)

        LBLWork.Text = cD_MaxZeroShift
        Read_LCIC_WIM(getRAddr(1, ciA330_MaxZeroShift), LBLWork, "0", sDQuautDec, cD_MaxZeroShift)
        fMaxZeroShiftCh(1) = CSng(LBLWork.Text)
        LBLWork.Text = cD_MaxZeroShift
        Read_LCIC_WIM(getRAddr(2, ciA330_MaxZeroShift), LBLWork, "0", sDQuautDec, cD_MaxZeroShift)
        fMaxZeroShiftCh(2) = CSng(LBLWork.Text)

        LBLWork.Text = "50"
        ' Thresholds are shown with Resolution_Format and parsed back with CSng, so the stored
        ' value carries that format's rounding.
        Read_LCIC_WIM(getRAddr(1, ciA42_WIM_THRESHOLD_N), LBLWork, Resolution_Format, sDQuautDec, "50")
        fWimThresholdForCh(1) = CSng(LBLWork.Text)
        LBLWork.Text = "50"
        Read_LCIC_WIM(getRAddr(2, ciA42_WIM_THRESHOLD_N), LBLWork, Resolution_Format, sDQuautDec, "50")
        fWimThresholdForCh(2) = CSng(LBLWork.Text)
    End Sub

    ''' <summary>
    ''' Asks for exit confirmation with No as the default button and returns True only on Yes. When
    ''' Start_Flag is set, the prompt mentions the Fast Mode; on Yes the flag is cleared and "x" is
    ''' written twice, 500 ms apart, through m_CommPort without reopening it.
    ''' </summary>
    Private Function WarningBeforeExit() As Boolean
        Dim strMessage As String = GlobalConsts.sAreUsureUwant2ExitFromLCW
        If Start_Flag Then strMessage += ControlChars.Cr + " (Please note, the Fast Mode will be stopped.)"

        Dim dlgResult As DialogResult = MessageBox.Show(strMessage, "Attention!!!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        Refresh()

        If dlgResult = DialogResult.Yes Then
            If Start_Flag Then
                Start_Flag = False
                GlobalConsts.m_CommPort.WriteCOM("x")
                Threading.Thread.Sleep(500)
                GlobalConsts.m_CommPort.WriteCOM("x")
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Treats a status string shorter than 8 characters as a controller reset and returns True;
    ''' otherwise it returns False. Each short string restarts Card_was_Reset_Start, so the saved
    ''' error text is restored only after more than 5000 GetTickCount units pass with no short
    ''' string, and only if a reset was flagged.
    ''' </summary>
    Private Function Card_was_Reset(ByVal Cur__InOutput_Status_String As String) As Boolean

        If Cur__InOutput_Status_String.Length < 8 Then  ' in bits. 

            Card_was_Reset_Start = GlobalConsts.GetTickCount()
            Card_was_Reset_flag = True

            ' The current error text is saved for later restore unless it is empty or already the
            ' reset message, so repeated resets keep the first real message.
            If LbLErrorMessage.Text <> "" Then
                If LbLErrorMessage.Text <> csPerhaps_card_was_reset Then
                    PrevErrorMessage = LbLErrorMessage.Text
                Else
                End If
            End If

            LbLErrorMessage.Refresh()
            ' The sound is skipped while iFlag_Apll_Sends2Board_HelloStart is nonzero.
            If iFlag_Apll_Sends2Board_HelloStart = 0 Then
                Do_Sound(5)
            End If
            Timer1.Enabled = True

            Return True
        End If

        ' Restoring also disables Timer1 and restarts Card_was_Reset_Start, so the next restore
        ' needs another full interval.
        If GlobalConsts.GetTickCount() - Card_was_Reset_Start > 5000 Then
            If Card_was_Reset_flag = True Then
                LbLErrorMessage.Text = PrevErrorMessage
                Timer1.Enabled = False
                Card_was_Reset_flag = False
                Card_was_Reset_Start = GlobalConsts.GetTickCount()
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Checks Card_Response for the given mode and, with the user's consent, takes the controller
    ''' out of it. Returns 3 when the first seven characters of XXX_mode do not occur in the reply.
    ''' Returns 0 when the user declines, after the port config is saved. Returns 1 once the board
    ''' answers with "Exit from" or "ms=". Read_LCIC_WIM uses 1 to retry its read and 0 to end the
    ''' application.
    ''' </summary>
    Private Function Exit_From_XXX_mode(ByVal Card_Response As String, ByVal XXX_mode As String) As Int32

        Dim iCounterOfTrials As Int32
        Dim iLengthOfResp As Int32
        Dim iSleepRead1 As Int32
        Dim iSleepRead2 As Int32
        Dim iSleepRead1End As Int32
        Dim sResponse As String
        Dim iFlagReset_Zero_ResponseLength As Int32 = 800
        Dim sPromptNote As String
        Dim iExitFromXXX_Mode As Int32
        Dim sMain_message As String = "--->   PLEASE MAKE SURE THAT INPUT #1 IS OFF!!!   <---"
        Dim i7FirstSymbolOfResponse As String

        Dim dlgResult As DialogResult
        Dim sContinueNODontStop As String
        Dim sContinueNoIgnoreResp As String

        Dim e As Exception

        iSleepRead2 = 200
        iSleepRead1End = 1500
        iSleepRead1 = 150

        ' XXX_mode must have at least seven characters; "Wim-mode" is matched as "Wim-mod", and
        ' "CW-mode" over its whole name.
        i7FirstSymbolOfResponse = XXX_mode.Substring(0, 7)


        sContinueNODontStop = "If you click 'No' this application will terminate."

        sContinueNoIgnoreResp = "If you click 'No' last action will be ignored."
        ' With iEnd1_or_Ignore0 = 1, the prompt warns that No ends the application; otherwise it
        ' warns that No ignores the last action.
        If GlobalConsts.iEnd1_or_Ignore0 = 1 Then sPromptNote = sContinueNODontStop Else sPromptNote = sContinueNoIgnoreResp

        Select Case XXX_mode
            Case "Cow-mode" : iSleepRead1End = 2300 'Cow-mode
                sMain_message = ""
            Case "Wim-mode" : iSleepRead1End = 6000 'Wim - mode
            Case "CW-mode" : iSleepRead1End = 6000 'Counter wheel - mode
            Case "CHW-mode" : iSleepRead1End = 6000 'Classified(Chain) Wheel mode
                sMain_message = ""
            Case "CAW-mode" : iSleepRead1End = 6000 'Classified(Advance) Wheel mode
                sMain_message = ""
            Case "Fill-mode" : iSleepRead1End = 5000 'FillMode
            Case "Liw-mode" : iSleepRead1End = 5000 'Liw-Mode
            Case "Catch-mode", "Sort-mode" : iSleepRead1End = 6000 'Catch or Sort  - mode
                sMain_message = ""
            Case "FLW-mode" : iSleepRead1End = 6000 'Free Length Wim mode
                sMain_message = ""
        End Select

        iSleepRead1 = CInt(0.1 * iSleepRead1End)

        If Card_Response.IndexOf(i7FirstSymbolOfResponse) > -1 Then
            ' After this only Wim-mode and Liw-mode keep the input #1 warning; the Select above
            ' cleared it for some modes, and this clears the rest.
            If Not (XXX_mode = "Wim-mode") And Not (XXX_mode = "Liw-mode") Then
                sMain_message = ""
            End If

            dlgResult = MessageBox.Show("The controller is in " & XXX_mode & ". Take it out of this mode?" & vbCrLf & sMain_message & vbCrLf & sPromptNote, "Attention!!!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If dlgResult = DialogResult.Yes Then

                Try
                    Refresh()
                    GlobalConsts.F_SEL_PRT.Refresh()
                    ' "t" is written once; then "x" is written on each pass until the reply
                    ' contains "Exit from" or "ms=". The loop has no pass limit and ends only on
                    ' that marker or an exception.
                    GlobalConsts.m_CommPort.WriteCOM("t")
                    System.Threading.Thread.Sleep(200)

                    Do While True


                        GlobalConsts.m_CommPort.WriteCOM("x")

                        ' The wait message and progress bar appear only when A2D_WGT_Flag is set,
                        ' which every port reopen in this class does.
                        If A2D_WGT_Flag Then
                            LbLErrorMessage.Text = "Wait please!..."
                            LbLErrorMessage.Visible = True

                            ProgressBar0.Value = 80
                            ProgressBar0.Maximum = 100
                            ProgressBar0.Visible = True
                            Refresh()
                        End If

                        ' Each pass waits 800 ms before ReadCOM(50), 150 ms after it, and 200 ms
                        ' before the next "x"; e.g. three silent passes take about 3450 ms.
                        System.Threading.Thread.Sleep(iFlagReset_Zero_ResponseLength)
                        iLengthOfResp = GlobalConsts.m_CommPort.ReadCOM(50)
                        System.Threading.Thread.Sleep(150)

                        If iLengthOfResp > 0 Then
                            sResponse = GlobalConsts.m_CommPort.InputStreamString


                            If sResponse.IndexOf("Exit from") >= 0 Or sResponse.IndexOf("ms=") >= 0 Then
                                ' The extra 1200 ms wait comes before the message is cleared, and
                                ' the function then returns 1 below.
                                System.Threading.Thread.Sleep(1200)
                                LbLErrorMessage.Text = ""
                                LbLErrorMessage.Visible = False
                                ProgressBar0.Visible = False
                                Exit Do
                            Else
                                System.Threading.Thread.Sleep(iSleepRead2)
                                Continue Do
                            End If

                        End If
                        System.Threading.Thread.Sleep(iSleepRead2)
                    Loop
                Catch e
                    ' On any exception the port is closed and reopened with the same settings, and
                    ' the exchange repeats without the 1200 ms wait. Each pass without the marker
                    ' moves the bar up by 10 while it stays below Maximum, e.g. from 80 to 90 and
                    ' no further with a maximum of 100.
                    GlobalConsts.m_CommPort.Close()
                    GlobalConsts.m_CommPort.Open(m_LCICPort, GlobalConsts.iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)

                    Do While True

                        GlobalConsts.m_CommPort.WriteCOM("x")

                        System.Threading.Thread.Sleep(iFlagReset_Zero_ResponseLength)
                        Try
                            iLengthOfResp = GlobalConsts.m_CommPort.ReadCOM(50)
                        Catch e
                            GlobalConsts.DoStop()
                        End Try

                        If iLengthOfResp > 0 Then
                            sResponse = GlobalConsts.m_CommPort.InputStreamString

                            If sResponse.IndexOf("Exit from") >= 0 Or sResponse.IndexOf("ms=") >= 0 Then
                                LbLErrorMessage.Text = ""
                                LbLErrorMessage.Visible = False
                                ProgressBar0.Visible = False

                                iExitFromXXX_Mode = 1
                                Return iExitFromXXX_Mode
                            Else
                                If ProgressBar0.Value + 10 < ProgressBar0.Maximum Then
                                    ProgressBar0.Value += 10
                                End If
                                System.Threading.Thread.Sleep(iSleepRead2)
                            End If
                        Else
                            If ProgressBar0.Value + 10 < ProgressBar0.Maximum Then
                                ProgressBar0.Value += 10
                            End If
                            System.Threading.Thread.Sleep(iSleepRead2)
                        End If
                    Loop
                End Try
                GlobalConsts.F_SEL_PRT.Refresh()
                Return 1 'Continue because user clicked 'Yes'
            Else
                GlobalConsts.F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                Return 0
            End If
        End If
        Return 3
    End Function

    ''' <summary>
    ''' Reads one value, shows it in txtControl formatted with sResponseFormat, and returns the raw
    ''' value text in sResponse. R_command holds one leading character, the register number and a
    ''' CR; a command whose CR is at index 4 has its number in characters 1 to 3. With no CR, or a
    ''' CR at index 0, it returns at once and leaves txtControl and sResponse untouched. After ten
    ''' mismatched replies, Exit_From_XXX_mode is tried for Wim-mode and then Cow-mode.
    ''' </summary>
    Private Sub Read_LCIC_WIM(ByVal R_command As String, ByRef txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String, ByVal defaultValue As String)
        Dim ii As Int32
        Dim iLengthOfResp As Int32
        Dim iLengthR_command_Number As Int32
        Dim irep As Int32
        Dim R_command_Number As String

        Dim iStep As Single
        iStep = CSng(GlobalConsts.F_SEL_PRT.ProgressBar1.Maximum / 7)

        Dim iRespLength As Int32

        Dim iFirstZero As Int32 = R_command.IndexOf(vbCr)

        If iFirstZero >= 1 Then
            R_command_Number = R_command.Substring(1, iFirstZero - 1)
        Else
            Exit Sub
        End If

        ' Numbers from 10 up are compared over their full length; others are compared over one
        ' character.
        If CInt(R_command_Number) >= 10 Then
            iLengthR_command_Number = 2
            iLengthR_command_Number = R_command_Number.Length
        Else
            iLengthR_command_Number = 1
        End If

        Do While True

            sResponse = ""
            ' The requested length grows with the number length, e.g. 27 for a two-digit number.
            If Get_Response_From_LCIC(R_command, 25 + iLengthR_command_Number, sResponse) Then
                iRespLength = sResponse.Length

                If sResponse.Substring(0, iLengthR_command_Number) = R_command_Number Then

                    Dim iRespFinishIndex As Int32 = sResponse.LastIndexOf(vbCr)
                    ' The value lies between the separator after the number and the last CR.
                    ' Example: number "42" and reply "42 17.5" + CR put the CR at 7, so
                    ' Substring(3, 7 - 1 - 2) gives "17.5".
                    Dim sValueNum As String = sResponse.Substring(iLengthR_command_Number + 1, iRespFinishIndex - 1 - iLengthR_command_Number)
                    sResponse = sResponse.Substring(iLengthR_command_Number + 1)  'later sValueNum

                    sResponse = sValueNum
                    ' A "." after the first character is swapped for DecSym so that
                    ' Convert.ToSingle, which parses with the current culture, reads it; with
                    ' DecSym "," the text "17.5" becomes "17,5".
                    If sResponse.IndexOf(".") > 0 Then
                        If DecSym <> "." Then
                            sResponse = sResponse.Replace(".", DecSym)

                        End If
                    End If

                    ' Each successful read moves the F_SEL_PRT progress bar on by one seventh of
                    ' ProgressBar1.Maximum.
                    Add_Step_Show_ProgrBar(CInt(iStep))
                    Try
                        txtControl.Text = Convert.ToSingle(sResponse).ToString(sResponseFormat)
                        txtControl.ForeColor = System.Drawing.Color.Black
                        txtControl.BackColor = System.Drawing.Color.White
                    Catch exp As Exception
                        ' A value that does not parse shows defaultValue in red on yellow, while
                        ' sResponse keeps the unparsed text.
                        txtControl.Text = defaultValue
                        txtControl.ForeColor = System.Drawing.Color.Red
                        txtControl.BackColor = System.Drawing.Color.Yellow
                    End Try

                    Exit Do
                Else
                    ' A mismatched reply waits 100 ms and pumps UI messages before retrying. irep
                    ' is never reset, so after an exit result of 1 the next mismatch goes straight
                    ' back to Exit_From_XXX_mode.
                    System.Threading.Thread.Sleep(100)
                    Application.DoEvents()
                    irep += 1
                    If irep >= 10 Then
                        Select Case Exit_From_XXX_mode(sResponse, "Wim-mode")
                            Case 1 : Continue Do
                            Case 0 : End_Application()
                            Case Else
                                Select Case Exit_From_XXX_mode(sResponse, "Cow-mode")
                                    Case 1 : Continue Do
                                    Case 0 : End_Application()
                                    Case Else

                                End Select
                        End Select
                        ' Reached when both mode checks give a result other than 1 or 0.
                        MessageBox.Show("Error reading", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If
            Else
                ' A failed exchange leaves the loop without touching txtControl.
                Exit Do
            End If

        Loop
    End Sub

    ''' <summary>
    ''' Variant of Read_LCIC_WIM in which the caller passes the register number and the reply length
    ''' is fixed at 25. It extracts the same value text into sResponse but sets only txtControl's
    ''' BackColor, never its Text. The color is white for a value and yellow when the reply carries
    ''' the board default text. The loop gives up after the third reply with a wrong prefix.
    ''' </summary>
    Private Sub Read_LCIC_WIM3(ByVal R_command As String, ByVal R_command_number As String, ByRef txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String)
        Dim ii As Int32
        Dim iRespStart, iRespFinish As Int32
        Dim iRespLength As Int32
        Dim iLengthR_command_Number As Int32
        Dim sRArray(15) As String
        Dim irep As Int32

        If R_command_number >= 10 Then
            iLengthR_command_Number = R_command_number.Length
        Else
            iLengthR_command_Number = 1
        End If


        irep = 0
        Do While True

            sResponse = ""
            If Get_Response_From_LCIC(R_command, 25, sResponse) Then

                iRespLength = sResponse.Length

                If sResponse.Substring(0, iLengthR_command_Number) = R_command_number Then

                    Dim iRespFinishIndex As Int32 = sResponse.LastIndexOf(vbCr)
                    Dim ie_Index As Int32 = sResponse.LastIndexOf("e")

                    ' This branch runs when the last "e" is not exactly four characters before the
                    ' last CR, including when there is no "e". The reply must then contain the
                    ' board default text after its first character; otherwise GlobalConsts.DoStop
                    ' is called.
                    If ie_Index <> iRespFinishIndex - 4 Then    'value or default value 
                        If sResponse.IndexOf("-1.797693e+308") > 0 Then
                            txtControl.BackColor = Color.Yellow
                            Exit Do
                        Else

                            GlobalConsts.DoStop()
                        End If
                    End If

                    ' A reply whose last CR does not lie past the number is kept in sRArray and
                    ' the command is resent; more than ten such replies call DoStop.
                    If iRespFinishIndex > iLengthR_command_Number Then

                    Else
                        sRArray(irep) = sResponse
                        irep += 1

                        If irep > 10 Then GlobalConsts.DoStop() Else Continue Do
                    End If

                    ' Reaching this point after any resent reply calls DoStop.
                    If irep > 0 Then     'Must be only one time.
                        GlobalConsts.DoStop()
                    End If

                    Dim sValueNum As String = sResponse.Substring(iLengthR_command_Number + 1, iRespFinishIndex - 1 - iLengthR_command_Number)
                    sResponse = sValueNum
                    If sResponse.IndexOf(".") > 0 Then
                        If DecSym <> "." Then
                            sResponse = sResponse.Replace(".", DecSym)
                        End If
                    End If

                    txtControl.BackColor = Color.White
                    Exit Do

                Else
                    System.Threading.Thread.Sleep(100)
                    Application.DoEvents()
                    ii += 1
                    If ii > 2 Then Exit Do
                End If
            Else
                Exit Do
            End If

        Loop
    End Sub

    ''' <summary>
    ''' Shared exchange for the read and write routines above. The port is closed and reopened on
    ''' each call, then Write_R_W and Read_Data_from_Board run for up to five attempts. An empty
    ''' reply or a read timeout is retried; a nonempty reply returns True. Any other read exception,
    ''' or a fifth failed attempt, returns False. An exception from Open is outside the Try and
    ''' reaches the caller.
    ''' </summary>
    Public Function Get_Response_From_LCIC(ByVal CommandString As String, ByVal ResponseLength As Int32, ByRef ResponseString As String) As Boolean
        GlobalConsts.m_CommPort.Close()
        A2D_WGT_Flag = True
        GlobalConsts.m_CommPort.Open(m_LCICPort, GlobalConsts.iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)

        Dim ldwWriteInfinity As Long = 0
        Dim iCount As Int32 = 0

        Try
            Do While True
                iCount += 1
                Write_R_W(CommandString)

                Try
                    Read_Data_from_Board(ResponseLength, ResponseString)

                    If ResponseString = "" Then
                        If iCount < 5 Then Continue Do
                        Return False
                    Else
                        Return True
                    End If

                Catch ex As Exception
                    ' Only this exact timeout message text is retried; any other message stops at
                    ' once.
                    If ex.Message = "Read Error: Timeout error" Then
                        If iCount < 5 Then Continue Do
                    End If
                    Exit Do
                End Try
            Loop
        Catch ex As Exception
            ' Exceptions from outside the read, such as from Write_R_W, land here; they clear
            ' ResponseString and close the port.
            ResponseString = ""
            GlobalConsts.m_CommPort.Close()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Split-write exchange: the first command character is sent, then after 13 ms the rest, then
    ''' after 20 ms ReadCOM(ResponseLength). Only a read timeout is retried, resending the whole
    ''' command for up to five attempts. After the loop the reply is taken from InputStreamString
    ''' and the port closed, and True is returned even when every read failed. False comes only from
    ''' other exceptions, and ResponseString is cleared only when Open fails.
    ''' </summary>
    Public Function Get_Response_From_LCIC_old2(ByVal CommandString As String, ByVal ResponseLength As Int32, ByRef ResponseString As String) As Boolean
        Try
            GlobalConsts.m_CommPort.Close()
            A2D_WGT_Flag = True
            GlobalConsts.m_CommPort.Open(m_LCICPort, GlobalConsts.iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            Dim ldwWriteInfinity As Long = 0
            Dim iCount As Int32 = 0

            Try
                Do While True

                    iCount += 1

                    ' An empty CommandString makes this Substring throw, which returns False
                    ' through the inner catch.
                    Dim csCmd1 As String = CommandString.Substring(0, 1)
                    GlobalConsts.m_CommPort.WriteCOM(csCmd1)

                    Dim csCmd2 As String = CommandString.Substring(1)
                    System.Threading.Thread.Sleep(13)    'Command sleep

                    GlobalConsts.m_CommPort.WriteCOM(csCmd2)
                    Application.DoEvents()

                    System.Threading.Thread.Sleep(20)

                    Try
                        GlobalConsts.m_CommPort.ReadCOM(ResponseLength)
                        Exit Do
                    Catch ex As Exception
                        If ex.Message = "Read Error: Timeout error" Then
                            If iCount < 5 Then Continue Do

                        End If
                        Exit Do

                    End Try
                Loop
                ' A failure reading InputStreamString is ignored, leaving ResponseString as the
                ' caller passed it.
                Try
                    ResponseString = GlobalConsts.m_CommPort.InputStreamString
                Catch ex As Exception
                End Try

                GlobalConsts.m_CommPort.Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        Catch ex As Exception
            ResponseString = ""
            GlobalConsts.m_CommPort.Close()
        End Try
        Return False
    End Function
End Class
