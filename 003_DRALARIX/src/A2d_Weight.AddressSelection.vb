' Selects the active RS485 controller address, scans a serial port for controllers, and reads,
' writes and restores controller parameters, with a log file kept alongside. A context-menu click
' turns the main loop timer off, activates the chosen address, checks the board's mode, then swaps
' the menu check marks and reads filter and calibration parameters before turning the timer back
' on. AddressScan opens the port, alternates two probe strings and sorts each reply into user
' stop, direct address-0 answer, address list or failure, restarting through labels. Parameter
' writes go through If_fParam_is_New_Then_Save_to_Board into Write_LCIC_WIM4, which sends the
' command header and the value as two exchanges.
Option Strict Off
Option Explicit On
Imports System.IO

Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Speed unit suffixes chosen by Read_Internal_parameters from parameter 365: code 0 gives
    ''' km/h, any other number gives mph.
    ''' </summary>
    Private Const csSpeed_Unit_kmph As String = " km/h"
    Private Const csSpeed_Unit_mph As String = " mph"

    ''' <summary>
    ''' When the suspend/resume button shows this text the loop is suspended, and the address click
    ''' handler returns before touching the timer or the port.
    ''' </summary>
    Private Const csResume As String = "Resume"

#Region "ContextMenu"
    ''' <summary>
    ''' Menu items are indexed by address minus one, so address 3 is item 2. The current address's
    ''' item is kept disabled and checked (Checked = Not Enabled), and every other item is enabled
    ''' and unchecked.
    ''' </summary>
    Private Sub SelectRS485address_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMenuItem1.Click
        Dim i As Integer
        Dim sAddress As String = sender.text()
        Dim sMenuItem As String = sender.text()
        Dim iAddress As Integer
        If btnSuspendResume.Text = csResume Then Exit Sub
        ' The main loop pauses while this talks to the controllers: its waits let the loop's timer run.
        TimerMainLoop.Enabled = False

        Try
            ' The previous item is released before the attempt. Each failure path below sets it
            ' back to disabled and checked so it stays marked as current.
            MenuItem64(iPrev_RS485Address - 1).Enabled = True
            MenuItem64(iPrev_RS485Address - 1).Checked = Not MenuItem64(iPrev_RS485Address - 1).Enabled

            ' "RS485->" is 7 characters long, hence i + 7. For example "RS485->12" gives 12. Text
            ' without the marker goes to DoStop.
            i = sAddress.IndexOf("RS485->")
            If i >= 0 Then
                sMenuItem = sAddress.Substring(i + 7)
                iAddress = CInt(sMenuItem)
                ' A result of 0 is treated as no response. sFirstRS485Address is set to the
                ' rejected address only so the message can show it.
                If ActivateNewAddress_New(iAddress) = 0 Then
                    sFirstRS485Address = sMenuItem
                    MessageBox.Show("No response from address " + sFirstRS485Address + vbLf + vbCr + "Please select another address.", "Attention!!!", MessageBoxButtons.OK)
                    MenuItem64(iPrev_RS485Address - 1).Enabled = False
                    MenuItem64(iPrev_RS485Address - 1).Checked = Not MenuItem64(iPrev_RS485Address - 1).Enabled
                    Exit Sub
                End If

                ' iEnd1_or_Ignore0 is 0 only for the duration of the mode query and is set back to
                ' 1 right after it.
                iEnd1_or_Ignore0 = 0
                i = Is_theBoard_in_Gen_Mode()
                iEnd1_or_Ignore0 = 1
                ' A mode result of 0 rejects the new address, and the previous address is
                ' activated again so the controller in use stays the same.
                If i = 0 Then
                    sFirstRS485Address = sMenuItem
                    MenuItem64(iPrev_RS485Address - 1).Enabled = False
                    MenuItem64(iPrev_RS485Address - 1).Checked = Not MenuItem64(iPrev_RS485Address - 1).Enabled
                    ActivateNewAddress_New(iPrev_RS485Address)
                    Exit Sub
                End If

                ' From here iPrev_RS485Address equals the new address, so the next click releases
                ' this item.
                New_address_Flag = True
                iFirstRS485Address = iAddress
                MenuItem64(iPrev_RS485Address - 1).Enabled = True
                MenuItem64(iPrev_RS485Address - 1).Checked = Not MenuItem64(iPrev_RS485Address - 1).Enabled
                MenuItem64(iFirstRS485Address - 1).Enabled = False
                MenuItem64(iFirstRS485Address - 1).Checked = Not MenuItem64(iFirstRS485Address - 1).Enabled
                iPrev_RS485Address = iFirstRS485Address
                ' The new controller goes through the start states: empty scales, weighing mode.
                iFlag_Truck_Status = 0

                DisableContextMenu(False)
                ' The progress bar sits at the bottom of the current-reading group box while the
                ' parameter reads run, then it is filled to maximum and hidden.
                ProgressBar_0.Top = Me.GrCurrentReading.Height - Me.ProgressBar_0.Height
                ProgressBar_0.Visible = True
                Read_Filters_Parameters()
                Read_Calib_Parameters_Monitor()
                ProgressBar_0.Visible = True
                ProgressBar_0.Value = ProgressBar_0.Maximum
                Update_RS485Address(iFirstRS485Address)
                DisableContextMenu(True)
                ProgressBar_0.Visible = False
            Else
                DoStop()
            End If
        Catch ex As Exception
            DoStop()
        Finally
            ' Finally runs for every exit inside Try, including the Exit Sub returns, so the timer
            ' always restarts once it has been stopped here.
            TimerMainLoop.Enabled = True
        End Try

    End Sub
    ''' <summary>
    ''' Returns "UserStoppedAddScan" when the user stops, "RS232adr0" when a controller answers
    ''' directly as address 0, and the raw reply when it contains "*". It returns "" after repeated
    ''' failures. LcicLabel0 reopens the port and restarts the scan, and LcicLabel1 resends the
    ''' probe. j counts restarts across the whole call and is not reset at the labels: replies 1 and
    ''' 2 restart, and the third failure gives up.
    ''' </summary>
    Public Function AddressScan(ByVal NewAddress As Integer) As String
        Dim sResp As String
        Dim sResp1 As String
        Dim i As Integer
        Dim iDelay As Integer
        Dim iMaxNum As Integer
        Dim StartTime As Integer
        Dim EndTime As Integer
        Dim sMessage As String
        Dim iZZ As Integer

        Dim j, k, l As Integer
        Dim m As Integer = 0

        ' Each checkbox step waits 40 ms, so a pass over 64 addresses takes about 2.6 s plus
        ' DoEvents time.
        iDelay = 40
        StartTime = 0
        iMaxNum = 65 * iDelay
        EndTime = 0
        i = 0
        j = 0

