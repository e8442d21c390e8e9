' Talks to the LCIC board over m_CommPort from the calibration form, sending short commands and
' parsing the text that comes back. A parameter write goes from
' If_fParam_is_New_Then_Save_to_Board to Write_LCIC_WIM4, which sends the parameter number and the
' value in two steps and cuts the echoed value out in front of "OK". LBLWork serves as a shared
' scratch control for parsed values. Read_Internal_parameters clears parameter 304 for the
' session, and End_Application restores it through Write_Internal_parameters before closing the
' port. AddressScan finds the board address with retry loops, Read_A2D reads one integer reading,
' and Do_Timing compares PC and board tick counts.
Imports NineRays.Win.Widgets
Imports VELNERIO.frm_LCIC_4CH_CALIB
Imports VELNERIO.ClsLCIC_FalseCommand
Imports VELNERIO.frm_Check_Packet_ACK_NACK


Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Returns 5 when the reply to "V" contains "LCIC-4CH". If the reply does not start with "V",
    ''' it returns whatever Test_1st_Char gives and closes the port for any result other than 1, -10
    ''' or 0. Otherwise it returns 0, the default value of response.
    ''' </summary>
    Private Function Is_theBoard_in_Gen_Mode() As Integer
        Dim response As Integer
        Dim i_Response As Integer
        Dim iReadLength As Integer
        Dim sFirstSymnolOfVer As String

        Try
            m_CommPort.WriteCOM("V")
            Delay(10)
            Application.DoEvents()
            ' Counts every version query sent.
            TimeoutCounter2 += 1
            i_Response = m_CommPort.ReadCOM(20)
            sCard_version = m_CommPort.InputStreamString
            If sCard_version.IndexOf("LCIC-4CH") >= 0 Then
                response = 5
            Else
                ' An empty reply makes Substring throw, so the Catch calls DoStop and the function
                ' returns 0.
                sFirstSymnolOfVer = sCard_version.Substring(0, 1)
                If sFirstSymnolOfVer <> "V" Then
                    iReadLength = Test_1st_Char(sFirstSymnolOfVer)
                    Select Case iReadLength
                        Case 1
                            Return iReadLength
                        Case -10
                            Return iReadLength
                        Case 0
                            Return iReadLength
                        Case Else
                            m_CommPort.Close()
                            Return iReadLength
                    End Select
                End If
                If sCard_version.IndexOf("LCIC-4CH") >= 0 Then
                    response = 5
                End If

            End If


        Catch ex As Exception
            DoStop()
        End Try

        Return response
    End Function

    ''' <summary>
    ''' Does nothing unless Timing_Flag is set and Flag_Version_APPL is clear. While TimingCounter
    ''' is above the limit, each call flashes a timing warning. On every tenth calibCounter it
    ''' samples the board tick so that Timing_Test can compare elapsed PC and board time.
    ''' </summary>
    Private Sub Do_Timing(ByVal calibCounter As Integer)
        Dim iMaxTimingErrors As Integer

        If Timing_Flag = False Then
            Exit Sub
        End If
        If Flag_Version_APPL = True Then Exit Sub
        iMaxTimingErrors = 2
        iMaxTimingErrors = 3
        ' The even and odd calls move the label by +10 and -10 and the group box by +2 and -2. For
        ' example, calls 7 and 8 give a net shift of zero, so the controls shake in place.
        If TimingCounter > iMaxTimingErrors Then
            If calibCounter Mod 2 = 0 Then
                lblErrMessage.Left += 10
                GrBoxParameters.Text = " " & csBoard_Timing_Error & " "
                GrBoxParameters.Left = GrBoxParameters.Left + 2
            Else
                lblErrMessage.Left -= 10
                GrBoxParameters.Text = GrBoxParameters.Text.Trim
                GrBoxParameters.Text = "   =============" & " "
                GrBoxParameters.Left = GrBoxParameters.Left - 2
            End If
            lblErrMessage.Text = GrBoxParameters.Text
            Delay(200)
        End If

        ' Samples are taken only on counts 10, 20, 30 and so on. A board tick of 0 or less is
        ' ignored.
        If calibCounter Mod 10 = 0 Then
            Dim lBoardTickCount As Long = GetTickCountBRD()
            If lBoardTickCount > 0 Then
                ' A start value of 0 or less means no baseline has been taken yet, so this sample
                ' becomes the baseline.
                If StartTimingPC_ms <= 0 Then
                    StartTimingPC_ms = GetTickCount()
                    StartTimingBRD_ms = lBoardTickCount
                Else
                    EndTimingPC_ms = GetTickCount()
                    EndTimingBRD_ms = lBoardTickCount
                    Dim iTimingTestResult As Integer = Timing_Test()
                    ' For results 1 and 0 the end sample becomes the new baseline, and only result
                    ' 1 clears the error count. Result -1 keeps the old baseline, so the next
                    ' comparison covers a longer span.
                    Select Case iTimingTestResult
                        Case 1
                            StartTimingPC_ms = EndTimingPC_ms
                            StartTimingBRD_ms = EndTimingBRD_ms
                            TimingCounter = 0
                            Exit Sub
                        Case 0
                            StartTimingPC_ms = EndTimingPC_ms
                            StartTimingBRD_ms = EndTimingBRD_ms
                            Exit Sub
                        Case -1
                            ' TimingCounter is pushed past the limit while Timing_Test_Sound runs
                            ' and is cleared afterwards.
                            TimingCounter = iMaxTimingErrors + 1
                            Timing_Test_Sound()
                            TimingCounter = 0

                    End Select


                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Checks that the board keeps parameter 190. If the first read does not match, it writes 12345
    ''' and reads again, and a second mismatch ends the application. A first reply shorter than 12
    ''' characters skips the whole check.
    ''' </summary>
    Private Sub ReadWriteTestLCIC_WIM()
        ' Read command 190
        Dim pbProgressBar As System.Windows.Forms.ProgressBar
        Dim cR_command As String = CStr(190)
        ' Holds the expected reply shape. Its first 12 characters are "190", CR and "1.234500",
        ' which is 12345 in the exponent format shown.
        Dim cW_command As String = "190" & vbCr & "1.234500e+04"
        Dim sResponse, sResponse2 As String
        Read_LCIC_WIM3("R190" & vbCr, "0", LBLWork, "0", sResponse)
        If sResponse.Length >= 12 Then
            If Not (sResponse.Substring(0, 12) = cW_command.Substring(0, 12)) Then
                Write_LCIC_WIM_6("W190" & vbCr & "12345" & vbCr, "190", LBLWork, "000000", sResponse2, pbProgressBar)
                Read_LCIC_WIM3("R190" & vbCr, "0", LBLWork, "0", sResponse)
                If sResponse.Length < 12 OrElse Not (sResponse.Substring(0, 12) = cW_command.Substring(0, 12)) Then
                    ParamLockPW.Update_PW_Timeout()
                    MessageBox.Show(sE_SquareError, sCriticalError, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ParamLockPW.Update_PW_Timeout()
                    Do_End_Application()
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Ignored until the form is activated. A value of "0" is also ignored while the serial-number
    ''' label still starts with the five-underscore placeholder. Otherwise the value is
    ''' range-checked to 1..999999 into iCalibrationNnumber, and the progress bar maximum is
    ''' recomputed.
    ''' </summary>
    Private Sub txtCalibCounter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCalibCounter.TextChanged

        If Not Activated_form_Flag Then
        Else
            If (sender.Text = "0") AndAlso (LbLSerialNumberD.Text.Substring(0, 5) = "_____") Then
                Exit Sub
            End If
            Txt_box_Changed2(sender, 1, 999999, iCalibrationNnumber)
            sCur_Calib_Serial_Number_New = sender.text
            MaxProgrBar = Is_new_calibration(1)
        End If

    End Sub

    ''' <summary>
    ''' Reads parameter 304 into LBLWork. The value is kept in fBoardResetByInp4_Before so that
    ''' Write_Internal_parameters can put it back when the application ends.
    ''' </summary>
    Public Sub Read_Internal_parameters()
        Dim sResponce As String
        Dim sResponce2 As String
        Read_LCIC_WIM2("R304" & vbCr, LBLWork, "0.0", sResponce, "5")
        If IsNumeric2(LBLWork.Text) Then
            fBoardResetByInp4_Before = LBLWork.Text
            fBoardResetByInp4 = LBLWork.Text
            ' Any magnitude above 0.001 counts as set. For example, 0.0005 is treated as zero,
            ' while 1 makes the board's 304 be written to 0 for this session.
            If Math.Abs(fBoardResetByInp4_Before) > 0.001 Then
                Write_LCIC_WIM("W304" & vbCr & "0" & vbCr, "304", LBLWork, "0", sResponce2)
                If_fParam_is_New_Then_Save_to_Board(TxtBoardResetByInp4, 0, cW_304_BoardResetByInp4_N, ProgressBar1)
            End If
        Else
            ' A non-numeric reply is treated as a communication failure. Port names containing
            ' "USB port COM" get two extra hint lines, joined with LF and CR.
            Dim csPortName As String = ""
            Dim sLbLShortPortName As String = LbLShortPortName.Text
            csPortName = ReadingErrInternParam0
            If sLbLShortPortName.IndexOf("USB port COM") >= 0 Then
                csPortName = csPortName & vbLf & vbCr
                csPortName = csPortName & ReadingErrInternParam1 & vbLf & vbCr
                csPortName = csPortName & ReadingErrInternParam2
            End If
            ParamLockPW.Update_PW_Timeout()
            MessageBox.Show(csPortName, "COMM. Error")
            ParamLockPW.Update_PW_Timeout()
            Add_to_LogFile("Sub: Read_Internal_Parameters ")
        End If
    End Sub
    ''' <summary>
    ''' Restores the value read at startup. Because the old value passed in is 0, any value above
    ''' 0.001 differs from it and is written back to the board.
    ''' </summary>
    Public Sub Write_Internal_parameters()
        TxtBoardResetByInp4.Text = fBoardResetByInp4_Before.ToString
        If Math.Abs(fBoardResetByInp4_Before) > 0.001 Then
            If_fParam_is_New_Then_Save_to_Board(TxtBoardResetByInp4, 0, cW_304_BoardResetByInp4_N, ProgressBar1)
        End If
    End Sub
    ''' <summary>
    ''' Sends W_command with a read length of 25. The reply must start with R_command_number, and
    ''' the value is taken from one character after the number up to two characters before "OK". For
    ''' example, in "304", CR, "0", CR, "OK" the "OK" sits at index 6, so Substring(4, 1) gives "0".
    ''' </summary>
    Private Sub Write_LCIC_WIM(ByVal W_command As String, ByVal R_command_number As String, ByVal txtControl As System.Windows.Forms.Control, _
                             ByVal sResponseFormat As String, ByRef sResponse As String)
        Dim iEndpos_OK, ii, i_R_commandLen As Integer
        If Get_Response_From_LCIC(W_command, 25, sResponse) Then
            Dim sResponse2 As String = sResponse
            ii = sResponse.Length
            i_R_commandLen = R_command_number.Length
            If ii >= i_R_commandLen Then
                If sResponse.Substring(0, i_R_commandLen) = R_command_number Then
                    iEndpos_OK = sResponse2.IndexOf("OK")   ' 22.03.2012
                    ' The "OK" must lie after the number. A numeric value is shown in
                    ' sResponseFormat, and any other text is shown unchanged.
                    If iEndpos_OK > i_R_commandLen Then
                        sResponse2 = sResponse2.Substring(i_R_commandLen + 1, iEndpos_OK - i_R_commandLen - 2)
                        If IsNumeric2(sResponse2) Then
                            txtControl.Text = Convert.ToSingle(sResponse2).ToString(sResponseFormat)
                        Else
                            txtControl.Text = sResponse2
                        End If
                    Else
                        ' With no "OK" in the reply, up to 6 more characters are read from the
                        ' port.
                        If iEndpos_OK = -1 Then
                            m_CommPort.ReadCOM(6)
                            sResponse2 = m_CommPort.InputStreamString
                        End If
                    End If
                End If
            Else
                ' Replies shorter than the number, and failed sends, return an empty sResponse. A
                ' reply with a different prefix is returned unchanged.
                sResponse = ""
            End If
        Else
            sResponse = ""
        End If
    End Sub



    ''' <summary>
    ''' Works like Write_LCIC_WIM, but cuts the value from the fixed index 2 with length (OK
    ''' position - 3), whatever the number's length. For example, "1", CR, "5", CR, "OK" gives "5".
    ''' </summary>
    Private Sub Write_LCIC_WIM_OLD(ByVal W_command As String, ByVal R_command_number As String, ByVal txtControl As System.Windows.Forms.Control, _
                                 ByVal sResponseFormat As String, ByRef sResponse As String)
        Dim iEndpos_OK, ii, i_R_commandLen As Integer
        If Get_Response_From_LCIC(W_command, 25, sResponse) Then
            Dim sResponse2 As String = sResponse
            ii = sResponse.Length
            i_R_commandLen = R_command_number.Length
            If ii >= i_R_commandLen Then
                If sResponse.Substring(0, i_R_commandLen) = R_command_number Then
                    iEndpos_OK = sResponse2.IndexOf("OK")   ' 22.03.2012
                    If iEndpos_OK > 2 Then
                        sResponse2 = sResponse2.Substring(2, iEndpos_OK - 3)
                        If IsNumeric2(sResponse2) Then
                            txtControl.Text = Convert.ToSingle(sResponse2).ToString(sResponseFormat)
                        Else
                            txtControl.Text = sResponse2
                        End If
                    Else
                        If iEndpos_OK = -1 Then
                            m_CommPort.ReadCOM(6)
                            sResponse2 = m_CommPort.InputStreamString
                        End If
                    End If
                End If
            Else
                sResponse = ""
            End If
        Else
            sResponse = ""
        End If
    End Sub

    ''' <summary>
    ''' Writes the text box value only when it differs from fOld_param. A default-coloured box or
    ''' Save_all_parameters_Flag forces the write by setting the old value to new - 1, and
    ''' Save_all_parameters_Flag2 forces it directly. Non-numeric text calls DoStop and writes
    ''' nothing.
    ''' </summary>
    Public Sub If_fParam_is_New_Then_Save_to_Board(ByVal txtBox As Control, ByVal fOld_param As Single, ByVal W_Command As String, ByVal pbProgressBAR As System.Windows.Forms.ProgressBar)
        Dim fNew_param As Single
        Dim sResponse As String
        Dim iParNumberToSave As Integer

        If IsNumeric2(txtBox.Text) Then
            fNew_param = Convert.ToSingle(txtBox.Text)
            Dim fOld_param2 As Single = fOld_param  '100409
            If txtBox.BackColor.Equals(cDefaultValueBackColor) Then
                fOld_param2 = fNew_param - 1
            End If
            If Save_all_parameters_Flag Then
                fOld_param2 = fNew_param - 1
            End If
            If ((fNew_param <> fOld_param2) Or (Save_all_parameters_Flag2)) Then
                txtBox.BackColor = Color.Green
                ' The value is sent with ten decimals after the command, followed by CR.
                ' Write_LCIC_WIM4 splits this at the first CR.
                Write_LCIC_WIM4(W_Command & fNew_param.ToString("0.0000000000") & vbCr, LBLWork, "0", sResponse)
                Dim icPos As Integer = W_Command.IndexOf(vbCr)
                ' For a command such as "W304" plus CR, the CR sits at index 4 and Substring(1, 4)
                ' gives "304" plus CR. Convert.ToInt32 accepts the trailing CR as white space, so
                ' the result is 304. When there is no CR beyond index 1, index 0 is flagged.
                If icPos > 1 Then iParNumberToSave = Convert.ToInt32(W_Command.Substring(1, icPos))
                bReadAfterSave_Flag(iParNumberToSave) = 1
                ' The bar advances only while Value + dPBval stays below Maximum. For example,
                ' with Maximum 100 and a step of 5, a value of 94 becomes 99, and a value of 95
                ' stays put.
                If pbProgressBAR.Maximum - dPBval > pbProgressBAR.Value Then
                    pbProgressBAR.Value += dPBval
                End If
                Delay(iProgressBAR_Save_Delay)
            End If


        Else
            DoStop()
        End If
    End Sub

    ''' <summary>
    ''' Sends a write in two parts: first the prefix and number up to the first CR, then the value.
    ''' It then rebuilds "number CR reply" and shows the text between the number and "OK" in
    ''' txtControl. Any exception calls DoStop.
    ''' </summary>
    Public Sub Write_LCIC_WIM4(ByVal W_command As String, ByVal txtControl As System.Windows.Forms.Control, _
                             ByVal sResponseFormat As String, ByRef sResponse As String)
        Dim iEndpos_OK, ii, i_R_commandLen As Integer
        Dim cW_CommandParnumber1, cW_Command1 As String
        Dim cW_Command2 As String
        Dim iParsNumb As Integer

        Try
            ii = W_command.IndexOf(vbCr)
            If ii >= 1 Then
                ' For "W304", CR, "0.0000000000", CR this gives the number "304", the first part
                ' "W304" plus CR, and the second part "0.0000000000" plus CR.
                cW_CommandParnumber1 = W_command.Substring(1, ii - 1)
                cW_Command1 = W_command.Substring(0, ii + 1)
                cW_Command2 = W_command.Substring(ii + 1)
            End If
            ' The whole command length plus one is used as the read length for both sends.
            iParsNumb = W_command.Length + 1
            Dim iErrCount As Integer = 0
2:
            ' A reply with no CR at index 1 or later resends the first part. iErrCount is set
            ' before the label, so at most five sends are made, after which the untrimmed reply is
            ' kept.
            If Get_Response_From_LCIC(cW_Command1, iParsNumb, sResponse) Then
                ii = sResponse.IndexOf(vbCr)
                If ii >= 1 Then
                    sResponse = sResponse.Substring(0, ii)

                Else
                    iErrCount += 1
                    If iErrCount < 5 Then
                        GoTo 2
                    End If
                End If
                ' An exact echo of the number replaces the first part with that bare number, which
                ' then heads the rebuilt reply.
                If sResponse = cW_CommandParnumber1 Then
                    cW_Command1 = sResponse
                End If
            End If
            ' The board is sent "." as the decimal point, so a locale separator is replaced. For
            ' example, "0,5" becomes "0.5".
            If DecSym <> "." Then
                If cW_Command2.IndexOf(DecSym) > 0 Then
                    cW_Command2 = cW_Command2.Replace(DecSym, ".")
                End If
            End If
            If Get_Response_From_LCIC(cW_Command2, iParsNumb, sResponse) Then
            End If
            sResponse = cW_Command1 & vbCr & sResponse
            Dim sResponse2 As String = sResponse
            ii = sResponse.Length
            i_R_commandLen = cW_CommandParnumber1.Length
            ' With a rebuilt "304", CR, "12.5", CR, "OK", the "OK" sits at index 9, so
            ' Substring(4, 4) gives "12.5".
            iEndpos_OK = sResponse.IndexOf("OK")
            If iEndpos_OK > 2 Then
                sResponse2 = sResponse2.Substring(i_R_commandLen + 1, iEndpos_OK - i_R_commandLen - 2)
                If IsNumeric2(sResponse2) Then
                    txtControl.Text = Convert.ToSingle(sResponse2).ToString(sResponseFormat)
                Else
                    txtControl.Text = sResponse2

                    App_To_ErrorLogFile("Sub: Write_LCIC_WIM4() sResponse2 =" & sResponse2, 0)
                End If
            End If
        Catch ex As Exception
            DoStop()
        End Try
    End Sub

    ''' <summary>
    ''' Parameter 304 is written back before the port is closed, because the write needs the open
    ''' port. "No Errors" is logged only when the error-log counter is still 1.
    ''' </summary>
    Public Sub End_Application()

        Write_Internal_parameters()

        m_CommPort.Close()
        If iErrLogFileCounter = 1 Then App_To_ErrorLogFile("No Errors", 0)
        App_To_ErrorLogFile("End_Application " & Now.ToShortDateString & "  " & Now.ToShortTimeString, 0)
    End Sub

    ''' <summary>
    ''' Finds how the board answers at 115200 baud, 8N1. NewAttempt reopens the port, SendRequest
    ''' alternates ":999" plus CR on odd tries with "::" on even tries, and ReadReply animates the
    ''' address list before reading. It returns "RS232adr0", the collected replies containing "*",
    ''' "UserStoppedAddScan" or "".
    ''' </summary>
    Public Function AddressScan(ByVal NewAddress As Integer) As String
        Dim iAddressDelay_ms, iStartTick, iAddress As Integer
        Dim bAnswer_Flag As Boolean
        Dim iReadLen, iReadRetry As Integer
        Dim iAttempt As Integer
        Dim iStep As Integer = 0
        Dim iTry, iExitResult As Integer
        Dim sReply, sAllReplies, sWaitMsg As String

        iAddressDelay_ms = 40
        iStartTick = 0
        iAddress = 0
        iAttempt = 0
' Each new attempt closes and reopens the port and resets the address count, so no earlier session
' state is carried over.
NewAttempt:
        bAnswer_Flag = False
        m_CommPort.Close()
        iAddress = 0
        A2D_WGT_Flag = True
        TotalAddressNumber = 0
        sWaitMsg = csRS485Please_Wait1
        ' The placeholder XXXXX in the wait message is replaced by the quoted caption of the Stop
        ' button.
        sWaitMsg = sWaitMsg.Replace("XXXXX", "'" & F_SEL_RS485Address.btnStop.Text & "'")
        F_SEL_RS485Address.LbLMsg.Text = csRS485Please_Wait0
        F_SEL_RS485Address.LbLMsg.Text &= vbCrLf & sWaitMsg
        m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
        iStep = 1
        iTry = 1
SendRequest:
        sAllReplies = ""
        iStartTick = GetTickCount()
        If iTry Mod 2 = 0 Then
            m_CommPort.WriteCOM_New("::")
        Else
            m_CommPort.WriteCOM(":999" & vbCr)
        End If
        iStep = 3
        iReadRetry = 0
ReadReply:
        If Flag_UserStoppedAddressScanning Then
            Flag_UserStoppedAddressScanning = False
            Return "UserStoppedAddScan"
        End If
        If Not F_SEL_RS485Address.btnStop.Enabled Then
            Do_Manual_Address_Selection()
            Return sAllReplies
        End If
        ' Each address takes 40 ms. For example, with giMaximalAddress 32 the sweep lasts about
        ' 1.28 s before the 500 ms wait and read. Addresses already marked as detected keep their
        ' colour.
        For iAddress = 1 To 64
            If Flag_UserStoppedAddressScanning Then Exit For
            If Not F_SEL_RS485Address.chkAddressList(iAddress).BackColor.Equals(ColChecked_And_Detected) Then
                F_SEL_RS485Address.chkAddressList(iAddress).BackColor = ColUnchecked
                F_SEL_RS485Address.chkAddressList(iAddress).Refresh()
                F_SEL_RS485Address.chkAddressList(iAddress).BackColor = ColChecked_And_Not_Detected
            End If
            Delay(iAddressDelay_ms)
            Application.DoEvents()
            If iAddress >= giMaximalAddress Then Exit For
        Next
        If Flag_UserStoppedAddressScanning Then
            Flag_UserStoppedAddressScanning = False
            Return "UserStoppedAddScan"
        End If
        Try
            Delay(500)
            ' iStep records how far the read got, so the Catch can tell a failed ReadCOM (step 4)
            ' from later failures.
            iStep = 4
            iReadLen = m_CommPort.ReadCOM(500)
            iStep = 5
            sReply = m_CommPort.InputStreamString
            iStep = 6
            ' The reply is cut to the length ReadCOM reported. A shorter stream throws here at
            ' step 6.
            sReply = sReply.Substring(0, iReadLen)
            iStep = 7
            If sReply.IndexOf("Catch-mode") >= 0 Then
                bAnswer_Flag = True
                iExitResult = Exit_From_XXX_mode(sReply, "Catch-mode")
                If iExitResult = 1 Then
                    SerialPortAddr0_FLag = True
                    Return "RS232adr0"
                End If
                DoStop()
            Else
                If sReply.IndexOf("00 OK") >= 0 Or sReply.IndexOf("FALSE") >= 0 Or sReply.IndexOf("RS485") >= 0 Then
                    bAnswer_Flag = True
                    SerialPortAddr0_FLag = True
                    iFirstRS485Address = 0
                    If F_SEL_PRT.Flag_Baudrate_Auto = 0 Then F_SEL_PRT.Flag_Baudrate_Auto = 1
                    Return "RS232adr0"
                End If
                ' "?100" triggers the other request form on the next try.
                If sReply.IndexOf("?100") >= 0 Then
                    iTry += 1
                    GoTo SendRequest
                End If
            End If
            sAllReplies &= sReply
            If sAllReplies <> "" Then
                If sAllReplies.IndexOf("*") >= 0 Then
                    bAnswer_Flag = True
                    F_SEL_RS485Address.AddressesScanning(sAllReplies)
                    F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                    Return sAllReplies
                End If
                ' After a reply without "*", the port is reopened twice. On the third failure
                ' iAttempt is reset and Do_NewAtt decides whether to start over.
                iAttempt += 1
                If iAttempt <= 2 Then GoTo NewAttempt
                iAttempt = 0
                If Do_NewAtt(bAnswer_Flag) Then GoTo NewAttempt
                Return ""
            End If
            iAttempt += 1
            If iAttempt <= 2 Then GoTo NewAttempt
            iAttempt = 0
            If Do_NewAtt(bAnswer_Flag) Then GoTo NewAttempt
        Catch ex As Exception
            ' A timeout resends until iTry passes 3, and this is checked before the step-4 reread.
            ' Other read failures repeat ReadReply up to twice. After that, if nothing has
            ' answered yet, Do_New_Baudrate may switch baud rate and restart.
            If ex.Message.IndexOf("Read Error: Timeout error") >= 0 Then
                iTry += 1
                If iTry <= 3 Then GoTo SendRequest
            End If
            If iStep = 4 Then
                iReadRetry += 1
                If iReadRetry < 3 Then
                    Application.DoEvents()
                    GoTo ReadReply
                End If
            End If
            iAttempt += 1
            If iAttempt <= 2 Then GoTo NewAttempt
            iAttempt = 0
            If Not bAnswer_Flag Then
                If Do_New_Baudrate(m_LCICPort) Then
                    F_SEL_RS485Address.LbLPCBaudrate.Text = "PC Baudrate = " & 115200
                    F_SEL_RS485Address.Do_BackColorAddress(ColUnchecked)
                    GoTo NewAttempt
                End If
            End If
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Opens the file in append mode, writes one line and closes it again on every call.
    ''' </summary>
    Public Sub Print_Log_A2D_Wgt(ByVal sA2D_Wgt As String)
        FileOpen(iA2DFile, sA2DFile, OpenMode.Append)
        PrintLine(iA2DFile, sA2D_Wgt)
        FileClose(iA2DFile)
    End Sub

    ''' <summary>
    ''' Sends "&lt;" and reads up to 12 characters. It accepts only numeric text ending before a CR
    ''' at index 1 or later, with no "e", ".", "+0" or "-0". For example, "12345" plus CR returns
    ''' 12345, while "-0123" is logged as PErrMZ. Rejected replies set Flag_ReadError and return 0.
    ''' </summary>
    Public Function Read_A2D() As Integer
        Dim iA2D, iCrPos, iEPos, iMinusZeroPos, iPointPos, iPlusZeroPos, iReadLen As Integer
        Dim sInput As String = ""
        Dim sA2D As String = ""
        iReadLen = 0
        iCrPos = 0
        iPointPos = 0
        iEPos = -2
        iPlusZeroPos = 0
        iMinusZeroPos = 0
        Flag_ReadError = False
        m_CommPort.ClearInputBuffer()
        iA2D = 0
        m_CommPort.WriteCOM("<")
        Delay(100)
        Try
            iReadLen = m_CommPort.ReadCOM(12)
            ' An empty read returns 0 with Flag_ReadError still clear, so callers cannot tell it
            ' from a zero reading by the flag alone.
            If iReadLen > 0 Then
                sInput = m_CommPort.InputStreamString
                iCrPos = sInput.IndexOf(vbCr)
                If iCrPos > 0 Then
                    sA2D = sInput.Substring(0, iCrPos)
                    If IsNumeric2(sA2D) Then
                        iEPos = sA2D.IndexOf("e")
                        If iEPos = -1 Then
                            iPointPos = sA2D.IndexOf(".")
                            If iPointPos = -1 Then
                                iPlusZeroPos = sA2D.IndexOf("+0")
                                If iPlusZeroPos = -1 Then
                                    iMinusZeroPos = sA2D.IndexOf("-0")
                                    If iMinusZeroPos = -1 Then
                                        iA2D = CInt(sA2D)
                                    Else
                                        Print_Log_A2D_Wgt("#" & iCalibCounter & " PErrMZ " & sInput & vbLf & vbCr & "iMZ " & iMinusZeroPos)
                                        Flag_ReadError = True
                                        Exit Try
                                    End If
                                Else
                                    Print_Log_A2D_Wgt("#" & iCalibCounter & " PErrPZ " & sInput & vbLf & vbCr & "iPZ " & iPlusZeroPos)
                                    Flag_ReadError = True
                                    Exit Try
                                End If
                            Else
                                Print_Log_A2D_Wgt("#" & iCalibCounter & " PErr0 " & sInput & vbLf & vbCr & " iPnt " & iPointPos)
                                Flag_ReadError = True
                                Exit Try
                            End If
                        Else
                            Print_Log_A2D_Wgt("#" & iCalibCounter & " PErr1 " & sInput & vbLf & vbCr & " iE " & iEPos)
                            Flag_ReadError = True
                            Exit Try
                        End If
                    Else
                        Print_Log_A2D_Wgt("#" & iCalibCounter & " PErr2 " & sInput & vbLf & vbCr & "iCR " & iCrPos)
                        Flag_ReadError = True
                        Exit Try
                    End If
                Else
                    Print_Log_A2D_Wgt("#" & iCalibCounter & " PErr3 " & sInput & vbLf & vbCr & "iR " & iReadLen)
                    Flag_ReadError = True
                    Exit Try
                End If
                ' Reached only on success, because every rejection leaves through Exit Try.
                If iCalibCounter = 1 Then Set_DLED_A2D_Text(sA2D)
            End If
        Catch ex As Exception
            CommunicationTest(ex)
        End Try
        Return iA2D
    End Function

    ''' <summary>
    ''' Writes the first character alone, waits 13 ms, sends the rest and then waits another 20 ms.
    ''' An empty CommandString throws at Substring.
    ''' </summary>
    Public Sub Write_R_W(ByVal CommandString As String)
        Dim sFirstChar As String = CommandString.Substring(0, 1)
        m_CommPort.WriteCOM(sFirstChar)
        Dim sRest As String = CommandString.Substring(1)
        Delay(13)
        m_CommPort.WriteCOM(sRest)
        Application.DoEvents()
        Delay(20)
    End Sub

    ''' <summary>
    ''' Sends "x" and treats any reply shorter than 25 characters as having left fast mode. A full
    ''' 25-character read means data is still streaming, so it retries with a 22 ms gap, making five
    ''' sends in all. After that it shows the problem and ends the application. An empty read or an
    ''' exception returns False.
    ''' </summary>
    Public Function Exit_from_Fast_mode() As Boolean
        Dim iRetry, iReadLen As Integer
        Dim bExited As Boolean = False
        iReadLen = 0
        iRetry = 0
        Dim sInput As String = ""
SendExit:
        m_CommPort.WriteCOM("x")
        Delay(ciFlag_StartZeroNLSAStatus)
        Try
            iReadLen = m_CommPort.ReadCOM(25)
            If iReadLen > 0 Then
                sInput = m_CommPort.InputStreamString
                If iReadLen = 25 Then
                    iRetry += 1
                    If iRetry < 5 Then
                        Delay(22)
                        GoTo SendExit
                    End If
                    Dim sMessage As String = ""
                    sMessage = sMessage & vbLf & vbCr & sCOMMproblem1
                    sMessage = sMessage & vbLf & vbCr & sCOMMproblem2
                    sMessage = sMessage & vbLf & vbCr & sCOMMproblem3
                    ParamLockPW.Update_PW_Timeout()
                    MessageBox.Show(sMessage, cAttention, MessageBoxButtons.OK)
                    ParamLockPW.Update_PW_Timeout()
                    Do_End_Application()
                Else
                    bExited = True
                End If
            End If
        Catch ex As Exception
            Add_to_LogFile("Func: Exit_from_Fast_mode(); ex.msg: " & ex.Message)
        End Try
        Return bExited
    End Function
End Class
