' Opens the controller's serial link at 115200 baud, sends it a "V" request, parses the reply into
' version fields, and loads groups of board parameters into form controls and numeric fields.
' Is_LCIC_Port stores the port in m_LCICPort and sets iBaudRateCur, and do_A2D_WGT and
' CommunicationTest2 reopen the link with those same values. CommunicationTest runs Is_LCIC_Port
' again to decide whether the controller still answers. Each Read_* routine calls Read_LCIC_WIM
' with a register, a target control, a format and a trailing value string, then converts the
' control's text into single-precision fields. Overflow_test and Do_Overflow_disable use
' Overflow_Flag to choose between the overflow label and the weight display.
Imports System.Threading

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the reply starts with "V" or Test_1st_Char returns 9, the version has
    ''' been parsed and the input buffer has been cleared. Failures close the port and return False,
    ''' except the case that ends the program.
    ''' </summary>
    Public Function Is_LCIC_Port(ByVal port As Integer) As Boolean
        Dim iFirstFoundPort As Integer = 0
        Dim iFirstFinishPort As Integer = 0
        Dim iFinishAddress As Integer = 0
        Dim bfinishFlag As Boolean
        Dim iRetValStatic As Integer
        Dim iCntSequenceError, i_RS485Addr As Integer
        Dim iCntFastModeError As Integer
        Dim iRetVal As Integer
        Const iFastExpOfBoardAddr As Integer = 1
        Dim iRetRead As Integer
        Dim iFlag As Short
        Dim sCardVersion As String
        Dim imodePos As Short
        Dim sReply As String
        Dim sStatus As String
        Dim iPosCardVer As Integer


        iRetValStatic = 0
        iCntSequenceError = 0

        ' Stored before opening, so later reopen calls target this port even if the probe fails.
        m_LCICPort = port
        iRetVal = 0
        Try
            ' Any link already open is closed first, because it is reopened at the fixed rate
            ' below.
            m_CommPort.Close()
            iBaudRateCur = 115200
            If m_CommPort.sPortType = "COM" Then
                m_CommPort.Open(port, iBaudRateCur, 8, _
                         COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                Add_to_LogFile("1 port " & port & " is opened.")
            Else
                ' Non-COM port types take their serial number from Serial_Number at index port -
                ' 1, so port numbers here start at 1.
                m_CommPort.SerialNumber = Serial_Number(port - 1)

                m_CommPort.Open(port, iBaudRateCur, 8, _
                         COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                Add_to_LogFile("2 port " & port & " is opened.")
            End If

' Timeout retries from the inner Catch jump here. They clear the buffer and resend but do not
' reopen the port.
enh_lcic_Try:
            Try
' Retries after a failed address activation or a retry-type reply start here. The buffer is
' cleared first so stale bytes are not read as the new reply.
ReturnFromGoTo:
                m_CommPort.ClearInputBuffer()

                ' Port names "SCI port COM..." and USB ports that are not USB2SCI skip address
                ' activation and go straight to the "V" request. USB2SCI scans addresses if
                ' F_SEL_RS485Address does not exist yet. Any other port skips activation only when
                ' SerialPortAddr0_FLag is set and the address is 0.
                If sShortPortName.StartsWith("SCI port COM") Then
                    GoTo SendVcommand
                ElseIf sShortPortName.IndexOf("USB") >= 0 Then
                    If sShortPortName.IndexOf("USB2SCI") >= 0 Then
                        If F_SEL_RS485Address Is Nothing Then
                            iRetValStatic = F_SEL_PRT.Scan_RS_485_Address()
                        End If
                        Add_to_LogFile("Is_LCIC_Port_RS485")
                    Else
                        iFirstRS485Address = 0
                        Add_to_LogFile("Is_LCIC_Port_USB case")
                        GoTo SendVcommand
                    End If
                Else
                    Add_to_LogFile("2Is_LCIC_Port_RS485")
                    If SerialPortAddr0_FLag Then
                        If iFirstRS485Address = 0 Then
                            GoTo SendVcommand
                        End If
                    End If
                End If


                ' A negative result counts as a sequence error, handled below.
                iRetValStatic = ActivateNewAddress_New(iFirstRS485Address)
                zast.ProgressBar1.Value = 0.04 * zast.ProgressBar1.Maximum


                ' The wait grows with the address: address 5 gives Delay(100) followed by
                ' Delay(cSR200).
                If iFirstRS485Address > i_RS485_address_Min And iFirstRS485Address <= i_RS485_address_Max Then
                    Delay(20 * iFirstRS485Address)
                    Delay(cSR200)
                End If

                zast.ProgressBar1.Value = 0.06 * zast.ProgressBar1.Maximum


                ' The fifth failure records the address, shows the no-response message, makes the
                ' address selector visible and returns False. Earlier failures retry from
                ' ReturnFromGoTo with no extra wait.
                If iRetValStatic < 0 Then
                    iCntSequenceError = iCntSequenceError + 1
                    If iCntSequenceError > 4 Then
                        sFirstRS485Address = iFirstRS485Address
                        Show_No_response_from_address()
                        F_SEL_RS485Address.Visible = True
                        iPrev_RS485Address = iPrev_RS485Address
                        Return False
                    End If
                    GoTo ReturnFromGoTo
                Else
                    ' On success the address becomes current and the selector form is hidden if it
                    ' was created.
                    CurrRS485Address = iFirstRS485Address
                    Update_RS485Address(iFirstRS485Address)
                    If F_SEL_RS485Address Is Nothing Then
                    Else
                        F_SEL_RS485Address.Hide()
                    End If
                End If
                iCntFastModeError = 0

SendVcommand:
                Add_to_LogFile("Is_LCIC_Port USB_case:")
                ' Sends a single "V", waits 10, and adds 2 per address unit when the address is in
                ' range.
                iRetValStatic = m_CommPort.WriteCOM("V")

                Delay(10)

                If iFirstRS485Address > i_RS485_address_Min And iFirstRS485Address <= i_RS485_address_Max Then
                    Delay(2 * iFirstRS485Address)
                End If
                System.Windows.Forms.Application.DoEvents()

                ' Counted on every send. The retry checks below that test iRetVal < 5 share this
                ' budget, so a retry pass raises it twice.
                iRetVal = iRetVal + 1
                Add_to_LogFile("Is_LCIC_Port send V")
                ' Reads up to 20 bytes. If exactly 20 arrive and Exit_from_Fast_mode returns True,
                ' "V" is resent; the counter allows at most 3 resends before the reply is
                ' processed as it stands.
                iRetRead = m_CommPort.ReadCOM(20)
                If iRetRead = 20 Then
                    If Exit_from_Fast_mode() Then
                        iCntFastModeError = iCntFastModeError + 1
                        If iCntFastModeError <= 3 Then
                            GoTo SendVcommand
                        End If
                    End If
                End If
                Add_to_LogFile("Is_LCIC_Port ReadCoM ")
                sCard_version = m_CommPort.InputStreamString
                ' Trimmed to the byte count actually read, so leftover text in the stream string
                ' is dropped.
                sCard_version = sCard_version.Substring(0, iRetRead)

                ' If "-mode" appears at index 3 or later, the string is cut just after it: "-mode"
                ' at index 12 keeps the first 17 characters. Otherwise the string is kept whole
                ' and is logged separately only when gcCommon_Card_version is absent.
                iPosCardVer = sCard_version.IndexOf("-mode")
                If iPosCardVer >= 3 Then
                    sCard_version = sCard_version.Substring(0, iPosCardVer + 5)
                Else
                    iPosCardVer = sCard_version.IndexOf(gcCommon_Card_version)
                    If iPosCardVer >= 0 Then
                    Else
                        Add_to_LogFile("Is_LCIC_Port sCard_version0 " & sCard_version)
                    End If
                End If
                Add_to_LogFile("Is_LCIC_Port sCard_version " & sCard_version)
                ' Offset used below to locate the version digits; both accepted branches leave it
                ' at 9.
                iFlag = 9
                ' An empty reply makes Substring throw here. The inner Catch then closes the port
                ' and returns False, because the message is not the timeout text.
                sStatus = sCard_version.Substring(0, 1)
                Select Case sStatus
                    Case "V"
                        sReply = sCard_version
                    Case Else
                        ' 1 or -10 retries from the buffer clear while iRetVal < 5, and 9 accepts
                        ' the reply. Every other value closes the port and returns False, except
                        ' 0.
                        Select Case Test_1st_Char(sStatus)
                            Case 1, -10
                                Add_to_LogFile("Select Case ReturnValue 1, -10")
                                If iRetVal < 5 Then
                                    iRetVal = iRetVal + 1
                                    GoTo ReturnFromGoTo
                                Else
                                    m_CommPort.Close()
                                    Return False
                                End If

                            ' End stops the whole process at once; nothing after it runs.
                            Case 0
                                End
                            Case 9
                                iFlag = 9
                            Case Else
                                m_CommPort.Close()
                                Return False
                        End Select
                End Select


                ' The caption is built once. When the title contains "(detected:" after index 0,
                ' the version is inserted before that part, which is then appended again: "Scale
                ' (detected: X)" becomes "Scale V1.07, Controller-Version <ver> (detected: X)". In
                ' other cases sSubString is Nothing, which & treats as empty.
                If Caption_defined_Flag Then
                Else
                    Dim s As String = Me.Text
                    Dim itmp As Short = s.IndexOf("(detected:")
                    Dim sSubString As String
                    If CInt(s.Length) > itmp Then
                        If itmp > 0 Then
                            sSubString = " " & s.Substring(itmp)
                            Me.Text = s.Substring(0, itmp) & "V1.07, Controller-Version " & sCard_version
                        Else
                            Me.Text = s & " V1.07, Controller-Version " & sCard_version
                        End If
                    Else
                        Me.Text = s & " V1.07, Controller-Version " & sCard_version
                    End If
                    Me.Text = Me.Text & sSubString
                    Caption_defined_Flag = True
                End If

                ' Takes characters 10 to 14 (iFlag + 1, length 5). A reply shorter than 15
                ' characters throws and ends in the inner Catch's False path.
                Dim sCardVer As String = sCard_version.Substring(iFlag + 1, 5)
                ' Keeps everything from index 9, one character before the digits taken above.
                s4CH_BoardVersionPoint = sCard_version.Substring(iFlag)
                ' Digits "1.234" give fCard_version 1.234 and iCard_version_EX 1234. Non-numeric
                ' text falls back to 0.19 and 190.
                If IsNumeric2(sCardVer) Then
                    fCard_version = CSng(sCardVer)
                    iCard_version_EX = CInt(1000 * CDbl(sCardVer))
                Else
                    fCard_version = 0.19
                    iCard_version_EX = 190
                End If
                ' Clears leftover reply bytes so the next command's read does not see them.
                m_CommPort.ClearInputBuffer()

                Return True


            Catch exptimeout As Exception

                ' Matches the exact exception text. A timeout retries from enh_lcic_Try while
                ' iRetVal < 5, and after that warns and returns False.
                If exptimeout.Message = "Read Error: Timeout error" Then
                    If iRetVal < 5 Then
                        iRetVal = iRetVal + 1
                        GoTo enh_lcic_Try
                    Else
                        MsgBox("Could not open " & port & " port. Try to reset the controller.", 0, Me.Text)
                        m_CommPort.Close()
                        Return False
                    End If
                Else
                    m_CommPort.Close()
                    Return False
                End If
            End Try

        Catch ex As Exception
            ' Errors from opening the port land here. The port's list entry is unchecked when the
            ' list has an item at port - 1, and "XXXXX" in the message templates is replaced with
            ' the port number and the current address.
            If clstPorts.Items.Count > port - 1 Then clstPorts.SetItemChecked(port - 1, False)
            Dim sMess As String = CommonMessages.CouldNotOpenXport
            Dim sAddr As String = CommonMessages.WithAddress
            sMess = CommonMessages.CouldNotOpenXport.Replace("XXXXX", CStr(port))
            sAddr = CommonMessages.WithAddress.Replace("XXXXX", CurrRS485Address.ToString())
            ' In address mode only a plain message is shown. Otherwise the user chooses: No ends
            ' the application, and Yes falls through to return False.
            If RS485address_Flag Then
                MsgBox(sMess & sAddr & CurrRS485Address.ToString(), 0, Me.Text)
            Else
                Dim Res As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show(sMess & "." & vbLf & vbCr & CommonMessages.BoardIsInUseByaAnAppL1 & vbLf & vbCr & CommonMessages.BoardIsInUseByaAnAppL2 _
                    , CommonMessages.cAttention, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                If Res = System.Windows.Forms.DialogResult.No Then
                    Do_End_Application()
                ElseIf Res = System.Windows.Forms.DialogResult.Yes Then
                End If
            End If
        End Try
        ' Reached only through the outer Catch.
        Return False
    End Function

    ''' <summary>
    ''' Unless the controller is virtual, reopens the stored port at the stored baud rate and sets
    ''' A2D_WGT_Flag. It then runs Do_A1mainLoop once and enables TimerMainLoop for the passes that
    ''' follow. Errors are logged, with x=3 marking the inner handler and x=4 the outer one.
    ''' </summary>
    Private Sub do_A2D_WGT()
        Dim bFlag As Boolean = False
        Dim i As Integer
        Dim j, k As Integer
        Dim t As Long
        Dim x As Integer
        Dim ii As Integer
        Dim x0 As Integer
        Try
            t = 0
            i = 0

            If Virtual_LCIC_Flag Then
            Else
                m_CommPort.Close()

                A2D_WGT_Flag = True
                m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, _
                            COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)

            End If
            Print_Log_A2D_Wgt("Do_A2D_WGT")
            Add_to_LogFile("do_A2D_WGT: 1")
            k = 0


            Try
                If 1 = 1 Then
                    Do_A1mainLoop()
                    TimerMainLoop.Enabled = True
                Else
                    While A2D_WGT_Flag
                        Do_A1mainLoop()
                        System.Windows.Forms.Application.DoEvents()
                    End While
                    m_CommPort.Close()
                End If
            Catch ex As Exception
                System.Windows.Forms.Application.DoEvents()
                x = 3
                Print_Log_A2D_Wgt("#   ex.Message" & ex.Message & "  x=3")
            End Try

        Catch ex As Exception
            System.Windows.Forms.Application.DoEvents()
            x = 4
            Print_Log_A2D_Wgt("#    ex.Message" & ex.Message & "  x=4")
        End Try
    End Sub

    ''' <summary>
    ''' A message containing "rite Error - Bytes Written " after index 0 ends the application at
    ''' once. Any other error re-probes the port, and the application ends only if Is_LCIC_Port
    ''' fails; a successful probe leaves the port open.
    ''' </summary>
    Private Sub CommunicationTest(ByVal sPlace As String, ByVal exp As Exception)
        Dim sMessageOrig As String = exp.Message
        Dim sMessage As String = "Place " & sPlace & "  Controller not connected " & sMessageOrig
        Dim i As Integer = sMessageOrig.IndexOf("rite Error - Bytes Written ")
        If i > 0 Then
            System.Windows.Forms.MessageBox.Show(sMessage, CommonMessages.cAttention, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            End_Application()
        Else
            If Not Is_LCIC_Port(m_LCICPort) Then
                System.Windows.Forms.MessageBox.Show(sMessage, CommonMessages.cAttention, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                End_Application()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The dialog's default button is No. Yes ends the application; No closes the port and reopens
    ''' the stored port at iBaudRateCur.
    ''' </summary>
    Private Sub CommunicationTest2(ByVal s As String)
        Dim Res As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("Controller not connected. Do you wish terminate application? " & s _
            , CommonMessages.cAttention, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button2)

        If Res = System.Windows.Forms.DialogResult.Yes Then
            End_Application()
            Exit Sub
        End If
        'rest try to open
        m_CommPort.Close()

        A2D_WGT_Flag = True
        m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, _
                    COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
    End Sub

    ''' <summary>
    ''' Values at or above 8388408 show the overflow text and values at or below -8388408 show the
    ''' underflow text; for example 8388500 shows overflow. In range, the label is cleared and
    ''' hidden and DLED_WGT is shown instead.
    ''' </summary>
    Private Sub Overflow_test(ByVal a2d As Integer)

        Overflow_Flag = True
        If a2d >= 8388408 Then
            LbLWeight.Text = CommonMessages.csOverflow
        ElseIf a2d <= -8388408 Then
            LbLWeight.Text = CommonMessages.csUnderflow
        Else
            LbLWeight.Text = ""
            Overflow_Flag = False

        End If
        If Overflow_Flag Then
        Else

        End If
        LbLWeight.Visible = Overflow_Flag
        DLED_WGT.Visible = Not LbLWeight.Visible
    End Sub

    ''' <summary>
    ''' FT True hides the overflow label and shows the weight display. False shows the label with
    ''' whatever text it already holds.
    ''' </summary>
    Private Sub Do_Overflow_disable(ByVal FT As Boolean)

        Overflow_Flag = Not FT
        LbLWeight.Visible = Overflow_Flag
        DLED_WGT.Visible = Not LbLWeight.Visible
    End Sub

    Private Sub Read_Cow_Parameters()
        Dim s As String = ""
        Is_Default_Value = False
        ' Runs only when the group is visible. CSng throws if a box is left holding non-numeric
        ' text.
        If GrCowParam.Visible Then
            Read_LCIC_WIM(cR_CowThreshold_In, TxtThreshold_In, sCurResolutionFormat, s, "350")
            Read_LCIC_WIM(cR_CowThreshold_Out, TxtThreshold_Out, sCurResolutionFormat, s, "250")
            Read_LCIC_WIM(cR_CowSamplingRate, txtSampleRate, "0", s, "50")
            f_CowThreshold_In = CSng(TxtThreshold_In.Text)
            f_CowThreshold_Out = CSng(TxtThreshold_Out.Text)
            f_CowSamplingRate = CSng(txtSampleRate.Text)
        End If

    End Sub
    Private Sub Read_CATCH_W_Parameters()
        Dim sOK As String = ""
        Is_Default_Value = False
        ' The impact level comes from the text box as it stands; it is not read from the board.
        f_CATCH_W_ImpactLevel = CSng(txtImpactLevel_CW.Text)
        Read_LCIC_WIM(cR_CATCH_W_Threshold_In, txtThreshold_In_CW, sCurResolutionFormat, sOK, "350")
        f_CATCH_W_Threshold_In = CSng(txtThreshold_In_CW.Text)

        Read_LCIC_WIM(cR_CATCH_W_OpticSensorTimeout, txtOpticSensorTimeout, sCurResolutionFormat, sOK, cD_CATCH_W_OpticSensorTimeout)
        f_CATCH_W_OpticSensorTimeout = CSng(txtOpticSensorTimeout.Text)

        Read_LCIC_WIM(cR_CATCH_W_MinTimeMS_onScale, txtMinTimeMS_onScale, sCurResolutionFormat, sOK, "250")
        f_CATCH_W_MinTimeMS_onScale = CSng(txtMinTimeMS_onScale.Text)
        Read_LCIC_WIM(cR_CATCH_W_SamplingRate, txtSamplingRate_CW, "0", sOK, "50")
        f_CATCH_W_SamplingRate = CSng(txtSamplingRate_CW.Text)

        Dim OptSenColor As System.Drawing.Color
        Read_LCIC_WIM(cR_CATCH_W_OpticSensorInUse, LBLWork, "0", sOK, "0" & vbCr)
        If LBLWork.Text = "1" Then
            ChkOpticSensorInUse.CheckState = CheckState.Checked
            iReaD_CATCH_W_OpticSensorInUse = 1
        Else
            ChkOpticSensorInUse.CheckState = CheckState.Unchecked
            iReaD_CATCH_W_OpticSensorInUse = 0
            ' A value that is neither "1" nor "0" is treated as unchecked, and "0" is written
            ' back, followed by a wait of cSR200.
            If LBLWork.Text <> "0" Then
                Write_LCIC_WIM("W1105" & vbCr & "0" & vbCr, LBLWork, "0", sOK)
                Thread.Sleep(cSR200)
            End If
        End If
        If ChkOpticSensorInUse.Visible Then
            ' The timeout box is enabled only when the sensor is in use, and only when the
            ' checkbox is visible.
            txtOpticSensorTimeout.Enabled = iReaD_CATCH_W_OpticSensorInUse = 1
        End If
        OptSenColor = LBLWork.BackColor
        ' A yellow LBLWork background is copied to the checkbox. Yellow is also the color this
        ' file gives txtFilter1 when its test fails.
        If OptSenColor.Equals(System.Drawing.Color.Yellow) Then
            ChkOpticSensorInUse.BackColor = LBLWork.BackColor
            ChkOpticSensorInUse.ForeColor = LBLWork.ForeColor
        Else
            ChkOpticSensorInUse.BackColor = GrOpticSensor.BackColor
            ChkOpticSensorInUse.ForeColor = Me.ForeColor
        End If

    End Sub

    Private Sub Read_Filters_Parameters2()
        Is_Default_Value = False
        Dim icType As Integer = 10
        Dim bErr1 As Boolean
        Dim bErr2 As Boolean
        Dim sErrMess As String
        Dim sCom, sReply As String
        ' The reply goes to txtFilter1, which is then overwritten with iFilter1 as set by
        ' Read_Filters_Test with the values 2 and 1000. Only bErr1 is assigned here.
        Read_LCIC_WIM(getRAddr(23), txtFilter1, "0", sCom, "50")
        bErr1 = Read_Filters_Test(iFilter1, 2, 1000, sCom)

        LbLFilter1_Text = "Filter1:"

        LbLFilter1D_Text = iFilter1

        txtFilter1.Text = iFilter1

        If bErr1 Or bErr2 Then
            sErrMess = "Filter(s) not defined. Enter desired value(s) and click 'Save to Controller'."
            If bErr1 Then txtFilter1.BackColor = System.Drawing.Color.Yellow

            lblErrMessage.Text = "Filter(s) not defined. Enter desired value(s) and click 'Save to Controller'."

        Else
            ' The message is cleared only when no save is in progress, so a message set during a
            ' save stays visible.
            If iFlag_SaveToBoardStarted = 0 Then
                lblErrMessage.Text = ""
            End If
        End If
        ' Any of the three timing values that is not numeric sets bErr21. Each one is checked
        ' right after its read.
        Read_LCIC_WIM("R303" & vbCr, txtAverZeroTime_ms, "0", sCom, "500")
        Dim bErr21 As Boolean = False
        If IsNumeric2(txtAverZeroTime_ms.Text) Then fAverZeroTime_ms = Convert.ToSingle(txtAverZeroTime_ms.Text) Else bErr21 = True

        Read_LCIC_WIM("R323" & vbCr, txtInput3_ZT_sec, "0", sCom, "5")
        If IsNumeric2(txtInput3_ZT_sec.Text) Then fInput3_ZT_ms = Convert.ToSingle(txtInput3_ZT_sec.Text) Else bErr21 = True

        Read_LCIC_WIM("R304" & vbCr, txtResetInp4Time, "0", sCom, "5")
        ' A non-numeric value throws here and calls DoStop; the IsNumeric2 check below then marks
        ' the error.
        Try
            fResetInp4Time = Convert.ToSingle(txtResetInp4Time.Text)
        Catch exp As Exception
            DoStop()
        End Try

        If IsNumeric2(txtResetInp4Time.Text) Then fResetInp4Time = Convert.ToSingle(txtResetInp4Time.Text) Else bErr21 = True

        ' For "USB port COM" names the message gets two extra lines. The password timeout is
        ' refreshed before and after the modal box.
        If bErr21 Then
            Dim sMess As String = ""
            Dim si As String = LbLShortPortName.Text
            sMess = CommonMessages.ReadingErrInternParam0
            If si.IndexOf("USB port COM") >= 0 Then
                sMess = sMess & vbLf & vbCr
                sMess = sMess & CommonMessages.ReadingErrInternParam1 & vbLf & vbCr
                sMess = sMess & CommonMessages.ReadingErrInternParam2
            End If
            ParamLockPW.Update_PW_Timeout()
            System.Windows.Forms.MessageBox.Show(sMess, "COMM. Error")
            ParamLockPW.Update_PW_Timeout()

        End If
        Dim ss As String = TooltipsSettings.sTTT_Click2showFiltering1 & vbCrLf
        ss = ss & TooltipsSettings.sTTT_Click2showFiltering2 & vbCrLf
        ss = ss & TooltipsSettings.sTTT_Click2showFiltering3 & vbCrLf
        ss = ss & TooltipsSettings.sTTT_Click2showFiltering4

        toolTip1.SetToolTip(GrZeroResetTime, ss)
        toolTip1.SetToolTip(LbLAverZeroTime_ms, ss)
        toolTip1.SetToolTip(LbLInput3_ZT_sec, ss)
        toolTip1.SetToolTip(LbLResetInp4Time, ss)

        toolTip1.SetToolTip(LbLMaxTimeBTW_LR, " Maximal time delay between left and right wheels " & vbCrLf _
                            & " 0 = no limit")

        toolTip1.SetToolTip(LblMinTimeOnScaleMs, " Minimal time an axle should be on scales ")

        toolTip1.SetToolTip(LbLChannel, "Press CTRL+x to switch to channel x")
    End Sub


    Private Sub Read_Auto_Zero_Parameters()
        Dim sReply, sReply1 As String
        ' The background is reset first, so the yellow test below reflects only this read.
        LBLWork.BackColor = BackColor
        Read_LCIC_WIM(getRAddr(47), LBLWork, "0", sReply, "1")

        ' CInt throws if the read leaves non-numeric text.
        i_AutoZeroAct = CInt(LBLWork.Text)
        txt_AutoZeroAct = i_AutoZeroAct

        If LBLWork.Text = "1" Then
            chkAutoZeroAct.CheckState = CheckState.Checked
            chkAutoZeroAct.ForeColor = LBLWork.ForeColor
        Else
            chkAutoZeroAct.CheckState = CheckState.Unchecked
            chkAutoZeroAct.ForeColor = LBLWork.ForeColor
            ' Any value other than "0" or "1" is corrected by writing "0" to the matching write
            ' address, then waiting cSR200.
            If LBLWork.Text <> "0" Then
                Write_LCIC_WIM(getWAddr(47) & "0" & vbCr, LBLWork, "0", sReply1)
                Delay(cSR200)
            End If
        End If
        Dim OptSenColor As System.Drawing.Color
        OptSenColor = LBLWork.BackColor
        If OptSenColor.Equals(System.Drawing.Color.Yellow) Then
            chkAutoZeroAct.BackColor = LBLWork.BackColor
            chkAutoZeroAct.ForeColor = LBLWork.ForeColor

        Else
            chkAutoZeroAct.BackColor = BackColor
            chkAutoZeroAct.ForeColor = Me.ForeColor
        End If

        ' The minimum and maximum use the current resolution format, and the time limit uses the
        ' "0" format; all three are then converted with CSng.
        Read_LCIC_WIM(getRAddr(49), txtZeroMax, sCurResolutionFormat, sReply, "-10")

        Read_LCIC_WIM(getRAddr(48), txtZeroMin, sCurResolutionFormat, sReply, "-10")

        Read_LCIC_WIM(getRAddr(50), txtAutoZero_TimeLimit, "0", sReply, "4")
        f_AutoZeroMin = CSng(txtZeroMin.Text)
        f_AutoZeroMax = CSng(txtZeroMax.Text)
        f_AutoZero_TimeLimit = CSng(txtAutoZero_TimeLimit.Text)
    End Sub ' Read_AutoZero_Parameters

End Class