' Restart point. The port is closed and reopened at iBaudRateCur, which matters after the baud
' rate is raised below, and Flag_Catch is cleared.
LcicLabel0:
        Dim Flag_Catch As Boolean = False
        EndTime = 0

        m_CommPort.Close()
        i = 0
        A2D_WGT_Flag = True
        TotalAddressNumber = 0
        F_SEL_RS485Address.LbLMsg.Text = "Please wait..."
        F_SEL_RS485Address.LbLMsg.Text += vbCrLf & "Or click '" & F_SEL_RS485Address.btnStop.Text & "' to change Port and/or Baud Rate manually."

        ' Opens with 8 data bits, no parity and one stop bit.
        m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
        m = 1
        iZZ = 1
' Resend point, used after a "?100" reply or a read timeout. iZZ is odd for ":999"+CR and even for
' "::", so each resend switches probe.
LcicLabel1:
        sResp = ""
        StartTime = GetTickCount()
        If iZZ Mod 2 = 0 Then
            m_CommPort.WriteCOM_New("::")
        Else
            m_CommPort.WriteCOM(":999" & vbCr)
        End If
        ' m records how far the Try got, so the Catch can tell a failed ReadCOM (m = 4) from a
        ' later failure.
        m = 3
        l = 0
        Do 'iZZ
            ' The stop flag is cleared when it is acted on, so the next scan starts without it.
            If Flag_UserStoppedAddressScanning Then
                Flag_UserStoppedAddressScanning = False
                AddressScan = "UserStoppedAddScan"
                Exit Function
            End If

            ' A disabled Stop button hands over to manual selection. sResp was emptied at
            ' LcicLabel1, so the result is "" on that path.
            If F_SEL_RS485Address.btnStop.Enabled = False Then
                Do_Manual_Address_Selection()
                AddressScan = sResp
                Exit Function
            End If

            ' Starts at index 1. Checkboxes not already marked detected are flashed to the
            ' unchecked colour and then left in the not-detected colour. The loop ends at
            ' giMaximalAddress or 64, whichever comes first.
            i = 1
            Do
                If Flag_UserStoppedAddressScanning Then Exit Do
                With F_SEL_RS485Address.chkAddressList(i).BackColor
                    If (Not .Equals(ColChecked_And_Detected)) Then
                        F_SEL_RS485Address.chkAddressList(i).BackColor = ColUnchecked
                        F_SEL_RS485Address.chkAddressList(i).Refresh()
                        F_SEL_RS485Address.chkAddressList(i).BackColor = ColChecked_And_Not_Detected
                    End If
                End With
                Delay(iDelay)
                System.Windows.Forms.Application.DoEvents()
                If i >= giMaximalAddress Then Exit Do
                i = i + 1
            Loop Until i > 64

            If Flag_UserStoppedAddressScanning Then
                Flag_UserStoppedAddressScanning = False
                AddressScan = "UserStoppedAddScan"
                Exit Function
            End If

            Try
                ' k is the character count read, and it trims InputStreamString to this read's
                ' bytes at the Substring below.
                Delay(500)
                m = 4
                k = m_CommPort.ReadCOM(500)
                m = 5
                sResp1 = m_CommPort.InputStreamString
                m = 6
                sResp1 = sResp1.Substring(0, k)
                m = 7
                ' The checks run in order: catch mode, then a direct answer, then "?100" (resend
                ' with the other probe), and anything else is added to sResp.
                If sResp1.IndexOf("Catch-mode") >= 0 Then
                    Flag_Catch = True

                    ' Exit_From_XXX_mode returning 1 means the board left catch mode and is then
                    ' handled as a direct address-0 connection. Any other result calls DoStop and
                    ' continues with the reply.
                    EndTime = Exit_From_XXX_mode(sResp1, "Catch-mode")
                    If EndTime = 1 Then
                        SerialPortAddr0_FLag = True
                        AddressScan = "RS232adr0"
                        Exit Function
                    Else
                        DoStop()
                    End If

                ElseIf ((sResp1.IndexOf("00 OK") >= 0) Or (sResp1.IndexOf("FALSE") >= 0) Or (sResp1.IndexOf("RS485") >= 0)) Then
                    ' "00 OK", "FALSE" or "RS485" mean the controller answered without an RS485
                    ' address. The address becomes 0, and the auto-baud flag moves from 0 to 1.
                    Flag_Catch = True
                    SerialPortAddr0_FLag = True
                    iFirstRS485Address = 0
                    If F_SEL_PRT.Flag_Baudrate_Auto = 0 Then F_SEL_PRT.Flag_Baudrate_Auto = 1

                    AddressScan = "RS232adr0"
                    Exit Function
                ElseIf sResp1.IndexOf("?100") >= 0 Then
                    iZZ = iZZ + 1
                    GoTo LcicLabel1
                Else
                End If

                sResp = sResp & sResp1

                If sResp <> "" Then
                    ' "*" marks listed addresses. The whole reply goes to the address form, and
                    ' the port is saved as the last one that worked.
                    If sResp.IndexOf("*") >= 0 Then
                        Flag_Catch = True
                        Call F_SEL_RS485Address.AddressesScanning(sResp)
                        Call F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                        AddressScan = sResp
                        Exit Function
                    Else
                        j += 1
                        If j <= 2 Then
                            GoTo LcicLabel0
                        Else
                            j = 0
                            AddressScan = ""
                            Exit Function
                        End If
                    End If
                Else
                    j += 1
                    If j <= 2 Then
                        GoTo LcicLabel0
                    Else
                        j = 0
                        AddressScan = ""
                        Exit Function
                    End If
                End If
            Catch ex As Exception
                ' Timeouts resend with iZZ incremented. Starting from iZZ = 1, at most seven
                ' resends happen before the timeout falls through to the retry counting.
                If ex.Message.IndexOf("Read Error: Timeout error") >= 0 Then
                    iZZ = iZZ + 1
                    If iZZ <= 8 Then GoTo LcicLabel1
                End If
                ' A failed ReadCOM re-runs the loop body (stop checks, animation, read) up to
                ' twice. l is reset to 0 at every resend.
                If m = 4 Then
                    l = l + 1
                    If l < 3 Then
                        System.Windows.Forms.Application.DoEvents()
                        Continue Do  'while l<3
                    End If
                End If

                j += 1
                If j <= 2 Then
                    GoTo LcicLabel0
                Else

                    j = 0
                    ' After three failed restarts with no recognised reply at 19200 or below, the
                    ' rate is raised to 115200, the user is told to reset the controller, and the
                    ' scan restarts with j back at 0. Above 19200 the code falls out of Try to the
                    ' Exit Function below with the result never assigned.
                    If Flag_Catch = False Then
                        If iBaudRateCur <= 19200 Then
                            iBaudRateCur = 115200
                            sMessage = "The application can't communicate with the controller."
                            sMessage = sMessage & Chr(10) & Chr(13)
                            sMessage = sMessage & "Probably controller's baud rate is more than 19200,"
                            sMessage = sMessage & Chr(10) & Chr(13)
                            sMessage = sMessage & "                  or the port # is incorrect."
                            sMessage = sMessage & Chr(10) & Chr(13)
                            sMessage = sMessage & "    Please reset the controller."
                            sMessage = sMessage & Chr(10) & Chr(13)
                            sMessage = sMessage & "Controller's actual baud rate will be displayed on "
                            sMessage = sMessage & Chr(10) & Chr(13)
                            sMessage = sMessage & "the LED display (Sb xxxxx). Then click 'OK'. "
                            sMessage = sMessage & Chr(10) & Chr(13)
                            sMessage = sMessage & "In case the port # is incorrect, click 'Stop' and redefine the port #."

                            MessageBox.Show(sMessage, "Attention!!!", MessageBoxButtons.OK)
                            ' Shows the new rate so the user can compare it with the controller's
                            ' LED display.
                            F_SEL_RS485Address.LbLPCBaudrate.Text = "PC Baudrate = " & iBaudRateCur
                            j = 0
                            GoTo LcicLabel0
                        End If
                    Else
                        AddressScan = ""
                        Exit Function
                    End If
                End If
            End Try

            ' The Do loop only repeats through Continue Do. Every other path out of the Try ends
            ' the function here.
            Exit Function
        Loop
    End Function
    ''' <summary>
    ''' The range is inclusive and already-detected boxes are left alone. A call with (3, 7) marks 3
    ''' through 7 unless one of them is detected.
    ''' </summary>
    Private Sub FixUnExistAddressess(ByVal sti As Integer, ByVal endi As Integer)
        Dim i As Integer

        For i = sti To endi
            With F_SEL_RS485Address.chkAddressList(i).BackColor
                If (Not .Equals(ColChecked_And_Detected)) Then
                    F_SEL_RS485Address.chkAddressList(i).BackColor = ColChecked_And_Not_Detected
                    F_SEL_RS485Address.chkAddressList(i).Refresh()
                End If
            End With
        Next i
    End Sub
    ''' <summary>
    ''' Parses entries of the form "*&lt;address&gt;" + CR and recurses on the rest of the string.
    ''' ci2 is the lowest address still open. For "*3\r*7\r" with ci2 = 1: boxes 1–3 are marked not
    ''' detected, then 3 detected; the recursion with ci2 = 3 marks 4–7, then 7 detected, so the
    ''' count becomes 2. An entry below ci2 ends the recursion. A text without "*", or a non-numeric
    ''' address, reaches DoStop.
    ''' </summary>
    Private Sub Set_Board_Addresses(ByVal ci2 As Integer, ByVal SResp As String)
        Dim i, j, iAddress As Integer
        Dim sAddressList As String = SResp

        Try
            i = sAddressList.IndexOf("*")
            If i >= 0 Then
                j = sAddressList.IndexOf(vbCr, i)
                If j > 1 Then
                    iAddress = CInt(sAddressList.Substring(i + 1, j - i - 1))
                    If iAddress >= ci2 Then
                        FixUnExistAddressess(ci2, iAddress)
                        F_SEL_RS485Address.chkAddressList(iAddress).BackColor = ColChecked_And_Detected

                        F_SEL_RS485Address.chkAddressList(iAddress).Checked = True
                        F_SEL_RS485Address.chkAddressList(iAddress).Enabled = False
                        TotalAddressNumber = TotalAddressNumber + 1
                        ' TotalAddressNumberMax keeps the highest count seen over all calls, and
                        ' the label shows that value. iDefault_Active_Address ends as the highest
                        ' address found.
                        If TotalAddressNumberMax < TotalAddressNumber Then TotalAddressNumberMax = TotalAddressNumber
                        F_SEL_RS485Address.LbLTotalAddressNumber.Text = TotalAddressNumberMax
                        F_SEL_RS485Address.LbLTotalAddressNumber.Visible = True
                        F_SEL_RS485Address.LbLTotalAddress.Visible = True
                        If iDefault_Active_Address < iAddress Then iDefault_Active_Address = iAddress
                        ci2 = iAddress
                        sAddressList = sAddressList.Substring(j + 1)
                        If sAddressList <> "" Then
                            Set_Board_Addresses(ci2, sAddressList)
                        End If
                    End If
                Else
                End If

            Else
                DoStop()
            End If

        Catch ex As Exception
            DoStop()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the address list form for a manual choice. AddressScan calls it when the Stop button
    ''' has been disabled.
    ''' </summary>
    Public Sub Do_Manual_Address_Selection()
        F_SEL_RS485Address.Show_Address_List(True)
    End Sub

    Private Sub DisableContextMenu(ByVal FT As Boolean)
        If sShortPortName.IndexOf("USB") >= 0 AndAlso sShortPortName.IndexOf("USB2SCI") < 0 Then

        Else
            If iFirstRS485Address = 0 Then
                Exit Sub
            End If
        End If

    End Sub
    ''' <summary>
    ''' Titles the readings group with the given address. The _old variant below takes it from
    ''' iFirstRS485Address instead.
    ''' </summary>
    Private Sub Update_RS485Address(ByVal iRS485Address As Integer)
        GrCurrentReading.Text = "Current Reading (RS485 address = " + iRS485Address.ToString() + ")"
    End Sub
    Private Sub Update_RS485Address_old()
        GrCurrentReading.Text = "Current Reading (RS485 address = " + iFirstRS485Address.ToString() + ")"
    End Sub

    ''' <summary>
    ''' Sends "V", waits 10 ms, reads with a 20 timeout and keeps the reply in sCard_version.
    ''' "LCIC-4CH" gives 5. A first character other than "V" returns Test_1st_Char's result, and for
    ''' any value except 1, -10 or 0 the port is closed first. A reply starting with "V" without
    ''' "LCIC-4CH" returns 0, which the click handler treats as rejection. An empty reply makes
    ''' Substring throw, which goes to DoStop.
    ''' </summary>
    Private Function Is_theBoard_in_Gen_Mode() As Integer
        Dim iResult As Integer
        Dim j1 As Integer
        Dim s1 As String

        Try
            m_CommPort.WriteCOM("V")
            Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
            TimeoutCounter += 1
            j1 = m_CommPort.ReadCOM(20)
            sCard_version = m_CommPort.InputStreamString

            If sCard_version.IndexOf("LCIC-4CH") >= 0 Then
                iResult = 5
                Is_theBoard_in_Gen_Mode = iResult
                Exit Function
            Else
                s1 = sCard_version.Substring(0, 1)
                If s1 <> "V" Then
                    iResult = Test_1st_Char(s1)
                    Select Case iResult
                        Case 1
                            Is_theBoard_in_Gen_Mode = iResult
                            Exit Function
                        Case -10
                            Is_theBoard_in_Gen_Mode = iResult
                            Exit Function
                        Case 0
                            Is_theBoard_in_Gen_Mode = iResult
                            Exit Function
                        Case Else
                            m_CommPort.Close()
                            Is_theBoard_in_Gen_Mode = iResult
                            Exit Function
                    End Select
                End If
            End If


            If sCard_version.IndexOf("LCIC-4CH") >= 0 Then
                iResult = 5
            End If


        Catch ex As Exception
            DoStop()
        End Try
    End Function
    Private Sub DoAdd()
    End Sub

