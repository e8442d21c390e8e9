' Runs the form's one-time startup: it sizes a welcome screen and progress bar, checks the decimal
' symbol, picks the port driver type, and loops over port choices until one answers like the
' controller. Is_LCIC_Port opens the chosen port, sends "V", and parses the reply into
' sCard_version, fCard_version and iCard_version_EX. InitActivated then reads the controller's
' parameters before starting the weighing view. Helpers here detect the installed driver, list USB
' device strings into Serial_Number, and validate numeric text boxes. The order matters:
' m_CommPort and Serial_Number must exist before Is_LCIC_Port runs, and the version fields it sets
' are read later in InitActivated.
Option Strict Off
Option Explicit On
Imports System.IO

Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    Private Sub A2d_Weight_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The setup runs once: the port dialog and the summary window give the form back its focus
        ' while it runs.
        RemoveHandler Me.Activated, AddressOf A2d_Weight_Activated
        InitActivated()
    End Sub
    Private Sub InitActivated()

        ' Activated_form_Flag stops a second run of the whole startup sequence once the form is
        ' already set up.
        If Activated_form_Flag Then Exit Sub

        Dim hFILE As Integer
        Dim m_i_Width As Integer

        Me.Text = cAppName
        btnStop.Text = csStop
        Flag_CTRL_S = False
        Flag_CTRL_L = False
        Flag_CTRL_R = False
        Flag_CTRL_GRI = False
        iCTRL_S_counter = 0
        CreateDefaultFolderMonitorData()

        ApplicationFolder = Directory.GetCurrentDirectory()
        Dim UseSerialPortOnly As String = "..\UseSerialPortOnly.txt"

        ' The welcome label is laid over the current-reading group and the progress bar is placed
        ' just below it, so both cover the area that later shows readings.
        LblWelcome.Location = GrCurrentReading.Location
        LblWelcome.Left = 3 * Me.LblWelcome.Left
        LblWelcome.Size = GrCurrentReading.Size
        LblWelcome.Width = Me.Width - 2.5 * LblWelcome.Left
        LblWelcome.Height = LblWelcome.Height - 3 * LblWelcome.Top
        LblWelcome.Text = "Welcome to" & Chr(13) & Chr(10) & "LCIC-4CH-CAR-HUNTER-V1.06"
        LblWelcome.Visible = True
        ProgressBar_0.Top = LblWelcome.Height + LblWelcome.Top
        ProgressBar_0.Visible = True
        ProgressBar_0.Width = LblWelcome.Width
        ProgressBar_0.Left = LblWelcome.Left
        ProgressBar_0.Value = 0

        Me.Top = 0
        ' Me_H_with_I_O keeps the full designed height before the form is shrunk. Only the last of
        ' the three height assignments below takes effect: 0.42 * 1.22 * Gr_In_Out.Top.
        ' me_H_without_I_O is left at 1.12 * Gr_In_Out.Top.
        Me_H_with_I_O = Me.Height

        Dim fCoeffH As Single = 0.42

        me_H_without_I_O = 1.06 * Gr_In_Out.Top
        Me.Height = fCoeffH * me_H_without_I_O
        me_H_without_I_O = 1.12 * Gr_In_Out.Top
        Me.Height = fCoeffH * me_H_without_I_O
        Me.Height = fCoeffH * 1.22 * Gr_In_Out.Top
        Me.Refresh()
        DecSym = Get_DecSymbol()
        ' Every later numeric parse assumes '.' as the decimal separator, so any other system
        ' symbol ends the application after the warning.
        If DecSym <> "." Then
            MessageBox.Show("The decimal symbol in your System (Regional and Language Options/Customize) is not '.'" & Chr(10) & Chr(13) & _
            "This version supports only '.' decimal symbol." & Chr(10) & Chr(13) & _
            "You may change the 'Decimal symbol' to '.' and the 'Digit grouping symbol' to ',' " & Chr(10) & Chr(13) & _
            "and then try to run this utility again." & Chr(10) & Chr(13) & _
            "(If there is no '.' or ',' in the pop-up list, type it using your keyboard.)" & Chr(10) & Chr(13) & _
            "Please make sure that this change won't harm any of your other applications.", "Attention!!!", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)

            End_Application()
        End If


        Init_Calib_Name_R_Command()

        Dim OSVersion As String = GlobalConsts.GetOSVersion
        ' Only on WinXP are the driver files inspected. Every other OS is treated as a plain COM
        ' port.
        If OSVersion = "WinXP" Then
            Driver_TYPE = GetLCIC_Driver_Type()
        Else
            Driver_TYPE = "COM"
        End If

        Select Case Driver_TYPE
            Case "USB"
                GetUSB_Serial_Numbers()
            Case "COM"
            Case Else
                ' The marker file sits one folder above the current directory. Once the user
                ' answers Yes it is written, so later starts skip this question and go straight to
                ' COM.
                If Not File.Exists(UseSerialPortOnly) Then
                    Dim Ret_Code As DialogResult
                    Ret_Code = MessageBox.Show("LCIC driver is not installed." & Chr(13) & Chr(10) & _
                    "In this case you can't use a USB port to communicate LCIC-4CH with PC." & Chr(13) & Chr(10) & _
                    "Options:" & Chr(13) & Chr(10) & _
                    "        Visit our site: http://www.controller-maker.example to read manual how to install LCIC driver." & Chr(13) & Chr(10) & _
                    "        Click 'Yes' if you want to use Serial Communicatons Port only." & Chr(13) & Chr(10) & _
                    "        Click 'No' to terminate the application.", "Attention!!!", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                    If Ret_Code = Windows.Forms.DialogResult.No Then
                        m_CommPort.Close()
                        End_Application()
                    Else
                        Driver_TYPE = "COM"
                        Dim hFileSerial As Integer
                        hFileSerial = FreeFile()
                        FileOpen(hFileSerial, UseSerialPortOnly, OpenMode.Output)
                        PrintLine(hFileSerial, "UseSerialPortOnly")
                        FileClose(hFileSerial)
                    End If
                Else
                    Driver_TYPE = "COM"
                End If
        End Select

        ' m_CommPort must be created and given its type before the port loop, because Is_LCIC_Port
        ' opens it according to sPortType.
        m_CommPort = New COMport_DirectUSB
        m_CommPort.sPortType = Driver_TYPE

        ' 999 means no RS485 address has been chosen yet. In that case each port number read here
        ' is saved as the last used port.
        iFirstRS485Address = 999
        Dim bIs_LCIC_Port As Boolean
        Dim ii As Integer = 11
        Do
            ii = F_SEL_PRT.Get_Port_NumberFromFile()
            ProgressBar_0.Value = 0.02 * ProgressBar_0.Maximum
            ' A value outside 1..255 means the user left the port selection, and the loop ends
            ' without a confirmed port.
            If ii >= 1 And ii <= 255 Then
                ProgressBar0.Value = 0.04 * ProgressBar0.Maximum
                If iFirstRS485Address = 999 Then
                    m_LCICPort = ii
                    F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                Else
                    If F_SEL_RS485Address Is Nothing Then
                    Else
                        F_SEL_RS485Address.Hide()
                    End If
                End If
                bIs_LCIC_Port = Is_LCIC_Port(ii)
                If bIs_LCIC_Port = True Then
                    MasterForm_Flag = True
                    m_LCICPort = ii
                    Exit Do
                Else
                    MessageBox.Show("This port is not connected to LCIC-4CH." & Chr(13) _
                    & "Select, please, another port ", "Error", MessageBoxButtons.OK)
                    ' A rejected port is marked in COMM_PortsNotLCIC_WIM and the list is shown
                    ' again with Start disabled, so the next pass reads a new choice from the
                    ' selection form.
                    F_SEL_PRT.COMM_PortsNotLCIC_WIM(ii) = 1
                    F_SEL_PRT.ShowPorts(0)
                    F_SEL_PRT.btnUserAction.Text = "Click when disconnected"
                    F_SEL_PRT.btnStart.Enabled = False
                    F_SEL_PRT.ManualSelectedPort_flag = False
                End If
            Else             's.exit the port selection and end app
                Exit Do
            End If
        Loop
        Me.BringToFront()
        F_SEL_PRT.WindowState = FormWindowState.Minimized
        iBaudRateCur = iBaudRateCur
        LbLShortPortName.Text = sShortPortName
        toolTip1.SetToolTip(LbLShortPortName, "BaudRate = " & iBaudRateCur)

        Dim iLenTLC As Integer
        Dim str_FullLoadCellCap As String
        ' The controller is asked for the total load-cell capacity of the current channel, and
        ' failure ends the application. A reply that starts with "3" has its first two characters
        ' removed.
        If Get_Response_From_LCIC(sR3_TotalLoadCellCap_CH(giCurChan), 25, str_FullLoadCellCap) Then
            iLenTLC = str_FullLoadCellCap.Length
            If str_FullLoadCellCap.Substring(0, 1) = "3" Then
                str_FullLoadCellCap = str_FullLoadCellCap.Substring(2)
            Else

            End If
        Else
            End_Application()
        End If
        hFILE = FreeFile()
        ' Opening for Output truncates the log file, so each run starts a fresh log whose first
        ' line is its own file name.
        FileOpen(hFILE, sFileNameLog, OpenMode.Output)
        PrintLine(hFILE, sFileNameLog)
        FileClose(hFILE)

        ShowProgressBar()
        InitOutputButtons()
        ' The parameter reads need the open, verified port and run in this order. ShowProgressBar
        ' calls between them advance the bar, and it is finally forced to full.
        Read_Internal_parameters()

        ShowProgressBar()
        Read_Unit_and_Resolution_for_2Channels()

        Read_Calib_Parameters_Monitor()

        Read_AutoZero_Limits()
        ShowProgressBar()
        ShowProgressBar()
        ShowProgressBar()

        ShowProgressBar()

        ShowProgressBar()
        ShowProgressBar()
        F_SEL_PRT.Close()
        ShowProgressBar()
        ProgressBar_0.Value = ProgressBar_0.Maximum

        Try
            m_i_Width = 2 * Me.GrCurrentReading.Left + Me.GrCurrentReading.Width + 100
            Width = m_i_Width
            Me.Visible = True
        Catch exc As Exception

        End Try

        A2D_WGT_Flag = True
        Me.BringToFront()

        ' iCard_version_EX was set by Is_LCIC_Port during the port loop, so this call depends on
        ' the loop having found the controller.
        Flag_Version_APPL = Get_Flag_Version_APPL(iCard_version_EX)
        Set_AutoFontSize(LbLWeight2)
        Set_AutoFontSize(LbLReadingCounter)
        Set_AutoFontSize(LBLCurA2D)
        Set_AutoFontSize(btnSuspendResume)

        ' do_A2D_WGT_with_Options is the last step, after the flags, sizes and fonts are set.
        do_A2D_WGT_with_Options()

    End Sub
    Private Sub Do_Truck_StatusStartZero1()
        ' Sets the truck status to the first start-zero state.
        iFlag_Truck_Status = ciTruckStatusStartZero1
    End Sub
    Public Function GetAutoDateTimeName(ByVal TodayDate As Date) As String
        ' The name is built from the current clock as day_month_year_hour_minute_second. Month3
        ' supplies the month text, and the time parts are padded with Format "00", so hour 9
        ' becomes "09".
        Dim sDateLong As String = Date.Now.ToLongDateString
        Dim sFileName As String
        sDateLong = DateAndTime.Day(Date.Now) & "_" _
                     & Month3(Date.Now.Month) & "_" _
                     & Date.Now.Year
        sFileName = Format(Date.Now.Hour, "00") & "_" _
                       & Format(Date.Now.Minute, "00") & "_" _
                       & Format(Date.Now.Second, "00")
        sFileName = sFileName.Replace(":", "_")
        GetAutoDateTimeName = sDateLong & "_" & sFileName
    End Function
    '***********************************************************************
    Private Function Not_number_test(ByVal sender As Object) As Boolean
        Dim sBufTextVal As String
        Dim val As String
        ' sender is late-bound (Option Strict Off), so any control with Text, BackColor, ForeColor
        ' and Font properties works here.
        sBufTextVal = sender.text
        sBufTextVal = sBufTextVal.Trim
        If IsNumeric2(sBufTextVal) Then
            val = sBufTextVal
            ' The last character must also be a digit, so text that IsNumeric2 accepts but ends in
            ' a sign or a point is still rejected. Valid text resets the colours, font and error
            ' label.
            If Char.IsNumber(val, val.Length - 1) Then
                sender.BackColor = System.Drawing.Color.White
                sender.forecolor = System.Drawing.Color.Black
                sender.font = Get__Font(DirectCast(sender, Control), 1)

                LbLErrorMessage.Text = ""
                Not_number_test = True
            Else
                sender.BackColor = System.Drawing.Color.Yellow
                LbLErrorMessage.Text = "Invalid Data"
                Not_number_test = False
            End If
        Else
            sender.BackColor = System.Drawing.Color.Yellow
            ' Empty text turns yellow and returns False but leaves the error label unchanged.
            If sBufTextVal = "" Then
                Not_number_test = False
            Else
                LbLErrorMessage.Text = "Invalid Data"
                Not_number_test = False
            End If
        End If

    End Function

    '***********************************************************************
    Private Sub GetUSB_Serial_Numbers()
        Dim StrCOM_Port_NAME As String
        Dim TypeDevice As Integer
        Dim ErrCode As Integer
        Dim Delay As Integer
        Dim tt As Integer
        Dim DeviceDescription As String
        Dim Vendor_ID As Integer
        Dim Product_ID As Integer
        Dim j As Integer
        ' The description string is filled with 256 underscores so it is a buffer the native
        ' device-info call can write into. StrCOM_Port_NAME gets the same buffer.
        For j = 1 To 256
            DeviceDescription = DeviceDescription & "_"
        Next j
        StrCOM_Port_NAME = DeviceDescription
        ' NumDevs is filled by the list call and bounds the loop below.
        ErrCode = COMport_DirectUSB.FT_CreateDeviceInfoList(NumDevs)
        Dim serialNumber As String
        Dim i As Integer
        For i = 0 To NumDevs - 1
            ErrCode = COMport_DirectUSB.FT_GetDeviceInfoDetail(i, TypeDevice, tt, Vendor_ID, Product_ID, DeviceDescription, StrCOM_Port_NAME, Delay)
            serialNumber = DeviceDescription
            ' Serial_Number is zero-based here, while Is_LCIC_Port reads it with port - 1, so port
            ' number n maps to device n - 1.
            Serial_Number(i) = serialNumber
        Next i
    End Sub

    Private Function GetLCIC_Driver_Type() As String
        Dim sWinDirectory As String
        Dim iSize As Integer
        Dim HLen As Integer
        Try
            Dim i As Integer = 1
            Do
                ' The loop appends 255 "0" characters as the buffer for GetWindowsDirectory. The
                ' result is cut at the first Chr(0), which ends the path the API wrote.
                sWinDirectory = sWinDirectory & "0"
                i = i + 1
            Loop While i < 256

            iSize = sWinDirectory.Length
            GlobalConsts.GetWindowsDirectory(sWinDirectory, iSize)
            i = sWinDirectory.IndexOf(Chr(0))
            sWinDirectory = sWinDirectory.Substring(0, i)
            HLen = sWinDirectory.Length
            Dim AnotherFPath As String = sWinDirectory & "\System32\Drivers\FTSER2K.SYS"
            Dim WHD_File_Path As String = sWinDirectory & "\System32\Drivers\FTD2XX.SYS"

            ' "COM" when FTSER2K.SYS exists, else "USB" when FTD2XX.SYS does. "NONE" makes the
            ' caller ask whether to use the serial port only.
            If System.IO.File.Exists(AnotherFPath) Then
                Detected_Driver = " (detected: VCP (Virtual COM Port) Driver)"
                Me.Text = Me.Text & Detected_Driver
                Return "COM"
            ElseIf System.IO.File.Exists(WHD_File_Path) Then
                Return "USB"
            Else
                Return "NONE"
            End If

        Catch exc As Exception
            ' On an exception the function returns Nothing, which matches neither "USB" nor "COM"
            ' in the caller's Select Case, so the serial-only question is asked.
            sCurrentStopMessage = "Stop 1"
            MessageBox.Show(sCurrentStopMessage, "Critical error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Function
    Public Function Is_LCIC_Port(ByVal port As Integer) As Boolean
        Dim kV As Integer, str0, i_Port As String
        Dim iTest As Integer
        Dim i_Card_version As String
        Dim sSuffix As String
        Dim nByteCount As Integer
        Dim iPorts As Integer       'output value
        Dim iPrefixPos As Short
        Dim iPostfixPos As Short
        Dim Err_Safe_counter As Integer = 0
        Dim Open_Close_Err_counter As Integer = 0
        Dim Select_Port_counter As Integer = 0
        Open_Close_Err_counter = 0

RepeatOpen:
        ' RepeatOpen closes and reopens the port and resets Err_Safe_counter, so each reopen gets
        ' a fresh set of read retries.
        m_LCICPort = port
        Err_Safe_counter = 0
        Try
            m_CommPort.Close()
            If m_CommPort.sPortType = "COM" Then
                m_CommPort.Open(port, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                Add_to_LogFile("1 port " & port & " is opened.")
            Else
                ' USB ports also need the device string collected by GetUSB_Serial_Numbers before
                ' opening.
                m_CommPort.SerialNumber = Serial_Number(port - 1)
                m_CommPort.Open(port, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                Add_to_LogFile("2 port " & port & " is opened.")
            End If

CheckErrSsfe:
            Try
                m_CommPort.ClearInputBuffer()
                'Checked RS485 address for sc9 503 and other new cards

                If sShortPortName.StartsWith("SCI port COM") Then      'RS232 or RS485 without address
                    GoTo Read_A_Port_New
                Else
                    If sShortPortName.IndexOf("USB") >= 0 Then
                        If sShortPortName.IndexOf("USB2SCI") < 0 Then
                            iFirstRS485Address = 0
                            Add_to_LogFile("Is_LCIC_Port_USB case")
                            GoTo Read_A_Port_New
                        End If
                        If F_SEL_RS485Address Is Nothing Then
                            iPorts = F_SEL_PRT.Scan_RS_485_Address()
                        End If
                        Add_to_LogFile("Is_LCIC_Port_RS485")
                    Else
                        Add_to_LogFile("2Is_LCIC_Port_RS485")
                        If SerialPortAddr0_FLag AndAlso iFirstRS485Address = 0 Then
                            'Set current port RS485 address = 0
                            GoTo Read_A_Port_New
                        End If
                    End If
                    'Activate the RS485 addressed card
                    Dim irez As Integer
                    irez = ActivateNewAddress_New(iFirstRS485Address)
                    zast.ProgressBar1.Value = 0.04 * zast.ProgressBar1.Maximum
                    ' Higher addresses wait longer. Address 5 gives Delay(100) then Delay(200);
                    ' the range excludes i_RS485_address_Min itself.
                    If iFirstRS485Address > i_RS485_address_Min And iFirstRS485Address <= i_RS485_address_Max Then
                        Delay(20 * iFirstRS485Address)
                        Delay(200)
                    End If
                    zast.ProgressBar1.Value = 0.06 * zast.ProgressBar1.Maximum

                    ' A failed activation retries from CheckErrSsfe. Select_Port_counter is
                    ' checked after incrementing, so the fifth failure shows the message, shows
                    ' the address form again and returns False.
                    If irez < 0 Then
                        Select_Port_counter = Select_Port_counter + 1
                        If Select_Port_counter > 4 Then
                            sFirstRS485Address = iFirstRS485Address
                            MessageBox.Show("No response from address " & sFirstRS485Address _
                                   & Chr(10) & Chr(13) & "Please select another address.", _
                                   "Attention!!!", MessageBoxButtons.OK)
                            F_SEL_RS485Address.Visible = True
                            iPrev_RS485Address = iPrev_RS485Address
                            Return False
                        Else
                            GoTo CheckErrSsfe
                        End If

                    Else                'Update card RS485 address OK
                        CurrRS485Address = iFirstRS485Address
                        Update_RS485Address(iFirstRS485Address)
                        If F_SEL_RS485Address Is Nothing Then

                        Else
                            F_SEL_RS485Address.Hide()
                        End If

                        iTest = 0
                        GoTo ReadAPort

                    End If
                End If
Read_A_Port_New:

                GoTo ReadAPort   'RS232 case

ReadAPort:
                Add_to_LogFile("Is_LCIC_Port USB_case:")
                ' "V" asks the controller for its version text. Addressed cards get an extra 2 *
                ' address delay before the read, and DoEvents keeps the UI responsive while
                ' waiting.
                m_CommPort.WriteCOM("V")
                Delay(10)
                If iFirstRS485Address > i_RS485_address_Min And iFirstRS485Address <= i_RS485_address_Max Then
                    Delay(2 * iFirstRS485Address)
                End If
                System.Windows.Forms.Application.DoEvents()
                Err_Safe_counter = Err_Safe_counter + 1
                Add_to_LogFile("Is_LCIC_Port send V")

                nByteCount = m_CommPort.ReadCOM(20)

                ' A full 20-byte read may mean the card is streaming in fast mode. When
                ' Exit_from_Fast_mode succeeds, "V" is resent, up to three more times (iTest
                ' 1..3).
                If nByteCount = 20 Then

                    If Exit_from_Fast_mode() Then
                        iTest = iTest + 1
                        If iTest <= 3 Then GoTo ReadAPort
                    End If
                End If
                Add_to_LogFile("Is_LCIC_Port ReadCoM ")
                sCard_version = m_CommPort.InputStreamString

                ' A "-mode" at index 3 or later keeps the reply up to and including "-mode" (kV +
                ' 5 characters). Otherwise the reply is cut to start at gcCommon_Card_version when
                ' that is found.
                kV = sCard_version.IndexOf("-mode")
                If kV >= 3 Then
                    sCard_version = sCard_version.Substring(0, kV + 5)
                Else
                    kV = sCard_version.IndexOf(gcCommon_Card_version)
                    If kV >= 0 Then
                        sCard_version = sCard_version.Substring(kV)
                    Else
                        Print_Log_A2D_Wgt("Is_LCIC_Port(): If kV >= 0 Then (else)")
                    End If
                End If

                Add_to_LogFile("Is_LCIC_Port sCard_version " & sCard_version)
                iPrefixPos = 9
                i_Card_version = sCard_version.Substring(0, 1)

                If i_Card_version = "V" Then GoTo Read_Name

                ' Results 0 and 9 from Test_1st_Char (and a leading "V") accept the port, and
                ' results -10 and 1 fall through to the retry below. Any other result closes the
                ' port and rejects it.
                Select Case Test_1st_Char(i_Card_version)
                    Case -10

                    Case 0    'This is V1.01 or V 1.00 version.
                        Return True
                        ':V2.00-mode-#01992-;09.
                    Case 9
                        iPrefixPos = 9
                        GoTo Read_Name
                        ':2.10-mode-#01992-;09.
                    Case 1
                    Case Else
                        m_CommPort.Close()
                        Return False
                        'NOT LCIC
                End Select

                Add_to_LogFile("Select Case ReturnValue 1, -10")
                ' Err_Safe_counter also grows once per "V" sent, so this limit of 5 counts both
                ' sends and retries.
                If Err_Safe_counter >= 5 Then
                    m_CommPort.Close()
                    Return False
                End If
                Err_Safe_counter = Err_Safe_counter + 1
                GoTo CheckErrSsfe

Read_Name:

                ' The title is built only once per run. If Me.Text holds the "(detected:" driver
                ' note, the note is cut out, the version text is inserted, and the note is added
                ' back at the end through sSuffix.
                If Caption_defined_Flag = True Then GoTo Cont
                str0 = Me.Text
                iPostfixPos = CShort(str0.IndexOf("(detected:"))
                If str0.Length > iPostfixPos Then
                    If iPostfixPos > 0 Then
                        sSuffix = " " & str0.Substring(iPostfixPos)
                        Me.Text = str0.Substring(0, iPostfixPos) & "V1.06, Controller-Version " & sCard_version

                    Else
                        Me.Text = str0 & " V1.06, Controller-Version " & sCard_version
                    End If

                Else
                    Me.Text = str0 & " V1.06, Controller-Version " & sCard_version
                End If
                Me.Text = Me.Text & sSuffix
                Caption_defined_Flag = True

                ':V2.60-mode-#00790

Cont:
                ' Five characters after iPrefixPos form the numeric version. "2.600" gives
                ' fCard_version 2.6 and iCard_version_EX 2600; non-numeric text falls back to 0.19
                ' and 190.
                i_Port = sCard_version.Substring(iPrefixPos + 1, 5)

                If IsNumeric2(i_Port) Then
                    fCard_version = CSng(i_Port)
                    iCard_version_EX = 1000 * CDbl(i_Port)
                Else
                    fCard_version = 0.19
                    iCard_version_EX = 190
                End If

                m_CommPort.ClearInputBuffer()
                Return True

            Catch ex As Exception
                ' Only the timeout message is retried: up to 5 read retries from CheckErrSsfe,
                ' then up to two full reopens through RepeatOpen before the reset message. Any
                ' other read error closes the port and rejects it.
                If ex.Message = "Read Error: Timeout error" Then
                    If Err_Safe_counter < 5 Then
                        Err_Safe_counter = Err_Safe_counter + 1
                        GoTo CheckErrSsfe
                    End If
                    Open_Close_Err_counter = Open_Close_Err_counter + 1
                    If Open_Close_Err_counter < 3 Then
                        Add_to_LogFile("OpenCounter = " & Open_Close_Err_counter)

                        GoTo RepeatOpen
                    End If
                    MsgBox("Could not open " & port & " port." _
                           & " Try to reset the controller.", 0, Me.Text)
                    Return False
                Else
                    m_CommPort.Close()
                    Return False
                End If
            End Try

        Catch exc As Exception
            ' The outer handler covers failures to open the port. The port's checkbox is cleared
            ' only when the list has an item at index port - 1. Answering Yes just returns False,
            ' so the caller's loop offers another port.
            If Me.clstPorts.Items.Count > (port - 1) Then clstPorts.SetItemChecked(port - 1, False)
            If RS485address_Flag Then
                MsgBox("Could not open " & port & " port with address " & CurrRS485Address.ToString, 0, Me.Text)
            Else
                Dim Ret_Code As DialogResult
                Ret_Code = MessageBox.Show("Could not open " & port & " port." _
                       & Chr(10) & Chr(13) & "Possible problem: the controller is in use by another application." & Chr(10) & Chr(13) & "Click 'Yes' to retry or 'No' to teminate program.", _
                       "Attention!!!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                If Ret_Code = Windows.Forms.DialogResult.No Then

                    Do_End_Application()
                Else

                End If
            End If

            Return False
        End Try
    End Function

    Private Sub SendHighSpeedCommand()
        Try
            m_CommPort.Close()
            ' The port is reopened at the current baud rate and High_Speed_Mode_Flag is cleared.
            ' Any failure is reported only through the message box.
            m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            High_Speed_Mode_Flag = False
        Catch ex As Exception
            MessageBox.Show("Unable to communicate with LCIC")
        Finally

        End Try
    End Sub
    Private Sub txtDiderLimit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Text changes made before activation, such as while the form is being filled, are
        ' ignored.
        If Not Activated_form_Flag Then Exit Sub
        Dim WeightVal As Single

        Try
            txt_Diff_Invalid_flag = Not Not_number_test(sender)
            If txt_Diff_Invalid_flag = False Then
                ' Assigning the text to a Single can throw for input the numeric test let through.
                ' The Catch then marks the field invalid with the same message.
                WeightVal = sender.text
                ' A valid number above cMaxLoadApplied is still invalid, and the error text names
                ' the limit.
                If WeightVal > cMaxLoadApplied Then
                    txt_Diff_Invalid_flag = True
                    sender.backcolor = System.Drawing.Color.Yellow
                    LbLErrorMessage.Text = "Value must be less than " & cMaxLoadApplied
                End If
            Else
                LbLErrorMessage.Text = "Invalid Data"
            End If
            txt_Diff_ErrMsg = LbLErrorMessage.Text

            ' The invalid flag and error text are stored in txt_Diff_Invalid_flag and
            ' txt_Diff_ErrMsg, and Blok_AllTxtBoxes is called with the flag on every path,
            ' including the exception path.
            Blok_AllTxtBoxes(sender, txt_Diff_Invalid_flag)

        Catch ex As Exception
            txt_Diff_Invalid_flag = True
            LbLErrorMessage.Text = "Invalid Data"
            txt_Diff_ErrMsg = LbLErrorMessage.Text
            Blok_AllTxtBoxes(sender, txt_Diff_Invalid_flag)
        End Try

    End Sub

End Class
