' Finds the serial port a controller is attached to and hands its number back to the caller. Ports
' come from the device enumerator as display names; Is_USB2COM sorts each one into the USB or SCI
' tables, and ShowPorts and Send_Port_Numbers_to_Array fill Port_LIST and per-mode arrays from
' them. A port is found in one of three ways: the port saved in LastPortConfig.txt, the USB port
' that appears between a "disconnected" and a "connected" enumeration, or a manual pick from the
' list. Get_Port_NumberFromFile2 tries the saved port first, runs the RS485 address scan, then
' polls the UI with DoEvents until a pick arrives. ShowPorts(Disconnect_mode) must run before
' ShowPorts(Connect_mode) for the USB difference to mean anything.
Option Strict Off
Option Explicit On

Public Class frmInitLCICPort

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Clears Port_LIST and makes one class enumeration call with a fixed flag value; this method
    ''' adds nothing to the list and takes no action on the returned code.
    ''' </summary>
    Public Sub GetPorts2()
        Dim sDevClass, sDevName As System.Text.StringBuilder
        Dim bIsPresent As Boolean = False
        Dim iFlags As UInt32 = CUInt(0)
        Port_LIST.Items.Clear()
        sDevClass = New System.Text.StringBuilder("")
        sDevName = New System.Text.StringBuilder("")
        iFlags = CUInt(23)
        Dim iErrNum As Integer = DevClasses.ClassInfo.EnumerateClasses(iFlags, sDevClass, sDevName, bIsPresent)
        If iErrNum = 37 Then
        End If
    End Sub

    ''' <summary>
    ''' Both are read once in Form1_Load; scrH is the upper limit that Do_Auto_MeHeight applies to
    ''' the form height.
    ''' </summary>
    Private scrW, scrH As Integer 'the width and height of the display area with no taskbar
    ''' <summary>
    ''' Height of the part of the form below Port_LIST, measured once on load so Do_Auto_MeHeight
    ''' can resize the form around a list of any length.
    ''' </summary>
    Private me_DownPartHeight As Integer

    ''' <summary>
    ''' The order matters. InitSelect_port and Read_Fast_start_param both change check boxes, and
    ''' their CheckedChanged handlers exit early while Flag_Load_Form_Done is still False. Only
    ''' after the flag is set does ManualPortSelection apply the manual-selection layout.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 100
        toolTip1.ReshowDelay = 50

        Me.Top = 0
        InitSelect_port()
        ' In connect mode ShowPorts ends the whole application when no acceptable port is found,
        ' so the form never opens with an empty list.
        ShowPorts(Connect_mode)
        Read_Fast_start_param()
        ' Set only here so that the CheckedChanged events raised by the two calls above do not run
        ' their handlers halfway through loading.
        Flag_Load_Form_Done = True
        ManualPortSelection(Selector_User_detects_manually)

        ChkFast_Start_Selected_Port.Text = "Immediate Port Activation"
        If ChkFast_Start_Selected_Port.Checked = True Then
            toolTip1.SetToolTip(ChkFast_Start_Selected_Port, cTTFast_start_param)
        Else
            toolTip1.SetToolTip(ChkFast_Start_Selected_Port, "")
        End If
        ' Measured before Do_Auto_MeHeight changes Me.Height. At this point Height still reflects
        ' the designer layout, so the difference is the fixed bottom area.
        me_DownPartHeight = Me.Height - Port_LIST.Top - Port_LIST.Height
        scrW = Screen.PrimaryScreen.WorkingArea.Width
        scrH = Screen.PrimaryScreen.WorkingArea.Height
        Do_Auto_MeHeight()
    End Sub

    ''' <summary>
    ''' Guard read by ManualPortSelection and ChkFast_Start_Selected_Port_CheckedChanged. Both
    ''' ignore events until loading has finished.
    ''' </summary>
    Private Flag_Load_Form_Done As Boolean = False
    ''' <summary>
    ''' Set by btnStart___Click. While it is True, ShowPorts returns at once, so the list is not
    ''' rebuilt under a committed pick. Get_Port_NumberFromFile2 clears it when it has to ask again.
    ''' </summary>
    Private Flag_Port_already_selected As Boolean = False
    Private Const cCOMM_Connect_Timeout As Integer = 10000

    Private Const cTT_Auto_PortSelection As String = "Uncheck to Use Auto Port Selection (for USB ports only)."
    Private Const cTT_Manual_PortSelection As String = "Check to Use Manual Port Selection."
    Private Const cTTFast_start_param As String = "(No 'Start' will be required)"
    Private Const csSelect_Port_byClicking As String = "Select a port by clicking it in the box above."
    Private Const csFast_start_param As String = "Fast_start_param.txt"
    Private Const csSelect_Port_and_Click_Start As String = "Select Port in the List Box and Click 'Start' button"
    Private Const cYour_LCIC_WIM_board_was_detected_in_port As String = "LCIC-4CH controller(s) detected in port #"
    Private Const cPlease_connect_card As String = "Please re-connect the  USB cable."
    Private Const cCardWasNotDetected As String = "Controller was not detected"
    Private Const cPC_PortUSB As String = "USB"
    Private Const cPC_PortSCI As String = "SCI"
    Private Const cMax_PortNumber As Integer = 255
    Private Const cCardWasDetected_in_port As String = "Controller was detected in port #"
    Private Const cButThePortDoesNotResponse_AsLCIC_WIM As String = "The port does not respond as LCIC-4CH"

    ''' <summary>
    ''' Mode values passed to ShowPorts and Send_Port_Numbers_to_Array. They select which USB array
    ''' and which total count the current enumeration is written to.
    ''' </summary>
    Private Const Disconnect_mode As Integer = 0
    Private Const Connect_mode As Integer = 1

    Private toolTip1 As System.Windows.Forms.ToolTip = New System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Tick counter for the blinking message. Timer1_Tick resets it to 0 after it passes 10000.
    ''' </summary>
    Private LbLMsg_counter As Long
    ''' <summary>
    ''' Blinks the message and the action button. Every tenth tick switches to green and regular
    ''' style. Every fifth tick that is not a tenth switches to red and italic. Ticks 5, 15 and 25
    ''' show red, ticks 10 and 20 show green, and all other ticks leave the look unchanged.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        LbLMsg_counter = LbLMsg_counter + 1
        If LbLMsg_counter > 10000 Then LbLMsg_counter = 0
        If (LbLMsg_counter Mod 10) = 0 Then
            LbLMsg.ForeColor = Drawing.Color.Green
            btnUserAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, _
            System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
            btnUserAction.ForeColor = Drawing.Color.Green
        ElseIf (LbLMsg_counter Mod 5) = 0 Then
            LbLMsg.ForeColor = Drawing.Color.Red
            btnUserAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, _
            System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
            btnUserAction.ForeColor = Drawing.Color.OrangeRed
        End If
    End Sub

    ''' <summary>
    ''' Message saved when the form switches to manual selection and put back by ManualPortSelection
    ''' when the check box is cleared again.
    ''' </summary>
    Private LbLMsg_OLD_Text As String

    ''' <summary>
    ''' Puts the form in the first step of cable detection. Then it checks manual selection. That
    ''' check does nothing during load, and the later ManualPortSelection call in Form1_Load makes
    ''' the list visible and hides the overlay label.
    ''' </summary>
    Private Sub InitSelect_port()

        LbLMsg.Text = "Disconnect the USB cable."
        ' UserAction compares against this exact button text to tell the disconnect step from the
        ' connect step, so both literals must stay in step.
        btnUserAction.Text = "Click when disconnected"
        LbLMsg_OLD_Text = LbLMsg.Text
        LbLRelama.Visible = True
        LbLRelama.Text = "Auto Port Selection" & vbLf & vbCr & vbLf & vbCr & vbLf & vbCr & "(Available only for USB connection.)"
        Port_LIST.Visible = Not LbLRelama.Visible

        chkManualPortSelection.CheckState = CheckState.Checked
    End Sub

    ''' <summary>
    ''' Number of list entries recorded by the last disconnected and the last connected enumeration.
    ''' If the two counts are equal, UserAction and Get_USB_LCIC_WIM_PortNumber treat it as no new
    ''' port having appeared.
    ''' </summary>
    Private ALL_Ports_In_Disconneted_Mode, ALL_Ports_In_Conneted_Mode As Integer
    ''' <summary>
    ''' Number of SCI ports found by the most recent Send_Port_Numbers_to_Array call, whichever mode
    ''' it ran in.
    ''' </summary>
    Private Comm_Ports_Number As Integer

    ''' <summary>
    ''' Splits the current Port_LIST into port numbers. USB ports go to the array of the given mode,
    ''' and all others go to COMM_Ports, which both modes share. The split relies on
    ''' PC_PortUSB_or_SCI, which Is_USB2COM filled while ShowPorts built the list. The USB arrays
    ''' are not cleared, so only the first iUSB entries belong to this call.
    ''' </summary>
    Private Sub Send_Port_Numbers_to_Array(ByVal Dis_Con_nect_Mode As Integer)
        Dim iPortNumber As Integer
        Dim iPort_Indx As Integer
        Dim iUSB As Integer = 0
        Dim iComm As Integer = 0
        If Dis_Con_nect_Mode = Connect_mode Then
            ALL_Ports_In_Conneted_Mode = Port_LIST.Items.Count
        Else
            ALL_Ports_In_Disconneted_Mode = Port_LIST.Items.Count
        End If
        Dim sPName As String

        For iPort_Indx = 0 To Port_LIST.Items.Count - 1
            ' With Option Strict Off, the list item object is converted to String implicitly.
            sPName = Port_LIST.Items(iPort_Indx)
            iPortNumber = GetPortNumber_From_Name(sPName)

            ' Names whose number could not be parsed give -1 and are skipped, as are numbers above
            ' the table size.
            If iPortNumber >= 1 And iPortNumber <= cMax_PortNumber Then
                If PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB Then

                    If Dis_Con_nect_Mode = Connect_mode Then
                        USB_PortsIn_Connected_Mode(iUSB) = iPortNumber
                    Else
                        USB_PortsIn_Disconnected_Mode(iUSB) = iPortNumber
                    End If
                    iUSB = iUSB + 1
                Else
                    COMM_Ports(iComm) = iPortNumber
                    iComm = iComm + 1
                End If
            End If
        Next

        ' Overwritten on every call. Get_USB_LCIC_WIM_PortNumber subtracts it from both mode
        ' totals, so it assumes the SCI count is the same whether the cable is plugged in or not.
        Comm_Ports_Number = iComm
    End Sub

    Private Port_LIST_Click1 As Integer = 0
    Private Port_LIST_Click2 As Integer = 0

    Private sLast_PortsConfig(255) As String
    Private sLast_LCI_WIM_PortsConfig(255) As String

    Private USB_PortsIn_Disconnected_Mode(cMax_PortNumber) As Integer
    Private USB_PortsIn_Connected_Mode(cMax_PortNumber) As Integer
    Private COMM_Ports(cMax_PortNumber) As Integer
    ''' <summary>
    ''' Indexed by port number. ShowPorts and Show_A_Ports list a port only while its entry here is
    ''' 0.
    ''' </summary>
    Public COMM_PortsNotLCIC_WIM(cMax_PortNumber) As Integer
    ''' <summary>
    ''' Indexed by port number and filled by Is_USB2COM with "USB" or "SCI". The two USB arrays and
    ''' COM list above are indexed by position instead.
    ''' </summary>
    Private PC_PortUSB_or_SCI(cMax_PortNumber) As String
    Public PC_PortName(cMax_PortNumber) As String

    ''' <summary>
    ''' Returns the first USB port number present in the connected snapshot but absent from the
    ''' disconnected one. Example: disconnected USB ports {3, 5} and connected {3, 5, 7}. For 7 the
    ''' inner loop finds no match, so 7 is checked with Is_LCIC_Port. The first new port decides the
    ''' result; if it does not respond, -1 is returned without trying later entries.
    ''' </summary>
    Public Function Get_USB_LCIC_WIM_PortNumber() As Integer
        '-1 means LCIC-4CH is not detected.
        Dim iComm, iUSB As Integer
        Dim iFoundSameCounter, i As Integer
        Dim iFoundSame As Boolean = False
        If ALL_Ports_In_Conneted_Mode = ALL_Ports_In_Disconneted_Mode Then
            Return -1
        End If

        ' Count of USB entries in the disconnected array: the disconnected total minus the SCI
        ' ports.
        Dim iMaxBorder As Integer = ALL_Ports_In_Disconneted_Mode - Comm_Ports_Number

        Dim iPort As Integer = -1


        For iUSB = 0 To (ALL_Ports_In_Conneted_Mode - Comm_Ports_Number) - 1
            iFoundSame = False
            For iFoundSameCounter = 0 To iMaxBorder - 1
                Dim usbConn As Integer = USB_PortsIn_Connected_Mode(iUSB)
                Dim usbDisConn As Integer = USB_PortsIn_Disconnected_Mode(iFoundSameCounter)
                If (USB_PortsIn_Connected_Mode(iUSB) = USB_PortsIn_Disconnected_Mode(iFoundSameCounter)) Then
                    iFoundSame = True
                    Exit For
                End If
            Next
            ' When a VB For loop runs to completion, its counter ends one past the last value, so
            ' the counter equals iMaxBorder only if no match was found. With no disconnected USB
            ' ports the loop does not run and the counter is 0, so the first connected USB port
            ' counts as new.
            If iFoundSame = False AndAlso iFoundSameCounter = iMaxBorder Then
                iPort = USB_PortsIn_Connected_Mode(iUSB)

                ' The short display name comes from the table Is_USB2COM filled, for example "USB
                ' port COM7".
                sShortPortName = PC_PortName(iPort)
                If Master_M_Form.Is_LCIC_Port(iPort) Then
                    LbLMsg.Text = "LCIC-4CH controller(s) detected in port # " & iPort
                    LbLMsg.BringToFront()
                    Return iPort
                Else
                    LbLMsg.Text = "Controller was detected in port # " & iPort & ", " & vbLf & vbCr & cButThePortDoesNotResponse_AsLCIC_WIM
                    LbLMsg.BringToFront()
                    Return -1
                End If
            End If
        Next
        LbLMsg.Text = "No USB port detected. Please select the port manually."
        Return -1
    End Function

    ''' <summary>
    ''' Reads the digits between "(COM" and the next ")": "USB Serial Port (COM7)" gives 7. Without
    ''' "(COM" the search starts at index 3, because IndexOf returns -1 and 4 is added. A missing
    ''' ")" or non-numeric text ends in -1, either directly or through the caught conversion error.
    ''' </summary>
    Public Function GetPortNumber_From_Name(ByVal PortName As String) As Integer
        Try
            Dim iStart As Integer = PortName.IndexOf("(COM") + 4
            Dim iNumber As Integer
            Dim iLength As Integer = PortName.IndexOf(")", iStart) - iStart
            If iLength > 0 Then
                iNumber = Convert.ToInt32(PortName.Substring(iStart, iLength))
                ' While sShortPortName_defined_Flag is False, the first successful parse also sets
                ' sShortPortName. It does so through GetPortName, which also sets iBaudRateCur
                ' back to 115200.
                If Not sShortPortName_defined_Flag Then
                    sShortPortName = GetPortName(PortName)
                    sShortPortName = sShortPortName & iNumber.ToString("0")
                    sShortPortName_defined_Flag = True
                End If
                Return iNumber
            End If
            Return -1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Polls each SCI port with Listen_Comm_Port. It appends what the port sent to that port's
    ''' accumulated buffer, so an "LCIC" marker split across several calls still matches. The first
    ''' port whose accumulated text contains it is closed and returned; -1 means none did.
    ''' </summary>
    Public Function Get_COMM_LCIC_WIM_PortNumber() As Integer
        Dim sResponse(255) As String
        Dim iIndx, iPort As Integer
        For iIndx = 0 To Comm_Ports_Number - 1
            iPort = COMM_Ports(iIndx)
            If Master_M_Form.Listen_Comm_Port(iPort, sResponse(iPort)) Then
                mFirstLCIC_WIM_response(iPort) = mFirstLCIC_WIM_response(iPort) & sResponse(iPort)
                If mFirstLCIC_WIM_response(iPort).IndexOf("LCIC") >= 0 Then
                    Master_M_Form.ClosePort(iPort)
                    Return iPort
                End If
            End If
        Next
        Return -1
    End Function

    Private Disconnect_Flag As Boolean

    Private Const cExit_For As Integer = 1
    Private Const cCaseSerialPortAddr0 As Integer = 2

    Private Const cClose_Port_File As Integer = 3
    Private Const cDo_Select_port_Dialog As Integer = 4


    ''' <summary>
    ''' Stored one directory above the current directory, as four lines: the header
    ''' "LastPortsConfigLCIC-WIM", the full port name, "EndLastPortsNumberConfig" and
    ''' "RS485StartBaudrate:&lt;rate&gt;". The reader and Save_LastPort_Config must agree on this
    ''' layout.
    ''' </summary>
    Private Const cLastPortConfig_txt As String = "LastPortConfig.txt"

    ''' <summary>
    ''' The name the programs call.
    ''' </summary>
    Public Function Get_Port_NumberFromFile() As Integer
        Return Get_Port_NumberFromFile2()
    End Function

    ''' <summary>
    ''' Each pass of the Do loop reads the saved configuration. A missing or malformed file leads to
    ''' manual selection at next_iteration5. A bad file is deleted and the loop repeats, so the next
    ''' pass finds no file. A saved port that still exists is configured and scanned and, if it
    ''' answers Is_LCIC_Port, returned. Otherwise the user is asked to retry, pick again or quit.
    ''' </summary>
    Public Function Get_Port_NumberFromFile2() As Integer
        Dim iFreeFileNum As Integer
        Dim sFreeFile As String
        Dim iPort As Integer
        Dim bPortFound As Boolean
        Dim Temp1String As String
        Dim sTempPort_Name As String

        Dim iStep As Integer
        iPort = 1
        sFreeFile = "..\" & cLastPortConfig_txt
        Do
            If System.IO.File.Exists(sFreeFile) = False Then
                GoTo next_iteration5
            End If
            Try
                iPort = 1
                ' The list is rebuilt first, because the saved port is accepted only if a port
                ' with the same number is enumerated now.
                ShowPorts(Connect_mode)
                sShortPortNameLeftPart = sShortPortNameLeftPart

                iFreeFileNum = FreeFile()
                FileOpen(iFreeFileNum, sFreeFile, OpenMode.Input)
                Dim LineNum As Integer = 0
                bPortFound = False

                Dim CurValue As Integer
                Temp1String = LineInput(iFreeFileNum)
                ' First line must be the exact header. Anything else deletes the file, and
                ' Continue Do then reaches manual selection because the file no longer exists.
                If Temp1String <> "LastPortsConfigLCIC-WIM" Then
                    FileClose(iFreeFileNum)
                    System.IO.File.Delete(sFreeFile)
                    Continue Do
                End If

                ' Second line holds the full device name of the saved port, for example
                ' "Communications Port (COM1)". It is used below when remembering is on.
                Temp1String = LineInput(iFreeFileNum)


                Dim sPort_Name As String = LineInput(iFreeFileNum)

                If sPort_Name <> "EndLastPortsNumberConfig" Then
                    FileClose(iFreeFileNum)
                    System.IO.File.Delete(sFreeFile)
                    Continue Do
                End If

                ' Fourth line. The number after the colon is applied to the baud menu and
                ' iBaudRateCur before the label is checked. For example,
                ' "RS485StartBaudrate:38400" checks the 38400 item, and a rate not in the menu
                ' falls back to 115200.
                Dim BaudLine As String = LineInput(iFreeFileNum)
                Dim iPos As Integer
                Dim Temp2String As String = BaudLine
                iPos = Temp2String.IndexOf(":")
                If iPos >= 0 Then
                    Temp2String = Temp2String.Substring(iPos + 1)

                    If IsNumeric2(Temp2String) = True Then
                        CurValue = Convert.ToInt32(Temp2String)
                        Call Check_menu_Baudrate0(CurValue)
                    End If
                End If
                If BaudLine.IndexOf("RS485StartBaudrate:") < 0 Then
                    FileClose(iFreeFileNum)
                    System.IO.File.Delete(sFreeFile)
                    Continue Do
                End If
                FileClose(iFreeFileNum)
                Dim iTempPort As Integer
                ' With remembering on, the port comes from the saved name. Otherwise the port
                ' currently held by Master_M_Form.m_LCICPort is used, and the file only confirms
                ' the format and the baud rate.
                If chkRememberPort.CheckState = CheckState.Checked Then
                    iTempPort = GetPortNumber_From_Name(Temp1String)
                Else
                    iTempPort = Master_M_Form.m_LCICPort
                End If
                If iTempPort = -1 Then
                    System.IO.File.Delete(sFreeFile)
                    Continue Do
                End If

                ' The saved number is looked up among the ports enumerated now. Only a match sets
                ' bPortFound.
                For LineNum = 0 To Port_LIST.Items.Count - 1
                    sTempPort_Name = Port_LIST.Items(LineNum)
                    Dim iTempNumber As Integer = GetPortNumber_From_Name(sTempPort_Name)
                    If iTempNumber = iTempPort Then

                        iPort = iTempPort

                        ' GetPortName sets iBaudRateCur to 115200 as a side effect. That is why
                        ' the SCI branch below reads the saved rate from BaudLine again.
                        sShortPortName = GetPortName(sTempPort_Name)
                        sShortPortName = sShortPortName & iPort
                        gSelectedPort = iPort
                        bPortFound = True
                        Master_M_Form.m_LCICPort = iPort

                        ' A plain USB port skips the baud and address steps. Its rate is fixed at
                        ' 115200 and it is saved again. Exit For then passes through
                        ' next_iteration to the responsiveness check. Adapter names of the
                        ' "USB2SCI" kind also contain "SCI", so they continue to the SCI branch.
                        If sShortPortName.IndexOf(cPC_PortUSB) >= 0 AndAlso sShortPortName.IndexOf("USB2SCI") < 0 Then
                            iBaudRateCur = 115200
                            F_SEL_PRT.Save_LastPort_Config(iTempNumber)
                            Exit For
                        End If

                        Dim iPos2 As Integer = BaudLine.IndexOf(":")
                        ' For SCI ports the saved rate is kept only up to 115200. "…:57600" stays
                        ' 57600, while "…:230400" or a value that cannot be parsed becomes 115200.
                        If sShortPortName.IndexOf(cPC_PortSCI) >= 0 Then
                            Try
                                If iPos2 > 0 Then
                                    iBaudRateCur = Convert.ToInt32(BaudLine.Substring(iPos2 + 1))
                                    If iBaudRateCur <= 115200 Then
                                        GoTo next_iteration1
                                    End If
                                    iBaudRateCur = 115200
                                Else
                                    iBaudRateCur = 115200
                                End If
                            Catch ex As Exception
                                iBaudRateCur = 115200
                            End Try
                        End If