#End Region

    ''' <summary>
    ''' The limits for WIM 1 and WIM 2 are read through the same two text boxes. Each value is
    ''' copied right after its read because the next read overwrites the box, so the boxes end up
    ''' showing the WIM 2 values.
    ''' </summary>
    Public Sub Read_AutoZero_Limits()
        Dim sResponse As String
        Read_LCIC_WIM(A2d_Weight.cR_1WIM_AUTOZERO_WGT_UP_N, txtZeroMax, "0.000", sResponse, "15")
        fAutoZeroMax1 = CSng(txtZeroMax.Text)
        Read_LCIC_WIM(A2d_Weight.cR_1WIM_AUTOZERO_WGT_LO_N, txtZeroMin, "0.000", sResponse, "-10")
        fAutoZeroMin1 = CSng(txtZeroMin.Text)

        Read_LCIC_WIM(A2d_Weight.cR_2WIM_AUTOZERO_WGT_UP_N, txtZeroMax, "0.000", sResponse, "15")
        fAutoZeroMax2 = CSng(txtZeroMax.Text)
        Read_LCIC_WIM(A2d_Weight.cR_2WIM_AUTOZERO_WGT_LO_N, txtZeroMin, "0.000", sResponse, "-10")
        fAutoZeroMin2 = CSng(txtZeroMin.Text)

        Read_LCIC_WIM(A2d_Weight.cR_329AllowChangeAZeroLimits, txt329AllowChangeAZlinits, "0", sResponse, A2d_Weight.cD_329AllowChangeAZeroLimits)
        i329AllowChangeAZeroLimits = CInt(txt329AllowChangeAZlinits.Text)

        Read_LCIC_WIM(A2d_Weight.cR_312AllowChangeAZeroLimits, txt312AllowChangeAZlinits, "0", sResponse, "0")
        i312AllowChangeAZeroLimits = CInt(txt312AllowChangeAZlinits.Text)
    End Sub
    ''' <summary>
    ''' Reads the speed unit, then parameter 304. A nonzero 304 (|value| &gt; 0.001) is kept in
    ''' fBoardResetByInp4_Before and cleared on the board with "W304"+CR+"0"+CR.
    ''' Restore_Internal_parameters writes it back. A non-numeric reply is shown to the user and
    ''' logged.
    ''' </summary>
    Public Sub Read_Internal_parameters()
        Dim sResponse As String
        Read_LCIC_WIM(cR_365_Speed_Unit_N, LBLWork, "0", sResponse, "0")
        If IsNumeric2(LBLWork.Text) Then
            iSpeed_Unit_code = LBLWork.Text
            If iSpeed_Unit_code = 0 Then
                sSpeed_Unit_xxxh = csSpeed_Unit_kmph
            Else
                sSpeed_Unit_xxxh = csSpeed_Unit_mph
            End If
        End If

        Read_LCIC_WIM(cR_304_BoardResetByInp4_N, LBLWork, "0.0", sResponse, "5")
        Dim foo As String
        If IsNumeric2(LBLWork.Text) Then
            fBoardResetByInp4_Before = CSng(LBLWork.Text)
            fBoardResetByInp4 = CSng(LBLWork.Text)

            If Math.Abs(fBoardResetByInp4_Before) > 0.001 Then
                Write_LCIC_WIM("W304" & vbCr & "0" & vbCr, "304", LBLWork, "0", foo)
                If_fParam_is_New_Then_Save_to_Board(TxtBoardResetByInp4, 0, cW_304_BoardResetByInp4_N, ProgressBar_0)
            End If
        Else
            MessageBox.Show("Reading Error in Read_Internal_parameters:", "COMM. Error")
            Add_to_LogFile("Sub: Read_Internal_parameters ")
        End If
    End Sub
    ''' <summary>
    ''' Pairs with Read_Internal_parameters: the saved 304 value goes back into the box and is
    ''' written to the board only if it was nonzero. fOld_param = 0 makes that write happen whenever
    ''' the value differs from 0.
    ''' </summary>
    Public Sub Restore_Internal_parameters()
        TxtBoardResetByInp4.Text = fBoardResetByInp4_Before.ToString
        If Math.Abs(fBoardResetByInp4_Before) > 0.001 Then If_fParam_is_New_Then_Save_to_Board(TxtBoardResetByInp4, 0, cW_304_BoardResetByInp4_N, ProgressBar_0)
    End Sub
    ''' <summary>
    ''' Restores the parameters while the port is still open, then closes it, waits 100 ms and logs.
    ''' End terminates the process on both the normal and the exception path.
    ''' </summary>
    Public Sub End_Application()

        Try
            Restore_Internal_parameters()
            If Not m_CommPort Is Nothing Then m_CommPort.Close()
            Delay(100)
            Print_Log_A2D_Wgt("End_Application:   ")
            End
        Catch ex As Exception
            End
        End Try

    End Sub


    ''' <summary>
    ''' Writes the box value only when it differs from fOld_param. A box in the default colour, or
    ''' Save_all_parameters_Flag, sets the old value to new − 1 so they always differ, and
    ''' Save_all_parameters_Flag2 forces the write. The value is sent with 4 decimals, e.g.
    ''' "W304"+CR+"5.0000"+CR, and a written box turns green. A non-numeric box calls DoStop.
    ''' </summary>
    Public Sub If_fParam_is_New_Then_Save_to_Board(ByVal txtBox As System.Windows.Forms.TextBox, ByVal fOld_param As Single, ByVal W_Command As String, ByVal pbProgressBAR As System.Windows.Forms.ProgressBar)
        Dim Foo As String
        Dim f_New_Param As Single
        Dim fOld_param_New As Single
        Dim Ichr1 As Integer
        Dim Ichr3 As Integer
        If IsNumeric2(txtBox.Text) Then
            f_New_Param = Convert.ToSingle(txtBox.Text)
            fOld_param_New = fOld_param

            If txtBox.BackColor.Equals(cDefaultValueBackColor) Then
                fOld_param_New = f_New_Param - 1
            End If

            If Save_all_parameters_Flag Then
                fOld_param_New = f_New_Param - 1
            End If

            If f_New_Param <> fOld_param_New Or Save_all_parameters_Flag2 Then
                txtBox.BackColor = System.Drawing.Color.Green
                Write_LCIC_WIM4(W_Command & f_New_Param.ToString("0.0000") & vbCr, LBLWork, "0", Foo)
                Ichr3 = W_Command.IndexOf(vbCr)
                If Ichr3 > 1 Then
                    Ichr1 = Convert.ToInt32(W_Command.Substring(1, Ichr3))
                End If
                ' The bar advances only while a further step stays below Maximum, so Value never
                ' exceeds Maximum.
                If pbProgressBAR.Maximum - dPBval > pbProgressBAR.Value Then pbProgressBAR.Value += dPBval
                Delay(iProgressBAR_Save_Delay)
            End If
        Else
            DoStop()
        End If
    End Sub
    ''' <summary>
    ''' Expects "W&lt;n&gt;"+CR+"&lt;value&gt;"+CR. For "W304\r0.0000\r": SRes2 = "304", SRes1 =
    ''' "W304\r", s3 = "0.0000\r". The header is sent first, up to 5 tries while the reply lacks a
    ''' CR, and an echo equal to SRes2 replaces SRes1. Then the value is sent.
    ''' </summary>
    Public Sub Write_LCIC_WIM4(ByVal W_command As String, ByVal txtControl As System.Windows.Forms.Control, ByVal sResponseFormat As String, ByRef sResponse As String)
        Dim j0 As Integer
        Dim j1 As Integer
        Dim j2 As Integer
        Dim s2 As String
        Dim k0 As Integer = 0
        Dim s3 As String
        Dim SRes1 As String, SRes2 As String
        Dim i1 As Integer
        Dim sCommand As String
        Try
            j0 = W_command.IndexOf(vbCr)
            If j0 >= 1 Then
                SRes2 = W_command.Substring(1, j0 - 1) '141
                SRes1 = W_command.Substring(0, j0 + 1) 'W141'CR()
                s3 = W_command.Substring(j0 + 1)
            End If

            i1 = W_command.Length + 1
1002:
            If Get_Response_From_LCIC(SRes1, i1, sResponse) Then

                j1 = sResponse.IndexOf(vbCr)

                If j1 >= 1 Then
                    sResponse = sResponse.Substring(0, j1)
                Else
                    k0 += 1
                    If k0 < 5 Then GoTo 1002
                End If

                If sResponse = SRes2 Then
                    SRes1 = sResponse
                Else
                End If
            End If

            ' Replaces the local decimal symbol with "." so the board receives a dot whatever the
            ' regional settings are.
            If DecSym <> "." Then
                If s3.IndexOf(DecSym) > 0 Then
                    s3 = s3.Replace(DecSym, ".")
                End If
            End If

            If Get_Response_From_LCIC(s3, i1, sResponse) Then
            End If

            sResponse = SRes1 & vbCr & sResponse
            sCommand = sResponse
            j0 = sResponse.Length
            j2 = SRes2.Length
            ' With "304\r" plus the reply "0.0000 OK", "OK" sits at 11 and s2 = Substring(4, 11 −
            ' 3 − 2) = "0.0000", the text between the echoed number and the space before "OK".
            j0 = sCommand.IndexOf("OK")
            If j0 > 2 Then
                s2 = sCommand.Substring(j2 + 1, j0 - j2 - 2)

                If IsNumeric2(s2) Then
                    txtControl.Text = Convert.ToSingle(s2).ToString(sResponseFormat)
                Else
                    txtControl.Text = s2
                End If
            End If

        Catch ex As Exception
            DoStop()
            Exit Sub
        End Try


    End Sub
    ''' <summary>
    ''' Maps 115200 to 0 up to 19200 to 4. Other rates call DoStop and return whatever
    ''' New_Baudrate_Index already held.
    ''' </summary>
    Private Function Get_Baudrate_Index(ByVal iBR_XXXXXX As Integer) As Integer

        Select Case iBR_XXXXXX
            Case 19200
                New_Baudrate_Index = 4
            Case 28800
                New_Baudrate_Index = 3
            Case 38400
                New_Baudrate_Index = 2
            Case 57600
                New_Baudrate_Index = 1
            Case 115200
                New_Baudrate_Index = 0
            Case Else
                DoStop()
        End Select
        Get_Baudrate_Index = New_Baudrate_Index
    End Function

    ''' <summary>
    ''' Opens sA2DFile in append mode under a free file number on every call and closes it
    ''' afterwards, so no handle stays open between calls. iError_counter is shared with
    ''' Print_SerNumber_to_ErrorLogFile, and the line "No errors." is written only when this call
    ''' brings it to exactly 2.
    ''' </summary>
    Public Sub Print_Log_A2D_Wgt(ByVal sA2D_Wgt As String)
        Dim Filetmp() As Integer

        iA2DFile = FreeFile() ' Get unused file number.
        FileOpen(iA2DFile, sA2DFile, OpenMode.Append, OpenAccess.Default)

        iError_counter = iError_counter + 1
        PrintLine(iA2DFile, sA2D_Wgt & " Date: " & Now.ToShortDateString & "  Time: " & Now.ToLongTimeString)
        If iError_counter = 2 Then
            PrintLine(iA2DFile, "No errors.")
        End If

        ReDim Filetmp(0)
        Filetmp(0) = iA2DFile
        FileClose(Filetmp)
    End Sub
    ''' <summary>
    ''' Same append, write and close cycle, but the text is written without the date and time.
    ''' </summary>
    Public Sub Print_SerNumber_to_ErrorLogFile(ByVal sA2D_Wgt As String)
        Dim Filetmp() As Integer

        iA2DFile = FreeFile() ' Get unused file number.
        FileOpen(iA2DFile, sA2DFile, OpenMode.Append, OpenAccess.Default)

        iError_counter = iError_counter + 1
        PrintLine(iA2DFile, sA2D_Wgt)

        ReDim Filetmp(0)
        Filetmp(0) = iA2DFile
        FileClose(Filetmp)
    End Sub
    ''' <summary>
    ''' Sends the first character alone, e.g. "R" of "R304"+CR, waits 13 ms, then sends the rest,
    ''' and waits another 20 ms after DoEvents before returning.
    ''' </summary>
    Public Sub Write_R_W(ByVal CommandString As String)

        Dim s0 As String
        s0 = CommandString.Substring(0, 1) 'R3xx or W3xx
        m_CommPort.WriteCOM(s0)
        Dim s1 As String = CommandString.Substring(1)
        Threading.Thread.Sleep(13)
        m_CommPort.WriteCOM(s1)
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(20)
    End Sub
End Class
