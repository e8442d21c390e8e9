Option Strict Off
Option Explicit On

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the port at 115200 8N1 (a USB port by its serial number), selects the RS-485 address
    ''' where the port needs one, sends "V" and accepts an LCIC-4CH answer. Sets sCard_version,
    ''' fCard_version, iCard_version_EX (1000 x version) and s4CH_BoardVersionPoint ("V3.128").
    ''' The port dialog calls it too.
    ''' </summary>
    Public Function Is_LCIC_Port(ByVal port As Integer) As Boolean
        Dim iPos, iRead, iFastRetry, iRetry, iOpenRetry As Integer
        Dim sVersion As String
RepeatOpen:
        m_LCICPort = port
        iRetry = 0
        Try
            m_CommPort.Close()
            If m_CommPort.sPortType <> "COM" Then m_CommPort.SerialNumber = Serial_Number(port - 1)
            m_CommPort.Open(port, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            Add_to_LogFile("Is_LCIC_Port: port " & port & " is opened.")
CheckAgain:
            Try
                m_CommPort.ClearInputBuffer()
                ' RS-232 and plain USB ports reach the board directly; other ports first select its
                ' RS-485 address.
                If Not sShortPortName.StartsWith("SCI port COM") Then
                    If sShortPortName.IndexOf("USB") >= 0 AndAlso sShortPortName.IndexOf("USB2SCI") < 0 Then
                        iFirstRS485Address = 0
                    ElseIf Not (SerialPortAddr0_FLag AndAlso iFirstRS485Address = 0) Then
                        If F_SEL_RS485Address Is Nothing Then F_SEL_PRT.Scan_RS_485_Address()
                        If ActivateNewAddress_New(iFirstRS485Address) <= 0 Then
                            iRetry += 1
                            If iRetry <= 4 Then GoTo CheckAgain
                            sFirstRS485Address = CStr(iFirstRS485Address)
                            Show_No_response_from_address()
                            Return False
                        End If
                        CurrRS485Address = iFirstRS485Address
                        Update_RS485Address(iFirstRS485Address)
                        If F_SEL_RS485Address IsNot Nothing Then F_SEL_RS485Address.Hide()
                    End If
                End If
SendV:
                m_CommPort.WriteCOM("V")
                Delay(10)
                If iFirstRS485Address > i_RS485_address_Min And iFirstRS485Address <= i_RS485_address_Max Then Delay(2 * iFirstRS485Address)
                Application.DoEvents()
                iRetry += 1
                iRead = m_CommPort.ReadCOM(20)
                ' A full 20-character read is the board streaming in a fast mode: leave it and ask again.
                If iRead = 20 AndAlso iFastRetry < 3 Then
                    If Exit_from_Fast_mode() Then
                        iFastRetry += 1
                        GoTo SendV
                    End If
                End If
                sCard_version = m_CommPort.InputStreamString
                iPos = sCard_version.IndexOf("-mode")
                If iPos >= 3 Then
                    sCard_version = sCard_version.Substring(0, iPos + 5)
                Else
                    iPos = sCard_version.IndexOf(gcCommon_Card_version)
                    If iPos >= 0 Then sCard_version = sCard_version.Substring(iPos)
                End If
                Add_to_LogFile("Is_LCIC_Port: " & sCard_version)
                ' 9 = an LCIC-4CH in general mode; 1 = a mode was left, ask again; others: not this board.
                Select Case Test_1st_Char(sCard_version)
                    Case 9
                    Case 1, -10
                        If iRetry >= 5 Then
                            m_CommPort.Close()
                            Return False
                        End If
                        GoTo CheckAgain
                    Case Else
                        m_CommPort.Close()
                        Return False
                End Select

                iPos = sCard_version.IndexOf(vbCr)
                If iPos > 0 Then sCard_version = sCard_version.Substring(0, iPos)
                s4CH_BoardVersionPoint = sCard_version.Substring(gcCommon_Card_version.Length - 1)
                sVersion = sCard_version.Substring(gcCommon_Card_version.Length, Math.Min(5, sCard_version.Length - gcCommon_Card_version.Length))
                If IsNumeric2(sVersion) Then
                    fCard_version = CSng(sVersion)
                    iCard_version_EX = CInt(1000 * CDbl(sVersion))
                Else
                    fCard_version = 0.19
                    iCard_version_EX = 190
                End If
                If Me.Text.IndexOf("Controller-Version") < 0 Then Me.Text &= " V1.05, Controller-Version " & sCard_version
                m_CommPort.ClearInputBuffer()
                Return True
            Catch ex As Exception
                ' A read timeout asks again, then reopens the port, at most 3 times.
                If ex.Message = "Read Error: Timeout error" Then
                    If iRetry < 5 Then GoTo CheckAgain
                    iOpenRetry += 1
                    If iOpenRetry < 3 Then GoTo RepeatOpen
                    MsgBox("Could not open " & port & " port. Try to reset the controller.", 0, Me.Text)
                End If
                m_CommPort.Close()
                Return False
            End Try
        Catch exc As Exception
            ' The port did not open: Yes returns False so the caller offers another port, No ends.
            If clstPorts.Items.Count > port - 1 AndAlso port >= 1 Then clstPorts.SetItemChecked(port - 1, False)
            If MessageBox.Show("Could not open " & port & " port." & vbCrLf & _
                               "Possible problem: the controller is in use by another application." & vbCrLf & _
                               "Click 'Yes' to retry or 'No' to end the program.", cAttention, _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then Do_End_Application()
        End Try
        Return False
    End Function

    ''' <summary>Shows the RS-485 address in the caption of the current reading.</summary>
    Private Sub Update_RS485Address(ByVal iRS485Address As Integer)
        GrCurrentReading.Text = GrCurrentReading_Text & CurrentChannelCaption & " (RS485 address = " & iRS485Address & ")"
    End Sub

    ''' <summary>
    ''' Enables or disables the RS-485 address menu; the address in use stays disabled. USB ports
    ''' and a direct link (address 0) have no address menu.
    ''' </summary>
    Private Sub DisableContextMenu(ByVal FT As Boolean)
        If sShortPortName.IndexOf("USB") >= 0 AndAlso sShortPortName.IndexOf("USB2SCI") < 0 Then Exit Sub
        If iFirstRS485Address < 1 Or iFirstRS485Address > 64 Then Exit Sub
        For Each mi As MenuItem In MenuItem64
            If mi IsNot Nothing Then mi.Enabled = FT
        Next
        If MenuItem64(iFirstRS485Address - 1) IsNot Nothing Then MenuItem64(iFirstRS485Address - 1).Enabled = False
    End Sub

    Public Sub Do_Manual_Address_Selection()
        F_SEL_RS485Address.Show_Address_List(True)
    End Sub

    ''' <summary>After three scans without an address list: True when the user wants another scan.</summary>
    Private Function Do_NewAtt(ByVal bAnswer_Flag As Boolean) As Boolean
        Dim sMsg As String = "No board answered on this port."
        If bAnswer_Flag Then sMsg = "The board answered, but no RS-485 address was found."
        Return MessageBox.Show(sMsg & vbCrLf & "Scan the addresses again?", cAttention, MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question) = DialogResult.Yes
    End Function

    ''' <summary>
    ''' The wizard talks at 115200 only: when nothing answered, the user may set the board to
    ''' 115200 and scan again (True).
    ''' </summary>
    Private Function Do_New_Baudrate(ByVal port As Integer) As Boolean
        Return MessageBox.Show("No board answered on port COM" & port & " at 115200 baud." & vbCrLf & _
                               "Set the board to 115200 baud and click 'Yes' to scan again.", cAttention, _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
    End Function

    ''' <summary>
    ''' The main loop's suspend check: True while suspended. Suspend closes the port so another
    ''' program can use the board; resume opens it again at 115200 8N1.
    ''' </summary>
    Private Function Do_Suspend_Resune() As Boolean
        If btnSuspendResume.Text = CommonMessages.csResume Then
            If Port_Stop_Flag Then
                m_CommPort.Close()
                Port_Stop_Flag = False
            End If
            Return True
        End If
        If Port_Cont_Flag Then
            Try
                m_CommPort.Close()
                Port_Cont_Flag = False
                m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                Board_isBuzy_by_another_Application = False
                LbLNext.Text = PrevLbLNext_Text
            Catch ex As Exception
                btnSuspendResume.Text = CommonMessages.csResume
                Port_Cont_Flag = True
                Board_isBuzy_by_another_Application = True
                Return True
            End Try
        End If
        Return False
    End Function

    ''' <summary>Builds the register strings of channels 1..4: address ch * 1000 + N, "R"/"W" & address & CR.</summary>
    Public Sub Init_Calib_Name_R_Command()
        Dim ch, k As Integer
        For ch = 1 To 4
            Init_Reg(sA2_Unit_CH, sR2_Unit_CH, sW2_Unit_CH, ch, 2)
            Init_Reg(sA3_TotalLoadCellCap_CH, sR3_TotalLoadCellCap_CH, sW3_TotalLoadCellCap_CH, ch, 3)
            Init_Reg(sA4_MaximumLoad_CH, sR4_MaximumLoad_CH, sW4_MaximumLoad_CH, ch, 4)
            Init_Reg(sA5_Resolution_CH, sR5_Resolution_CH, sW5_Resolution_CH, ch, 5)
            Init_Reg(New String(4) {}, sR6_Zero_A2D_CH, sW6_Zero_A2D_CH, ch, 6)
            Init_Reg(sA7_Gain_CH, sR7_Gain_CH, sW7_Gain_CH, ch, 7)
            Init_Reg(sA8_Date_CH, sR8_Date_CH, sW8_Date_CH, ch, 8)
            Init_Reg(sA9_CalibNumber_CH, sR9_CalibNumber_CH, sW9_CalibNumber_CH, ch, 9)
            Init_Reg(sA11_Time_CH, sR11_Time_CH, sW11_Time_CH, ch, 11)
            Init_Reg(sA42_Threshold_CH, New String(4) {}, sW42_Threshold_CH, ch, cA_WIM_THRESHOLD_N)
            Init_Reg(sA48_ZeroMin_CH, New String(4) {}, sW48_ZeroMin_CH, ch, cA_WIM_AUTOZERO_WGT_LO_N)
            Init_Reg(sA49_ZeroMax_CH, New String(4) {}, sW49_ZeroMax_CH, ch, cA_WIM_AUTOZERO_WGT_UP_N)
            ' The name takes words 24..34 of the channel.
            iNameAddr(ch) = ch * cChanBase + 24
            For k = 0 To 10
                iCalib_NameR(k, ch) = "R" & (iNameAddr(ch) + k) & vbCr
                iCalib_NameW(k, ch) = "W" & (iNameAddr(ch) + k) & vbCr
            Next
        Next
    End Sub

    Private Sub Init_Reg(ByVal sA() As String, ByVal sR() As String, ByVal sW() As String, ByVal ch As Integer, ByVal N As Integer)
        sA(ch) = CStr(ch * cChanBase + N)
        sR(ch) = "R" & sA(ch) & vbCr
        sW(ch) = "W" & sA(ch) & vbCr
    End Sub

    ''' <summary>The controls Are_data_changed scans for the changed colour.</summary>
    Public Sub Create_Coll()
        Coll = New Collection
        For Each ctl As Control In New Control() {txtCalib_Name, CbxLoadCellmV_V, Cbx_Unit, txtLoadCellsCapacity, _
                                                  txtMaximumLoad, CbxResolution, txtLoadCellmV_V_REAL, txtZeroBalance_REAL}
            Coll.Add(ctl)
        Next
    End Sub

    ''' <summary>The names of the parameters the board gave no valid value for, e.g. "Unit, Zero A / D".</summary>
    Private Function Create_Non_Calibrated_String() As String
        Dim Names() As Label = {Nothing, LbLLoadCellmV_V, LbL_Unit, LbLLoadCellsCapacity, LbLMaximumLoad, LbLResolution, _
                                LbLZeroA2D_C_LC, LbLGainStep1Capt, Nothing, LbLCounter}
        Dim sList As String = ""
        For i As Integer = 1 To 9
            If Board_Param_Is_Default(i) AndAlso Names(i) IsNot Nothing Then
                If sList <> "" Then sList &= ", "
                sList &= Names(i).Text.TrimEnd(". ".ToCharArray())
            End If
        Next
        Return sList
    End Function

    ''' <summary>The redraw flag of the adjustment form's graph: a move of this window redraws it.</summary>
    Private WriteOnly Property Flag_XXXX As Boolean
        Set(ByVal value As Boolean)
            frm_NonLinearScaleAdjustment.Graph.Flag_XXXX = value
        End Set
    End Property

    ''' <summary>Reads the channel's filter (register ch * 1000 + 23) into the calibration protocol.</summary>
    Private Sub Read_Filters()
        Dim sResponse As String = ""
        Read_LCIC_WIM(getRAddr(23), LBLWork, "0", sResponse, "100")
        Do_current_protocoll("Filter = " & LBLWork.Text)
    End Sub

    ''' <summary>
    ''' One item "RS485->n" for each address the scan found (ticked in the address window); the
    ''' address in use is checked and disabled. The port dialog calls it after the scan.
    ''' </summary>
    Public Sub CreateItemsForConMenu()
        Dim iChecked As Integer = -1
        iPrev_RS485Address = iFirstRS485Address
        For j As Integer = 0 To 63
            If F_SEL_RS485Address.ChkLstbxRS485Address.GetItemCheckState(j) = CheckState.Checked Then
                MenuItem64(j) = New MenuItem("RS485->" & (j + 1))
                ContextMenuSelectAddress.MenuItems.Add(MenuItem64(j))
                If j + 1 = iFirstRS485Address Then iChecked = j
                AddHandler MenuItem64(j).Click, AddressOf SelectRS485address_Click
            End If
        Next
        If iChecked >= 0 Then
            MenuItem64(iChecked).Enabled = False
            MenuItem64(iChecked).Checked = True
            iPrev_RS485Address = iChecked + 1
        End If
    End Sub

    ''' <summary>
    ''' Switches to the board of the address picked ("RS485->n") and reads its calibration. An
    ''' address that does not answer, or answers as no LCIC-4CH, leaves the previous one active.
    ''' Ignored while suspended.
    ''' </summary>
    Private Sub SelectRS485address_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMenuItem1.Click
        Dim sAddress As String = sender.Text.Substring(sender.Text.IndexOf("RS485->") + 7)
        Update_PW_Timeout()
        If btnSuspendResume.Text = CommonMessages.csResume Then Exit Sub
        ' The main loop waits: the reads below pump messages while they wait for the board.
        TimerMainLoop.Enabled = False
        Try
            If ActivateNewAddress_New(CInt(sAddress)) = 0 Then
                sFirstRS485Address = sAddress
                Show_No_response_from_address()
                Exit Sub
            End If
            iEnd1_or_Ignore0 = 0
            Dim iAns As Integer = Is_theBoard_in_Gen_Mode()
            iEnd1_or_Ignore0 = 1
            If iAns = 0 Then
                ActivateNewAddress_New(iPrev_RS485Address)
                Exit Sub
            End If
            New_address_Flag = True
            MenuItem64(iPrev_RS485Address - 1).Enabled = True
            MenuItem64(iPrev_RS485Address - 1).Checked = False
            iFirstRS485Address = CInt(sAddress)
            CurrRS485Address = iFirstRS485Address
            MenuItem64(iFirstRS485Address - 1).Enabled = False
            MenuItem64(iFirstRS485Address - 1).Checked = True
            iPrev_RS485Address = iFirstRS485Address
            DisableContextMenu(False)
            Read_All_Calib_Parameters(2)
            Update_RS485Address(iFirstRS485Address)
            DisableContextMenu(True)
        Catch ex As Exception
            DoStop()
        Finally
            TimerMainLoop.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Suspend: the main loop closes the port, so another program can use the board. Resume: the
    ''' main loop opens it again (Do_Suspend_Resune), and the prompt shown before comes back.
    ''' </summary>
    Private Sub btnSuspendResume_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSuspendResume.Click
        If btnSuspendResume.Text = CommonMessages.csSuspend Then
            btnSuspendResume.Text = CommonMessages.csResume
            toolTip1.SetToolTip(btnSuspendResume, CommonMessages.csClickResume2reconnectThisAppL1 & vbCr & CommonMessages.csClickResume2reconnectThisAppL2)
            PrevLbLNext_Text = LbLNext.Text
            Port_Stop_Flag = True
            Port_Cont_Flag = False
        Else
            btnSuspendResume.Text = CommonMessages.csSuspend
            toolTip1.SetToolTip(btnSuspendResume, CommonMessages.csClickSuspend2runOtherAppl)
            Port_Stop_Flag = False
            Port_Cont_Flag = True
        End If
        DisableContextMenu(Port_Cont_Flag)
    End Sub

End Class