next_iteration1:
                        ' Result codes of the address scan. Codes 1 and 3 go through
                        ' next_iteration, and code 2 goes straight to the final responsiveness
                        ' check. Code 4 clears both selection flags and sends the user to manual
                        ' selection.
                        Select Case Scan_RS_485_Address()
                            Case 1
                                GoTo next_iteration
                            Case 2
                                GoTo next_iteration2
                            Case 3
                                GoTo next_iteration
                            Case 4
                                User_clicked_When_Connect_Flag = False
                                ManualSelectedPort_flag = False

                                GoTo next_iteration5
                        End Select

                    End If
                Next

' Reached after the list search. When the last scan returned the single-board "RS232adr0" answer,
' the address form is hidden. Both paths then continue to next_iteration2.
next_iteration:
                FileClose(iFreeFileNum)
                If gsAddressScanString = "RS232adr0" Then
                    F_SEL_RS485Address.Hide()
                    gsAddressScanString = "RS232adr0"
                    GoTo next_iteration2
                End If
            Catch ex As Exception
                ' Reading past the last line of a file shorter than four lines lands here. The
                ' file is deleted and the loop repeats, which leads to manual selection. The
                ' short-name flag is cleared so the next parse derives sShortPortName again. Any
                ' other exception goes to DoStop.
                FileClose(iFreeFileNum)
                If ex.Message = "Input past end of file." Then
                    iBaudRateCur = iBaudRateCur
                    sShortPortName_defined_Flag = False
                    DeleteFile(sFreeFile)
                    Continue Do
                Else
                    DoStop()
                End If
            End Try


next_iteration2:
            ' A found port that answers as a controller is returned at once and the message is
            ' cleared.
            If bPortFound Then
                If Master_M_Form.Is_LCIC_Port(iPort) Then
                    LbLMsg.Text = ""
                    Return iPort
                End If
                ' The retry question is asked only for SCI "Communications Port" names and only
                ' while the missing-port flag is not set. sTempPort_Name still holds the matched
                ' list entry here. Answering 'No' falls through to Loop, so the whole file is read
                ' and the port tried again.
                If Last_LCIC_WIM_port_Not_Exists = False AndAlso sTempPort_Name.IndexOf("Communications Port") >= 0 Then
                    Dim AnswerRetryPort As DialogResult
                    AnswerRetryPort = MessageBox.Show("Last LCIC-4CH port " & iPort & _
                            " exists. But the port does not respond." & vbCr & "Possible problem:" & vbCr & _
                            "                 the controller is in use by another application." & vbCr & _
                            "                 the controller is not connected to (COM " & iPort & ")." & vbCr & _
                            "                 the controller is in unknown state (Disconnect the USB cable." & vbCr & _
                            "                                 and connect it again then select 'No' for retry)." & vbCr & _
                            "         Options: " & vbCr & _
                            "                 Select another port: 'Yes' " & vbCr & _
                            "                 Retry communication with (COM " & iPort & "): 'No'" & vbCr & _
                            "                 Terminate program: 'Cancel'.", "Attention!!!", _
                            MessageBoxButtons.YesNoCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    If AnswerRetryPort = DialogResult.Yes Then
                        User_clicked_When_Connect_Flag = False
                        ManualSelectedPort_flag = False

                        GoTo next_iteration5
                    ElseIf AnswerRetryPort = DialogResult.No Then

                    Else
                        ' 'Cancel' closes this form and then ends the process with End.
                        Me.Close()

                        End
                    End If
                Else
                    GoTo next_iteration5
                End If
            Else
                ' The message about a saved port that no longer exists is shown once. After that
                ' the flag suppresses it, and the rate goes back to 115200 before manual
                ' selection.
                If Last_LCIC_WIM_port_Not_Exists = False Then
                    iPort = GetPortNumber_From_Name(Temp1String)
                    MessageBox.Show("Last LCIC-4CH port " & iPort & " does not exist.", "Attention!!!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Last_LCIC_WIM_port_Not_Exists = True
                    iBaudRateCur = 115200
                End If
                GoTo next_iteration5
            End If
        Loop

next_iteration5:
        ' Cleared so that the wait at next_iteration6 holds until UserAction or btnStart___Click
        ' supplies a new positive port.
        gSelectedPort = -1
        ' Asked again after the main window refused the pick: that pick is undone, and the list is
        ' drawn again without the refused port.
        User_clicked_When_Connect_Flag = False
        If Flag_Port_already_selected Then
            Flag_Port_already_selected = False
            ShowPorts(Disconnect_mode)
        End If
        F_SEL_PRT.Show()

        ' Tick baseline for the once-a-second refresh of the port list in the loop below.
        Dim StartCount As Integer = GetTickCount()
        Dim iTime As Integer
        iTime = 0

        ' Runs until UserAction's "connected" click sets the flag, or returns early when Start
        ' commits a manual pick. Delay and DoEvents keep the form responding to clicks while this
        ' method waits.
        Do While Not User_clicked_When_Connect_Flag
            Dim iLBSelIndx As Integer = -1
            iLBSelIndx = Me.Port_LIST.SelectedIndex

            If iLBSelIndx < 0 Then
            End If
            Delay(2)
            Application.DoEvents()

            ' Nothing in this block runs until a list entry has been selected at least once,
            ' because ManualSelectedPort stays 0 until Port_LIST_SelectedValueChanged sets it.
            If ManualSelectedPort > 0 Then
                If ManualSelectedPort_flag Then
                    User_clicked_When_Connect_Flag = True
                    If ManualSelectedPort > 0 Then
                        Return ManualSelectedPort
                    End If
                End If

                ' Each time more than 1000 ms have passed, the ports are enumerated again. With
                ' nothing selected this happens every second. With a selection it happens only on
                ' every sixth such pass, once iTime goes above 5, so the list does not often
                ' change under a selection. When the list has changed, Start is disabled because
                ' the selection may now point at a different port.
                If (GetTickCount() - StartCount) > 1000 Then
                    StartCount = GetTickCount()
                    If iLBSelIndx < 0 Then
                        Show_A_Ports(Connect_mode)
                        If Flag_Port_List_Changed = True Then
                            ShowPorts(Connect_mode)
                            Do_Auto_MeHeight()
                        End If
                    Else
                        iTime = iTime + 1
                        If iTime > 5 Then
                            iTime = 0
                            Show_A_Ports(Connect_mode)
                            If Flag_Port_List_Changed = True Then
                                btnStart.Enabled = False
                                ShowPorts(Connect_mode)
                                Do_Auto_MeHeight()
                            End If
                        End If

                    End If
                End If
            End If

        Loop
        If ManualSelectedPort_flag Then
            If ManualSelectedPort > 0 Then
                Return ManualSelectedPort
            End If
            GoTo next_iteration6
        End If
next_iteration6:
        ' Waits for a positive port. A -1 from Get_USB_LCIC_WIM_PortNumber leaves gSelectedPort
        ' non-positive, so the loop keeps waiting for a later click or Start.
        Do While gSelectedPort <= 0
            Application.DoEvents()
        Loop

        ' The two-port dialog appears only while both detection flags are set, and only once,
        ' because Two_Selected_Ports_Flag is set after it. Each inner loop repeats its warnings
        ' until the port the user rejected no longer answers and the chosen one does.
        If COMM_detected_Flag And USB_detected_Flag Then
            If Two_Selected_Ports_Flag = False Then
                Dim AnswerR As DialogResult
                AnswerR = MessageBox.Show("Controller connected with 2 ports simultaneously:" & vbCr & _
                "Please, Select only one port: Communication Port (COM" & COMM_Selected_Port & ") " & _
                "or USB Serial Port (COM" & USB_Selected_Port & ")" & vbCr & "and disconnect the other one " & _
                "'Yes' - COMM, 'No' - USB ", "Attention!!!", MessageBoxButtons.YesNo, _
                MessageBoxIcon.Warning, _
                MessageBoxDefaultButton.Button2)
                If AnswerR = DialogResult.Yes Then
                    gSelectedPort = COMM_Selected_Port
                    Do
                        If Master_M_Form.Is_LCIC_Port(USB_Selected_Port) Then
                            MessageBox.Show("You selected Communication Port (COM" & COMM_Selected_Port & ")." & _
                            "But USB Serial Port (COM" & USB_Selected_Port & ") is still connected.", "Attention!!!", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            If Master_M_Form.Is_LCIC_Port(COMM_Selected_Port) Then
                                Exit Do
                            End If
                            MessageBox.Show("Your controller is not connected." & vbCr & _
                            " But you selected Communication Port (COM" & COMM_Selected_Port & ").Please, Connect this port.", "Attention!!!", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    Loop
                Else
                    gSelectedPort = USB_Selected_Port
                    Do
                        If Master_M_Form.Is_LCIC_Port(COMM_Selected_Port) Then
                            MessageBox.Show("You selected USB serial Port (COM" & USB_Selected_Port & ")." & _
                            "But Communication Port (COM" & COMM_Selected_Port & ") is still connected.", "Attention!!!", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            If Master_M_Form.Is_LCIC_Port(USB_Selected_Port) Then
                                Exit Do
                            End If
                            MessageBox.Show("Your controller is not connected." & vbCr & _
                            " But you selected USB Serial Port (COM" & USB_Selected_Port & ").Please, Connect this port.", "Attention!!!", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    Loop
                End If
                Me.Refresh()
                ' The port chosen in the dialog is written to the configuration file before it is
                ' returned.
                Save_LastPort_Config(gSelectedPort)
                Two_Selected_Ports_Flag = True
            End If
        End If
        iPort = gSelectedPort
        iStep = cExit_For
        Return iPort
    End Function

    ''' <summary>
    ''' Writes the four-line file that Get_Port_NumberFromFile2 reads. If no list entry has the
    ''' given number, the port-name line is left out. A later read then finds "RS485StartBaudrate:…"
    ''' where the end marker should be and deletes the file.
    ''' </summary>
    Public Sub Save_LastPort_Config(ByVal PortNumber As Integer)
        Dim pNumber As Integer

        Dim iFreeFileNum As Integer = FreeFile()

        ' With remembering off, nothing is written and an existing file is left as it is.
        If chkRememberPort.CheckState = CheckState.Unchecked Then
            Exit Sub
        End If

        FileClose(iFreeFileNum)
        FileOpen(iFreeFileNum, "..\" & cLastPortConfig_txt, OpenMode.Output)
        PrintLine(iFreeFileNum, "LastPortsConfigLCIC-WIM")
        Dim sLPort_Name As String
        Dim iLineNum As Integer

        For iLineNum = 0 To Port_LIST.Items.Count - 1

            sLPort_Name = Port_LIST.Items(iLineNum)
            pNumber = GetPortNumber_From_Name(sLPort_Name)
            If pNumber = PortNumber Then

                PrintLine(iFreeFileNum, sLPort_Name)
                Exit For
            End If
        Next
        ' When the baud mode is manual, the rate written comes from the checked menu item rather
        ' than the current value.
        If Flag_Baudrate_Auto = Selector_User_detects_manually Then
            iBaudRateCur = Get_new_Boudrate_by_menu()
        End If
        PrintLine(iFreeFileNum, "EndLastPortsNumberConfig")
        ' Short names containing "SCI", including the "USB2SCI" kind, save the current rate. All
        ' other ports save 115200.
        If sShortPortName.IndexOf(cPC_PortSCI) >= 0 Then
            PrintLine(iFreeFileNum, "RS485StartBaudrate:" & iBaudRateCur)
        Else
            PrintLine(iFreeFileNum, "RS485StartBaudrate:" & 115200)
        End If

        FileClose(iFreeFileNum)
    End Sub

    ''' <summary>
    ''' Switches between the list-based layout and the cable-detection layout. In both, Start is
    ''' placed where the action button is, shown when that button is hidden, and left disabled until
    ''' a list entry is selected. When called with the cannot-detect selector, the check box is
    ''' disabled, so the user cannot return to automatic detection.
    ''' </summary>
    Private Sub ManualPortSelection(ByVal Selector As Integer)

        ' Check-box events raised while the form loads are ignored here; Form1_Load calls this
        ' method itself once loading is done.
        If Not Flag_Load_Form_Done Then Exit Sub

        btnStart.Left = btnUserAction.Left
        btnStart.Top = btnUserAction.Top
        If chkManualPortSelection.CheckState = CheckState.Checked Then

            btnUserAction.Visible = False
            ' The current message is kept so that clearing the check box later can restore it.
            LbLMsg_OLD_Text = LbLMsg.Text
            If Selector = Selector_User_detects_manually Then
                If ChkFast_Start_Selected_Port.Checked = True Then
                    LbLMsg.Text = csSelect_Port_byClicking
                Else
                    LbLMsg.Text = csSelect_Port_and_Click_Start
                End If
            Else
                LbLMsg.Text = "Controller cannot be detected automatically," & vbLf & vbCr & _
                "please select it manually:"
                chkManualPortSelection.Enabled = False
            End If
            toolTip1.SetToolTip(chkManualPortSelection, cTT_Auto_PortSelection)
            LbLRelama.Visible = False
            Port_LIST.Visible = Not LbLRelama.Visible
        Else
            btnUserAction.Visible = True
            LbLMsg.Text = LbLMsg_OLD_Text

            LbLRelama.Visible = True
            Port_LIST.Visible = Not LbLRelama.Visible

            toolTip1.SetToolTip(chkManualPortSelection, cTT_Manual_PortSelection)
        End If

        btnStart.Visible = Not btnUserAction.Visible
        btnStart.Enabled = False
    End Sub

    ''' <summary>
    ''' Records the selected port's number and its short name, for example "SCI port COM1". A
    ''' cleared selection, index -1, is ignored. In fast-start mode Start stays disabled, because
    ''' Port_LIST_Click commits the pick directly.
    ''' </summary>
    Private Sub Port_LIST_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Port_LIST.SelectedValueChanged
        Dim iLBSelIndx As Integer
        Dim sPort As String
        iLBSelIndx = Me.Port_LIST.SelectedIndex()
        If iLBSelIndx < 0 Then Exit Sub
        sPort = Me.Port_LIST.Items(iLBSelIndx).ToString

        ManualSelectedPort = GetPortNumber_From_Name(sPort)
        sShortPortName = GetPortName(sPort)
        sShortPortName = sShortPortName & ManualSelectedPort.ToString("0")

        btnStart.Enabled = Not ChkFast_Start_Selected_Port.Checked
        If btnStart.Enabled = True Then
            btnStart.Focus()

        End If
        toolTip1.SetToolTip(Port_LIST, sPort)
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        btnStart___Click()
    End Sub

    ''' <summary>
    ''' Set when the user confirms the cable is connected or commits a manual pick. It ends the
    ''' polling loop in Get_Port_NumberFromFile2.
    ''' </summary>
    Private User_clicked_When_Connect_Flag As Boolean = False

    ''' <summary>
    ''' Two-step cable detection driven by the button's text. The first click records the ports
    ''' while disconnected. The second click records them while connected and looks for a new USB
    ''' port. If the counts are equal, the form switches to manual selection with automatic
    ''' detection disabled. The text is not reset after the second click, so further clicks repeat
    ''' the connected step.
    ''' </summary>
    Private Sub UserAction()
        Dim PortNumber As Integer
        If btnUserAction.Text = "Click when disconnected" Then
            Call ShowPorts(Disconnect_mode)
            btnUserAction.BackColor = SystemColors.ControlLight
            LbLMsg.Text = cPlease_connect_card
            LbLMsg.BringToFront()
            btnUserAction.Text = "Click when connected"
            PortNumber = -19
        Else
            Call ShowPorts(Connect_mode)
            btnUserAction.BackColor = SystemColors.ControlDark


            User_clicked_When_Connect_Flag = True
            If ALL_Ports_In_Disconneted_Mode = ALL_Ports_In_Conneted_Mode Then
                chkManualPortSelection.CheckState = CheckState.Checked
                ManualPortSelection(Selector_Board_canot_detect_automatically)
            Else
                PortNumber = Get_USB_LCIC_WIM_PortNumber()
                ' gSelectedPort takes the result even when it is -1. Only a positive result also
                ' records the USB port and sets USB_detected_Flag.
                gSelectedPort = PortNumber
                If gSelectedPort > 0 Then
                    USB_Selected_Port = gSelectedPort
                    USB_detected_Flag = True
                End If
            End If

        End If
    End Sub

    Private Sub btnUserAction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUserAction.Click
        UserAction()
    End Sub

    Private Sub MenuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        Me.Close()
    End Sub

    Private Sub chkManualPortSelection_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkManualPortSelection.CheckedChanged
        ManualPortSelection(Selector_User_detects_manually)
    End Sub

    ''' <summary>
    ''' Closing this form ends the application through Do_End_Application unless MasterForm_Flag is
    ''' set.
    ''' </summary>
    Private Sub frmInitLCICPort_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If Not MasterForm_Flag Then
            Do_End_Application()
        End If
    End Sub

    ''' <summary>
    ''' Chooses the short-name prefix from the full device name. One specific adapter name is
    ''' checked first, then names beginning with "USB", and all remaining names count as SCI. Each
    ''' successful path sets iBaudRateCur to 115200. A name shorter than three characters makes
    ''' Substring throw, which leads to DoStop and a Nothing result.
    ''' </summary>
    Private Function GetPortName(ByVal PortName_p As String) As String
        Try
            Dim sAdamPortName As String = "ADAM-4561/4562 USB TO serial Comm Port (COM"
            If PortName_p.IndexOf(sAdamPortName) >= 0 Then
                iBaudRateCur = 115200
                Return "USB2SCI port COM"
            End If
            If PortName_p.Substring(0, 3) = cPC_PortUSB Then
                iBaudRateCur = 115200
                Return "USB port COM"
            End If
            iBaudRateCur = 115200
            Return "SCI port COM"
        Catch ex As Exception
            DoStop()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Filters and classifies one enumerated device name. Names containing any of the excluded
    ''' substrings, or lacking "(COM", are rejected. For an accepted name, the USB/SCI kind and the
    ''' short display name are recorded under its port number, and sShortPortNameLeftPart is set.
    ''' The first matching substring decides. An unrecognised name is treated as USB and reuses
    ''' whatever prefix the previous port left.
    ''' </summary>
    Private Function Is_USB2COM(ByVal DevMan_PortName As String) As Boolean
        Dim iPos As Integer
        Dim iPortNumber As Integer = 1
        iPos = DevMan_PortName.IndexOf("BT Port")
        If iPos >= 0 Then
            Return False
        End If
        iPos = DevMan_PortName.IndexOf("HUAWEI Mobile Connect")
        If iPos >= 0 Then
            Return False
        End If
        iPos = DevMan_PortName.IndexOf("Nokia")
        If iPos >= 0 Then
            Return False
        End If
        iPos = DevMan_PortName.IndexOf("ECP Printer Port")
        If iPos >= 0 Then
            Return False
        End If
        iPos = DevMan_PortName.IndexOf("LPT")
        If iPos >= 0 Then
            Return False
        End If
        iPos = DevMan_PortName.IndexOf("Bluetooth")
        If iPos >= 0 Then
            Return False
        End If
        iPos = DevMan_PortName.IndexOf("(COM")
        If iPos < 0 Then
            Return False
        End If
        iPortNumber = GetPortNumber_From_Name(DevMan_PortName)
        ' A port number outside 1 to 255 cannot be stored in the tables. It is logged, reported to
        ' the user, and the process ends.
        If iPortNumber < 1 Or iPortNumber > cMax_PortNumber Then
            Add_to_LogFile("Unexpected Port Name: " & DevMan_PortName)
            MessageBox.Show("Unexpected Port Name: " & DevMan_PortName & vbLf & vbCr & _
                "Sorry, application will terminate. " & vbLf & vbCr & _
                "Please, send to support@vendor.example, service@vendor.example  the file " & _
                Appldir & "\" & sFileNameLog, "Attention!!!", MessageBoxButtons.OK)
            End
        End If
        iPos = DevMan_PortName.IndexOf("USB TO serial Comm Port")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
            sShortPortNameLeftPart = "USB2SCI port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        iPos = DevMan_PortName.IndexOf("USB Serial Port ")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
            sShortPortNameLeftPart = "USB port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        ' For example, "Communications Port (COM1)" is stored as SCI with the short name "SCI port
        ' COM1".
        iPos = DevMan_PortName.IndexOf("Communications P")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortSCI
            sShortPortNameLeftPart = "SCI port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        iPos = DevMan_PortName.IndexOf("Prolific USB-to-")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
            sShortPortNameLeftPart = "USB port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        iPos = DevMan_PortName.IndexOf("USB232/422/485")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
            sShortPortNameLeftPart = "USB2SCI port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
        PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
        Return True
    End Function

    ''' <summary>
    ''' Classifies a name the same way as Is_USB2COM but with a shorter exclusion list. It does not
    ''' require "(COM" and does not check the number range.
    ''' </summary>
    Private Function Is_USB2COM3(ByVal DevMan_PortName As String) As Boolean
        Dim iPos As Integer
        Dim iPortNumber As Integer = 1
        iPos = DevMan_PortName.IndexOf("ECP Printer Port")
        If iPos >= 0 Then
            Return False
        End If
        iPos = DevMan_PortName.IndexOf("Bluetooth")
        If iPos >= 0 Then
            Return False
        End If
        iPortNumber = GetPortNumber_From_Name(DevMan_PortName)
        iPos = DevMan_PortName.IndexOf("USB TO serial Comm Port")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
            sShortPortNameLeftPart = "USB2SCI port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        iPos = DevMan_PortName.IndexOf("USB Serial Port ")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
            sShortPortNameLeftPart = "USB port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        iPos = DevMan_PortName.IndexOf("Communications P")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortSCI
            sShortPortNameLeftPart = "SCI port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        iPos = DevMan_PortName.IndexOf("Prolific USB-to-")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
            sShortPortNameLeftPart = "USB port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        iPos = DevMan_PortName.IndexOf("USB232/422/485")
        If iPos >= 0 Then
            PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
            sShortPortNameLeftPart = "USB2SCI port COM"
            PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
            Return True
        End If
        PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB
        PC_PortName(iPortNumber) = sShortPortNameLeftPart & iPortNumber.ToString()
        Return True
    End Function

    ''' <summary>
    ''' Writes every device of the "Ports" class to the log. The loop index is passed as the flags
    ''' argument, so each call returns the next device. Return codes -2 and -1 end the walk, and any
    ''' other non-zero code skips that index.
    ''' </summary>
    Public Sub ShowAllPorts()
        Dim sDevName As System.Text.StringBuilder = New System.Text.StringBuilder("")
        Dim ErrNum As Integer
        Dim iIdx As Long = 0
        Dim iFlags As UInt32 = CUInt(iIdx)
        ErrNum = 0
        Add_to_LogFile("Ports:")

        While (1)
            iFlags = CUInt(iIdx)
            ErrNum = DevInfo.DeviceInfo.EnumerateDevices(iFlags, "Ports", sDevName)
            iIdx = iIdx + 1
            If ErrNum = -2 Then
                Exit While
            End If
            If ErrNum = -1 Then
                Exit While
            End If
            If ErrNum = 0 Then
                Dim iPortName As String = Convert.ToString(sDevName)
                Add_to_LogFile(iPortName)

            End If
        End While
    End Sub

    ''' <summary>
    ''' Rebuilds Port_LIST and Master_M_Form.clstPorts from the current devices, so both hold the
    ''' same entries. It then records the port numbers for the given mode. Is_USB2COM also fills
    ''' PC_PortUSB_or_SCI, which Send_Port_Numbers_to_Array relies on. Once a port has been
    ''' committed, the method does nothing.
    ''' </summary>
    Public Sub ShowPorts(ByVal Dis_Connect_mode As Integer)
        If Flag_Port_already_selected Then
            Exit Sub
        End If
        Dim Port_LIST_SelIndx As Integer
        Dim sDevName As System.Text.StringBuilder = New System.Text.StringBuilder("")

        Dim ErrNum As Integer
        Dim iIdx As Long = 0
        Dim iFlags As UInt32 = CUInt(iIdx)
        ErrNum = 0

        Port_LIST.Items.Clear()
        Master_M_Form.clstPorts.Items.Clear()
        Dim PortName As String

        While (1)
            iFlags = CUInt(iIdx)

            ErrNum = DevInfo.DeviceInfo.EnumerateDevices(iFlags, "Ports", sDevName)
            iIdx = iIdx + 1
            If ErrNum = -2 Then
                Exit While
            End If
            If ErrNum = -1 Then
                Exit While
            End If

            If ErrNum = 0 Then
                PortName = Convert.ToString(sDevName)
                If Is_USB2COM(PortName) = True Then
                    Dim iPos As Integer = PortName.IndexOf("(COM")
                    ' A name that begins with "(COM", position 0, is not added, in addition to
                    ' names that do not contain it.
                    If iPos > 0 Then

                        Dim pnumber As Integer = GetPortNumber_From_Name(PortName)
                        ' Ports flagged in COMM_PortsNotLCIC_WIM are left out of both lists.
                        If COMM_PortsNotLCIC_WIM(pnumber) = 0 Then
                            Port_LIST.Items.Add(PortName)
                            Master_M_Form.clstPorts.Items.Add(PortName)

                            iPos = iPos
                        End If
                    End If
                End If
            End If
        End While


        Port_LIST_SelIndx = Port_LIST.Items.Count
        If Port_LIST_SelIndx = 0 Then
            If Dis_Connect_mode = Connect_mode Then
                MessageBox.Show("Controller is not detected.", "Attention!!!", MessageBoxButtons.OK)
                End
            End If
        End If

        Port_LIST.Refresh()

        Call Send_Port_Numbers_to_Array(Dis_Connect_mode)

    End Sub

    ''' <summary>
    ''' Returns True once the time since iAutoContinuationStart exceeds iAutoContinuationLimit. The
    ''' tick is rounded to hundreds first: 12345 becomes 123.45, CInt gives 123, and the result is
    ''' 12300. On whole seconds and half seconds the Continue button moves between two horizontal
    ''' positions, so it visibly shifts while the method is polled.
    ''' </summary>
    Private Function AutoContinuation() As Boolean
        Dim iTick As Integer = GetTickCount()
        iTick = CInt(iTick / 100)
        iTick = iTick * 100
        If iTick Mod 1000 = 0 Then
            F_SEL_RS485Address.btnContinue.Left = 122
        ElseIf iTick Mod 500 = 0 Then
            F_SEL_RS485Address.btnContinue.Left = 118
        End If
        If iTick - iAutoContinuationStart > iAutoContinuationLimit Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Scans for RS485 addresses on the current port and returns a code for
    ''' Get_Port_NumberFromFile2. Code 1 means an RS232 answer or a completed selection, 2 an "00
    ''' OK" reply, 3 a first address of 999, and 4 the user stopping or choosing another port. Each
    ''' round makes up to five scan tries. If nothing is found, the user is asked what to do, and
    ''' answering 'No' starts another round at 115200.
    ''' </summary>
    Public Function Scan_RS_485_Address() As Integer
        Dim sScan As String
        Dim sScanResults(5) As String
        Dim sTotalScan As String = ""
        ' The address form is created on first use and reused on later scans.
        If F_SEL_RS485Address Is Nothing Then
            F_SEL_RS485Address = New FrmRS485Address
        End If
        F_SEL_RS485Address.Show()
        Dim iTry, iTotal As Integer
        Do
            F_SEL_RS485Address.LbLRS485Port.Text = sShortPortName
            F_SEL_RS485Address.LbLPCBaudrate.Text = "PC Baudrate = " & iBaudRateCur.ToString()
            F_SEL_RS485Address.Refresh()
            If F_SEL_RS485Address.chkDefinedInAdvance.CheckState = CheckState.Checked Then
                If IsNumeric2(F_SEL_RS485Address.txtMaximalAddress.Text) Then
                    giMaximalAddress = Convert.ToInt32(F_SEL_RS485Address.txtMaximalAddress.Text)
                End If
                If IsNumeric2(F_SEL_RS485Address.txtTotal_NumberOfBoards.Text) Then
                    giTotal_NumberOfBoards = Convert.ToInt32(F_SEL_RS485Address.txtTotal_NumberOfBoards.Text)
                End If
            End If
            TotalAddressNumberMax = 0
            gGood_baudrate = False
            Dim iScanEnd, iScanTime, iScanStart As Integer
            For iTry = 1 To 5
                If Not F_SEL_RS485Address.btnStop.Enabled Then
                    SelectAddress_Flag = False
                    Exit For
                End If
                iScanStart = GetTickCount()
                ' The running program's own scan (003 and 005 give Nothing where no board answered).
                sScan = Master_M_Form.AddressScan(iTry) & ""
                ' Because "" was appended above, a Nothing result compares equal to the empty
                ' string in the checks below.
                If sScan = "UserStoppedAddScan" Then
                    Return 4
                End If
                sScanResults(iTry) = sScan
                sTotalScan = sTotalScan & sScanResults(iTry)
                ' Are_All_boards_Detected can return True only when the expected board count was
                ' entered in advance. In that case, tries stop as soon as enough reply lines
                ' arrive.
                If Are_All_boards_Detected(sScanResults(iTry)) Then
                    Exit For
                End If
                iScanEnd = GetTickCount()
                iScanTime = iScanEnd - iScanStart
                gsAddressScanString = sScan
                If sScan = "RS232adr0" Then
                    Exit For
                End If
                ' An empty reply stops the tries only when the current rate is 9600. At any other
                ' current rate the remaining tries still run.
                If sScan = "" Then
                    If iBaudRateCur = 9600 Then
                        Exit For
                    End If
                ElseIf sScan.IndexOf("00 OK") >= 0 Then
                    F_SEL_RS485Address.Hide()
                    Return 2
                Else
                    F_SEL_RS485Address.AddressesScanning(sScan)
                    F_SEL_RS485Address.Show_Address_List(True)
                End If
                Delay(100)
            Next
            If sScan = "RS232adr0" Then
                Return 1
            End If
            ' The "first address" labels are shown only for addresses 1 to 64.
            If iFirstRS485Address >= 1 And iFirstRS485Address <= 64 Then
                F_SEL_RS485Address.LbLAddressToBeAccessedFirstNumber.Text = iFirstRS485Address.ToString()
                F_SEL_RS485Address.LbLAddressToBeAccessedFirstNumber.Visible = True
                F_SEL_RS485Address.LbLAddressToBeAccessedFirst.Visible = True
            End If
            ' The rounds end when the user pressed Stop, which disables the button, or when any
            ' try returned text.
            If Not F_SEL_RS485Address.btnStop.Enabled OrElse sTotalScan <> "" Then
                Exit Do
            End If
            Dim AnswerNoAddress As DialogResult = MessageBox.Show("No Address found" & vbCr & "Options: " & vbLf & vbCr & _
                "       *  If you use 'RS485' multi-controller port, make sure that each controller has an unique and" & vbLf & vbCr & _
                "          non-zero RS485-address (run the Settings utility using RS232 or USB port)." & vbLf & vbCr & _
                "       *  Make sure that all boards have the same baud rate (use the Settings utility)." & vbLf & vbCr & _
                "       *  Reset all your controller(s) and click 'No'." & vbLf & vbCr & _
                "       *  Click 'Yes' to select another port.", "Attention!!!", _
                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Before another round the rate returns to 115200, the baud index to 0 and the address
            ' colours to unchecked.
            iBaudRateCur = 115200
            New_Baudrate_Index = 0
            F_SEL_RS485Address.Do_BackColorAddress(ColUnchecked)
            If AnswerNoAddress = DialogResult.Yes Then
                F_SEL_RS485Address.Hide()
                Return 4
            End If
            If AnswerNoAddress = DialogResult.Cancel Then
                End
            End If
        Loop
        If F_SEL_RS485Address.Do_ChkLstbxRS485AddressAuto() <= 0 Then
        End If
        iTotal = F_SEL_RS485Address.LstbxRS485AddressAuto.Items.Count
        F_SEL_RS485Address.LbLTotalAddressNumber.Text = iTotal.ToString()
        F_SEL_RS485Address.btnContinue.Enabled = True
        F_SEL_RS485Address.btnStop__Click()
        ' Starts the auto-continue timer that AutoContinuation measures in the wait loop below.
        F_SEL_RS485Address.Do_AutoContinuationStart()
        iFirstRS485Address = iFirstRS485Address
        F_SEL_RS485Address.Do_Active_Address(F_SEL_RS485Address.chkAddressList(iFirstRS485Address))
        ' Waits until an address is chosen on the address form, or until AutoContinuation reports
        ' that the time limit has passed.
        Do While Not SelectAddress_Flag
            If AutoContinuation() Then
                Exit Do
            End If
            Application.DoEvents()
        Loop
        If iFirstRS485Address = 999 Then
            Return 3
        End If
        Master_M_Form.CreateItemsForConMenu()
        ' Menu items are indexed by address minus 1. Checked is always the opposite of Enabled.
        ' Example: previous address 3 and new address 5 enable and uncheck item 2, and disable and
        ' check item 4.
        Master_M_Form.MenuItem64(iPrev_RS485Address - 1).Enabled = True
        Master_M_Form.MenuItem64(iPrev_RS485Address - 1).Checked = Not Master_M_Form.MenuItem64(iPrev_RS485Address - 1).Enabled
        Master_M_Form.MenuItem64(iFirstRS485Address - 1).Enabled = False
        Master_M_Form.MenuItem64(iFirstRS485Address - 1).Checked = Not Master_M_Form.MenuItem64(iFirstRS485Address - 1).Enabled
        iPrev_RS485Address = iFirstRS485Address
        sFirstRS485Address = iFirstRS485Address.ToString()
        Return 1
    End Function

    ''' <summary>
    ''' Counts carriage returns in the scan text: "a\rb\rc\r" splits into four parts and gives 3.
    ''' The result is True only when the expected-boards box is checked, the count is at least
    ''' giTotal_NumberOfBoards, and that total does not exceed giMaximalAddress.
    ''' </summary>
    Public Function Are_All_boards_Detected(ByVal sRS_Total_String As String) As Boolean
        Dim iLinesNumber As Integer = 0
        Dim chSeparator As Char = Convert.ToChar(vbCr)
        Dim sLines() As String
        sLines = sRS_Total_String.Split(chSeparator)
        iLinesNumber = sLines.Length - 1
        If F_SEL_RS485Address.chkDefinedInAdvance.CheckState = CheckState.Unchecked Then
            Return False
        End If
        If iLinesNumber <= 0 Then
            Return False
        End If
        If iLinesNumber >= giTotal_NumberOfBoards Then
            If giTotal_NumberOfBoards <= giMaximalAddress Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Shared handler for the baud menu items. It clears and enables every item, then checks the
    ''' clicked one through late binding, which Option Strict Off permits. Any click switches the
    ''' baud mode to manual, so Save_LastPort_Config will read the rate from the menu.
    ''' </summary>
    Private Sub Check_menu_Baudrate(ByVal sender As Object)
        Me.Refresh()
        MenuBR19200.Checked = False
        MenuBR28800.Checked = False
        MenuBR38400.Checked = False
        MenuBR57600.Checked = False
        MenuBR115200.Checked = False
        MenuBR19200.Enabled = True
        MenuBR28800.Enabled = True
        MenuBR38400.Enabled = True
        MenuBR57600.Enabled = True
        MenuBR115200.Enabled = True
        sender.Checked = True
        Flag_Baudrate_Auto = Selector_User_detects_manually
    End Sub

    Private Sub MenuBR38400_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR38400.Click
        Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR57600_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR57600.Click
        Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR115200_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR115200.Click
        Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR230400_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Check_menu_Baudrate(sender)
    End Sub

    ''' <summary>
    ''' Sets the menu and iBaudRateCur from a number without changing Flag_Baudrate_Auto. Values not
    ''' in the menu, such as 9600, are shown and stored as 115200.
    ''' </summary>
    Public Sub Check_menu_Baudrate0(ByVal iBaudrateMenu As Integer)
        MenuBR19200.Checked = False
        MenuBR28800.Checked = False
        MenuBR38400.Checked = False
        MenuBR57600.Checked = False
        MenuBR115200.Checked = False
        Select Case iBaudrateMenu
            Case 19200
                MenuBR19200.Checked = True
            Case 28800
                MenuBR28800.Checked = True
            Case 38400
                MenuBR38400.Checked = True
            Case 57600
                MenuBR57600.Checked = True
            Case 115200
                MenuBR115200.Checked = True
            Case Else
                MenuBR115200.Checked = True
                iBaudrateMenu = 115200
        End Select
        iBaudRateCur = iBaudrateMenu
    End Sub

    Private Sub MenuBR19200_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR19200.Click
        Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR28800_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR28800.Click
        Check_menu_Baudrate(sender)
    End Sub

    ''' <summary>
    ''' Returns the rate of the first checked item, in ascending order, parsed from the item's text.
    ''' If no item is checked, every pass finds nothing and 0 is returned.
    ''' </summary>
    Public Function Get_new_Boudrate_by_menu() As Integer
        Dim iLoop As Integer
        Dim iBaudrate As Integer
        For iLoop = 1 To 5
            If MenuBR19200.Checked Then
                iBaudrate = CInt(MenuBR19200.Text)
                Exit For
            End If
            If MenuBR28800.Checked Then
                iBaudrate = CInt(MenuBR28800.Text)
                Exit For
            End If
            If MenuBR38400.Checked Then
                iBaudrate = CInt(MenuBR38400.Text)
                Exit For
            End If
            If MenuBR57600.Checked Then
                iBaudrate = CInt(MenuBR57600.Text)
                Exit For
            End If
            If MenuBR115200.Checked Then
                iBaudrate = CInt(MenuBR115200.Text)
                Exit For
            End If
        Next
        Return iBaudrate
    End Function

    Public Sub DeleteFile(ByVal FileName As String)
        If System.IO.File.Exists(FileName) Then
            System.IO.File.Delete(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Snapshots of the previous and current port enumerations used by Show_A_Ports. Slots are
    ''' indexed by enumeration position, and the Max values hold the position of the last accepted
    ''' device.
    ''' </summary>
    Private iPort_List_Prev_Max, iPort_List_Curr_Max As Integer
    Private sPort_List_Prev(225) As String, sPort_List_Curr(225) As String
    Private Flag_Port_List_Changed As Boolean = False

    Private Color10 As Color = Drawing.Color.Red
    Private Color5 As Color = Drawing.Color.Green

    Private Color_Discon1 As Color = Drawing.Color.Red
    Private Color_Discon2 As Color = Drawing.Color.Green
    Private Color_connect1 As Color = Drawing.Color.OrangeRed
    Private Color_connect2 As Color = Drawing.Color.Yellow

    Private Start_CommPort_Test As Boolean = False
    ''' <summary>
    ''' Once set, both the message about a missing saved port and the retry question for an
    ''' unresponsive one are skipped.
    ''' </summary>
    Private Last_LCIC_WIM_port_Not_Exists As Boolean = False

    ''' <summary>
    ''' Set after the two-port dialog has been answered, so the dialog appears only once.
    ''' </summary>
    Private Two_Selected_Ports_Flag As Boolean = False

    Private COMM_detected_Flag As Boolean = False
    Private USB_detected_Flag As Boolean = False
    Private USB_Selected_Port, COMM_Selected_Port As Integer

    ''' <summary>
    ''' Indexed by port number. Get_COMM_LCIC_WIM_PortNumber appends each port's replies here, so
    ''' the text keeps growing across calls.
    ''' </summary>
    Private mFirstLCIC_WIM_response(cMax_PortNumber) As String
    Private CommPort_is_Open(cMax_PortNumber) As Boolean
    Private ManualSelectedPort As Integer

    ''' <summary>
    ''' Set by btnStart___Click. It tells the polling loop in Get_Port_NumberFromFile2 to return the
    ''' manual pick.
    ''' </summary>
    Public ManualSelectedPort_flag As Boolean

    Private Const Selector_Board_canot_detect_automatically As Integer = 1
    Private Const Selector_User_detects_manually As Integer = 2

    ''' <summary>
    ''' Holds Selector_User_detects_manually after a baud menu click. Save_LastPort_Config then
    ''' reads the rate from the menu.
    ''' </summary>
    Public Flag_Baudrate_Auto As Integer

    ''' <summary>
    ''' In fast-start mode a click on the list commits the pick immediately, the same as pressing
    ''' Start.
    ''' </summary>
    Private Sub Port_LIST_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Port_LIST.Click
        If ChkFast_Start_Selected_Port.Checked = True Then
            Call btnStart___Click()
            btnStart.Enabled = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enumerates the ports again without touching the list and sets Flag_Port_List_Changed when
    ''' the result differs from the last call. Each accepted name is stored at its enumeration
    ''' position. For example, if the previous last accepted position was 4 and device 4 is now
    ''' gone, the maximum drops to 3 and the change is reported without comparing names. DoEvents
    ''' runs for each device so the form stays responsive.
    ''' </summary>
    Public Sub Show_A_Ports(ByVal Dis_Connect_mode As Integer)
        Dim sDevName As System.Text.StringBuilder = New System.Text.StringBuilder("")

        Dim ErrNum As Integer
        Dim iIdx As Long = 0
        Dim iFlags As UInt32 = CUInt(iIdx)
        ErrNum = 0
        Dim i As Integer
        For i = 0 To iPort_List_Curr_Max
            sPort_List_Prev(i) = sPort_List_Curr(i)
        Next i
        iPort_List_Prev_Max = iPort_List_Curr_Max
        Flag_Port_List_Changed = False

        While (1)
            iFlags = CUInt(iIdx)
            ErrNum = DevInfo.DeviceInfo.EnumerateDevices(iFlags, "Ports", sDevName)
            iIdx = iIdx + 1
            If ErrNum = -2 Then Exit While
            If ErrNum = -1 Then Exit While
            If ErrNum = 0 Then
                Application.DoEvents()
                Dim PortName As String = Convert.ToString(sDevName)
                If Is_USB2COM(PortName) = True Then
                    Dim iPos As Integer = PortName.IndexOf("(COM")
                    If iPos > 0 Then
                        Dim pnumber As Integer = GetPortNumber_From_Name(PortName)
                        If COMM_PortsNotLCIC_WIM(pnumber) = 0 Then
                            iPort_List_Curr_Max = CInt(iFlags)
                            sPort_List_Curr(iPort_List_Curr_Max) = PortName
                            iPos = iPos
                        End If
                    End If
                End If
            End If
        End While

        If iPort_List_Curr_Max <> iPort_List_Prev_Max Then
            Flag_Port_List_Changed = True
            Exit Sub
        End If
        For i = 0 To iPort_List_Curr_Max
            If sPort_List_Prev(i) <> sPort_List_Curr(i) Then
                Flag_Port_List_Changed = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Commits the current manual pick. It sets gSelectedPort, raises ManualSelectedPort_flag for
    ''' the polling loop and freezes the list through Flag_Port_already_selected. A plain USB port
    ''' already at 115200 keeps that rate. Otherwise the rate comes from the checked baud item, and
    ''' DoStop runs if none is checked.
    ''' </summary>
    Public Sub btnStart___Click()
        ManualSelectedPort_flag = True
        btnStart.Enabled = False
        MenuTools.Enabled = False
        gSelectedPort = ManualSelectedPort

        Flag_Port_already_selected = True

        If sShortPortName.IndexOf("USB port COM") >= 0 AndAlso _
            iBaudRateCur = 115200 Then

            Exit Sub
        End If

        iBaudRateCur = iBaudRateCur

        If MenuBR19200.Checked = True Then
            iBaudRateCur = CInt(MenuBR19200.Text)
        ElseIf MenuBR28800.Checked = True Then
            iBaudRateCur = CInt(MenuBR28800.Text)
        ElseIf MenuBR38400.Checked = True Then
            iBaudRateCur = CInt(MenuBR38400.Text)
        ElseIf MenuBR57600.Checked = True Then
            iBaudRateCur = CInt(MenuBR57600.Text)
        ElseIf MenuBR115200.Checked = True Then
            iBaudRateCur = CInt(MenuBR115200.Text)
        Else
            DoStop()
        End If

    End Sub

    ''' <summary>
    ''' Selects index 2, the third entry, which needs at least three items in the list.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Me.Port_LIST.SetSelected(2, True)
        Me.Port_LIST.Refresh()
    End Sub

    ''' <summary>
    ''' With fast start on, Start is disabled because a click on the list commits the pick. The new
    ''' state is saved right away so the next load restores it.
    ''' </summary>
    Private Sub ChkFast_Start_Selected_Port_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkFast_Start_Selected_Port.CheckedChanged
        If Not Flag_Load_Form_Done Then Exit Sub
        btnStart.Enabled = Not ChkFast_Start_Selected_Port.Checked
        If ChkFast_Start_Selected_Port.Checked = True Then

            toolTip1.SetToolTip(ChkFast_Start_Selected_Port, cTTFast_start_param)
            LbLMsg.Text = csSelect_Port_byClicking
        Else

            LbLMsg.Text = csSelect_Port_and_Click_Start
            toolTip1.SetToolTip(ChkFast_Start_Selected_Port, "")
        End If
        Call Save_Fast_start_param(ChkFast_Start_Selected_Port.Checked)

    End Sub

    ''' <summary>
    ''' Overwrites the settings file in the current directory with one line, "Fast_start_param:
    ''' True" or "Fast_start_param: False".
    ''' </summary>
    Public Sub Save_Fast_start_param(ByVal FT As Boolean)
        Dim FreeFileNum As Integer
        FreeFileNum = FreeFile()

        FileOpen(FreeFileNum, csFast_start_param, OpenMode.Output)
        PrintLine(FreeFileNum, "Fast_start_param: " & FT)
        FileClose(FreeFileNum)
    End Sub

    ''' <summary>
    ''' Any first line containing "True" checks the box. A missing file or a failed read writes True
    ''' as the default. For an empty file, True is written and then immediately replaced by the
    ''' box's current state, because the save after the inner If runs in both of its branches.
    ''' </summary>
    Public Sub Read_Fast_start_param()
        Dim FreeFileNum As Integer
        Dim BaudLine As String
        Dim iPos As Integer
        Try
            If System.IO.File.Exists(csFast_start_param) = True Then
                FreeFileNum = FreeFile()
                FileOpen(FreeFileNum, csFast_start_param, OpenMode.Input)
                If FileLen(csFast_start_param) > 0 Then
                    BaudLine = LineInput(FreeFileNum)
                    iPos = BaudLine.IndexOf("True")
                    If iPos >= 0 Then
                        ChkFast_Start_Selected_Port.Checked = True
                    Else
                        ChkFast_Start_Selected_Port.Checked = False
                    End If
                    FileClose(FreeFileNum)
                Else
                    FileClose(FreeFileNum)
                    Call Save_Fast_start_param(True)
                End If
                Call Save_Fast_start_param(ChkFast_Start_Selected_Port.Checked)
            Else
                Call Save_Fast_start_param(True)
            End If

        Catch ex As Exception
            FileClose(FreeFileNum)
            Call Save_Fast_start_param(True)
        End Try

    End Sub

    ''' <summary>
    ''' Fits the form to the list: the bottom part plus the list's top plus item count times item
    ''' height plus 50, limited to the screen's working height. Example: four items of 16 px, a list
    ''' top of 60 and a bottom part of 80 give 80 + 60 + 114 = 254.
    ''' </summary>
    Public Sub Do_Auto_MeHeight()
        Dim PortListSize As Integer
        Dim ChlLSize As Integer
        Dim FormNewHeight As Integer
        PortListSize = Port_LIST.Items.Count
        ChlLSize = PortListSize * Port_LIST.ItemHeight + 50
        FormNewHeight = me_DownPartHeight + Port_LIST.Top + ChlLSize
        If FormNewHeight < scrH Then
            Me.Height = FormNewHeight
        Else
            Me.Height = scrH
        End If
    End Sub
End Class
