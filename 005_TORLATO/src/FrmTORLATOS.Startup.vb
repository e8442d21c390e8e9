' Startup for the settings form: the first Activated event hides the form behind the zast splash
' screen and picks the driver type. It then loops over ports chosen through F_SEL_PRT until one
' answers Is_LCIC_Port. It then waits for the user on the splash, settles the channel, parses the
' card version and builds the parameter groups for that card type. Last come the board parameter
' reads and the lock state, and then the form is shown. Driver_TYPE is copied into
' m_CommPort.sPortType, which the probing helpers CheckForPorts and IsPortAvailable branch on to
' choose COM numbering or USB serial numbers.
Option Strict Off
Option Explicit On
Imports NineRays.Win.Widgets

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the full startup sequence once. Passing True for zast_Flag_GoTo_Cont lets the splash
    ''' wait loop end after a single pass instead of waiting for the user. The order matters: the
    ''' port must be found before the card version is read, and that version decides which parameter
    ''' groups and collections are built.
    ''' </summary>
    Private Sub FrmLCIC_WIM_FILTERS__Activated(ByVal zast_Flag_GoTo_Cont As Boolean)
        Dim b As Boolean
        Dim i, q, j As Integer, sX, sOS, sn As String


        Dim Zero_str As String

        Flag_Read_SpeedCorrFactorTable = False

        ' Relative marker file; once it exists, a missing USB driver no longer triggers the driver
        ' prompt below.
        sOS = "..\UseSerialPortOnly.txt"

        DeleteFile(sFileSortOpen)
        LbLFilter.Text = Messages.LbLFilter_Txt

        LblMinTimeOnScaleMs.Text = Messages.sMinTimeMS_onScale_Text
        LbLMaxTimeBTW_LR.Text = Messages.sMaxTimeBTW_LR_Text


        LbL_UnitMaxTimeBTW_LR.Text = Messages.LbLUnitStartUp_ms_Txt
        LbL_UnitMinTimeOnScaleMs.Text = Messages.LbLUnitStartUp_ms_Txt


        Locate_ZeroResetParam()


        iA2DFile = FreeFile()


        btnShowStaticModeParam.Text = Messages.sbtnShowStaticModeParam


        ' OpenMode.Output truncates the A2D file, so every start begins it afresh with the "Start
        ' Settings" line.
        FileOpen(iA2DFile, sA2DFile, OpenMode.Output)


        PrintLine(iA2DFile, "Start Settings")
        FileClose(iA2DFile)


        ' Element 0 of GetCommandLineArgs is the program itself, so only a Length above 1 means a
        ' real argument was passed, and only the first is compared with Do_DefaultParam.
        sArrExternParams = System.Environment.GetCommandLineArgs()

        ShowHideSecretParams(True)
        btnMore.Text = Messages.btnMoreMore


        sOld_Value_flag(giCurChan) = False

        ' Right-aligns the manual zero group with the auto zero group: with AutoZero at Left 10
        ' and Width 300 and ManualZero Width 200, ManualZero.Left becomes 110.
        GrManualZero.Left = GrAutoZero.Left + GrAutoZero.Width - GrManualZero.Width
        LbLCloseManualZero.Left = GrManualZero.Width - LbLCloseManualZero.Width
        GrManualZero.Visible = False
        GrAutoZero.Visible = True


        toolTip_Big.SetToolTip(RB_Fixed, TooltipsSettings.gTipFixedMinMaxZeroLimits)
        toolTip_Big.SetToolTip(RB_Floating, TooltipsSettings.gTipFloatingMinMaxZeroLimits)
        toolTip_Big.SetToolTip(RB_SemiFloating, TooltipsSettings.gTipSemiFloatingMinMaxZeroLimits)

        If sArrExternParams.Length > 1 Then
            sExternParam = sArrExternParams(1)

            If sExternParam = Do_DefaultParam Then Flag_Do_DefaultParam = True
        End If


        sX = "asdfg"
        Add_to_LogFile("S_Activated: 1")
        Me.Visible = False
        zast.Show()
        zast.Refresh()

        zast.ProgressBar1.Visible = True

        zast.ProgressBar1.Value = 3
        Add_to_LogFile("S_Activated: 2")

        ' Set before any waiting or dialogs, so Activated events raised by the splash and the
        ' channel dialog return at once from the handler below.
        Activated_form_Flag = True
        toolTip1 = New ToolTip()


        toolTip1.AutoPopDelay = cSR5000
        toolTip1.InitialDelay = 100
        toolTip1.ReshowDelay = 50
        Flag_Open_ButtonWCF = False
        Me.Visible = False

        ' Driver detection runs only when GetOSVersion reports "WinXP"; every other system goes
        ' straight to the serial port path.
        sn = GetOSVersion()
        If sn = "WinXP" Then
            Driver_TYPE = GetLCIC_Driver_Type()
        Else
            Driver_TYPE = "COM"
        End If




        ' "USB" loads the device serial numbers that IsPortAvailable selects by; "COM" needs
        ' nothing. Any other result (GetLCIC_Driver_Type returns "NONE") asks the user unless the
        ' marker file exists. "Yes" switches to COM and writes the marker, and "No" ends the
        ' application.
        Select Case Driver_TYPE
            Case "USB"
                GetUSB_Serial_Numbers()
            Case "COM"
            Case Else


                Dim iQuestion As DialogResult


                If Not System.IO.File.Exists(sOS) Then

                    iQuestion = MessageBox.Show( _
                              "LCIC driver is not installed." & vbCrLf & _
                                                   "In this case you can't use a USB port to communicate LCIC-4CH with PC." & vbCrLf & _
                                                   "Options:" & vbCrLf & _
                                                   "        Visit our site: http://www.vendor.example to read manual how to install LCIC driver." & vbCrLf & _
                                                   "        Click 'Yes' if you want to use Serial Communicatons Port only." & vbCrLf & _
                                                   "        Click 'No' to terminate the application.", _
                             CommonMessages.cAttention _
                             , MessageBoxButtons.YesNo _
                             , MessageBoxIcon.Information _
                             , MessageBoxDefaultButton.Button2 _
                            )


                    If iQuestion = Windows.Forms.DialogResult.No Then
                        m_CommPort.Close()
                        Do_End_Application()
                    Else
                        Driver_TYPE = "COM"


                        q = FreeFile()
                        FileOpen(q, sOS, OpenMode.Output)
                        PrintLine(q, "UseSerialPortOnly")
                        FileClose(q)
                    End If
                Else
                    Driver_TYPE = "COM"

                End If
        End Select

        InitSetingsForm()
        m_CommPort.sPortType = Driver_TYPE


        If Virtual_LCIC_Flag Then
            Me.Visible = False
        Else
        End If
        iFirstRS485Address = 9999

        i = cN11_Time
        Add_to_LogFile("S_Activated: 3")
Loop_All_PORTS:

        ' Keeps asking F_SEL_PRT for a port until one answers as a board. A refused port is
        ' flagged in COMM_PortsNotLCIC_WIM, the list is redrawn with Start disabled, and the loop
        ' repeats. A number outside 1–255 skips the whole block.
        i = F_SEL_PRT.Get_Port_NumberFromFile()

        If i >= 1 And i <= 255 Then
            m_CommPort.Port = i
            Add_to_LogFile("S_Activated: 4")
            Do_OUTPUT_OFF(7)
            If iFirstRS485Address = 999 Then

                m_LCICPort = i
                F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                GoTo Loop_All_PORTS
            ElseIf F_SEL_RS485Address Is Nothing Then
            Else
                F_SEL_RS485Address.Hide()
            End If
            Add_to_LogFile("S_Activated: 5")

            If Is_LCIC_Port(i) Then
                Add_to_LogFile("S_Activated: 6")
                Master_M_Form_Flag = True
                m_LCICPort = i
                F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
            Else
                ParamLockPW.Update_PW_Timeout()
                MessageBox.Show(CommonMessages.sPortIsNotConnected2Card & vbCr & CommonMessages.SelectAnotherPort, CommonMessages.sError, MessageBoxButtons.OK)
                ParamLockPW.Update_PW_Timeout()

                F_SEL_PRT.COMM_PortsNotLCIC_WIM(i) = 1
                F_SEL_PRT.ShowPorts(0)

                F_SEL_PRT.btnUserAction.Text = CommonMessages.cClick_when_Disconnected

                F_SEL_PRT.btnStart.Enabled = False

                F_SEL_PRT.ManualSelectedPort_flag = False
                GoTo Loop_All_PORTS
            End If
        Else
        End If


        BackCalibUnit()


        ReadDateTimeCalibFor2Channels()


        ' q is fixed at 1, so the splash wait and channel selection below always run.
        q = 1

        zast.Flag_GoTo_Cont = zast_Flag_GoTo_Cont

        If q = 1 Then


            ' Pumps window messages so the splash timer and its click handler can run; the loop
            ' ends only when zast.Flag_GoTo_Cont turns True.
            Do

                Application.DoEvents()
                If zast.TimerCounter > 1 Then
                    zast.LBLClick.Text = Messages.zast_LBLClick_Text1
                End If

            Loop Until zast.Flag_GoTo_Cont

            ' Zero means no channel has been chosen yet, so the user is asked. Otherwise the
            ' stored channel is reused, which keeps a channel change from prompting again.
            If iFlag_Channel_Changed = 0 Then
                Dim frm As FrmSelectChannel = New FrmSelectChannel
                frm.Text = Messages.sFrmSelectChannel
                frm.ShowDialog()
                ' Mono leaves the other windows disabled when a modal dialog hides itself instead of closing.
                Me.Enabled = True : zast.Enabled = True : F_SEL_PRT.Enabled = True
                frm.BringToFront()
                ' The channel is read from the dialog object after ShowDialog returns, so the
                ' dialog only needs to hide itself.
                giCurChan = frm.SelectedChannel
                iFlag_Channel_Changed = giCurChan
            Else
                giCurChan = iFlag_Channel_Changed

            End If
            LbLChannel.Visible = True
            zast.LBLClick.Text = Messages.zast_LBLClick_Text2.Replace("XXXXX", giCurChan)
            zast.LBLClick.Refresh()
            zast.LBLClick.Visible = True

            zast.BringToFront()

        Else
        End If


        DLED_WGT.Text = StartWeight

        F_SEL_PRT.Top = 0


        F_SEL_PRT.Left = 480


        LbLBaudRate.Text = CStr(iBaudRateCur)


        LbLShortPortName.Text = sShortPortName


        If sShortPortName.IndexOf("USB port COM") >= 0 Then
        End If
        Add_to_LogFile("S_Activated: 8")
        ' With no version text, control returns to the port loop to find a board again.
        If sCard_version Is Nothing Then
            GoTo Loop_All_PORTS
        End If


        j = sCard_version.IndexOf(ChrW(13))
        j = sCard_version.IndexOf("-4CH-V")
        Add_to_LogFile("S_Activated: 9")
        ' "-4CH-V" must be found at index 4 or later. The four characters starting at index 10 are
        ' then converted to fCard_version. Any other text ends the application after the message.
        If j >= 4 Then
            sn = sCard_version.Substring(10, 4)
            fCard_version = System.Convert.ToSingle(sn)
        Else
            MessageBox.Show( _
          "This application does not support this controller." & vbCrLf & "The application will terminate." _
                              , CommonMessages.cAttention, MessageBoxButtons.OK _
                              , MessageBoxIcon.Information _
                             )
            Do_End_Application()
        End If

        ' The first cN11_Time characters of the version text form the card type code that the
        ' Select Case below matches.
        gsSelsCard_version = sCard_version.Substring(0, cN11_Time)

        Init_ReadAfterSave_Flag(1)


        Add_to_LogFile("S_Activated: 10 " & gsSelsCard_version)
        ParamLockPW.FLag_Version_Before_Param_Locked = False

        Select Case gsSelsCard_version

            Case gc1FILL_Card_version1
                Set_Gr_FILLParam()
                BtnOutput4____Click()


            Case gc2COW_Card_version2
                Set_Gr_CowParam()

            Case gc3WIM_Card_version3
                ' More is offered only for extended versions strictly between 3127 and cSR4000.
                ' Versions above cSR3000 up to and including 3114 hide the start-by-reset option.
                btnMore.Visible = iCard_version_EX > 3127 And iCard_version_EX < cSR4000
                If iCard_version_EX > cSR3000 And iCard_version_EX <= 3114 Then
                    ChkWiMmodeStartByReset.Visible = False
                    ParamLockPW.FLag_Version_Before_Param_Locked = True
                Else
                    ChkWiMmodeStartByReset.Visible = True
                End If

                Set_Gr_WimParam()

                Read_CorrectionFactorTableAll()

            Case gc4CATCH_Card_version4
                Set_Gr_CXH_W_Param("CAW-Info")
            Case gc5CHECK_Card_version5
                Set_Gr_CXH_W_Param("CHW-Info")
            Case gc6CATCH_Card_version6
                Set_Gr_CATCH_W_WAM_Param()
            Case gc7SORT_Card_version7
                Set_Gr_New_SORT_W_WAM_Param()
            Case "8"
                Set_Gr_LIW_Param()
            Case "9"
                Set_Gr_FLW_W_Param("FLW-Info")
        End Select

        ' Whatever a card branch set above, the lock flag is recomputed here from Get_Lock_Flag
        ' for the extended version.
        ParamLockPW.FLag_Version_Before_Param_Locked = Not ParamLockPW.Get_Lock_Flag(iCard_version_EX)


        txtRS485address.Top = LbLRS485addressName.Top + LbLRS485addressName.Height - txtRS485address.Height

        Add_to_LogFile("S_Activated: 11")


        Read_Param_from_Board()


        InitToolTipInstructions4ALL_mode()
        Add_to_LogFile("S_Activated: 12")


        InitZeroResetParam()


        Do_High_Speed_LCIC_WIM_Command("x", Zero_str)


        LbLWeight.Left = DLED_WGT.Left

        LbLWeight.Width = DLED_WGT.Width

        ' The control collections are built only after the board parameters are read and the
        ' card-specific groups are set up.
        Create_Coll_Common()
        Create_Coll_Wim()

        Create_Coll_FILL()
        Create_Coll()
        Add_to_LogFile("S_Activated: 13")
        Are_data_Invalid()
        Add_to_LogFile("S_Activated: 14")

        Do_FillingBy()

        Add_to_LogFile("S_Activated: 15")

        ' FILL cards replay the auto correction click so that dependent controls match the value
        ' just read.
        If gsSelsCard_version = gc1FILL_Card_version1 Then
            ChkAutoCorrection__Click()
        End If


        Me.Top = 0
        Me.Left = 0
        Add_to_LogFile("S_Activated: 16")
        Do_Menu_Text_SCI_port_SR()


        btnUnReDo.Enabled = False


        ' The form becomes visible only after every read and layout step, and then the splash is
        ' hidden.
        Me.Visible = True


        zast.Hide()
        Add_to_LogFile("S_Activated: 17")
        ' Closing the port selection form happens with MasterForm_Flag set; any exception it
        ' raises goes to DoStop.
        Try
            MasterForm_Flag = True
            F_SEL_PRT.Close()
        Catch ex As Exception
            DoStop()
        End Try

        Me.Focus()


        If Me.Width > lblErrMessage.Width Then
            ' Centres the error label: a form 800 wide with a label 600 wide gives Left 100, and
            ' the progress bar takes the same position and width.
            lblErrMessage.Left = 0.5 * (Me.Width - lblErrMessage.Width)

            ProgressBar1.Left = lblErrMessage.Left
            ProgressBar1.Width = lblErrMessage.Width
        Else

        End If


        A2D_WGT_Flag = True
        Activated_form_End_Flag = True

        iStabilization_Start_Timeout = 0

        ' Cleared for the current channel at the start of this routine and set again only once
        ' startup has finished.
        sOld_Value_flag(giCurChan) = True


        Add_to_LogFile("S_Activated: 18")
        DeleteFile(cSave_Board_SORT_RANGE_Flag_txt)
        Add_to_LogFile("S_Activated: 19")

        LbLTimeoutMessage.Width = lblErrMessage.Width
        ' Places the timeout message one label height above the error label, at the same left edge
        ' and width.
        LbLTimeoutMessage.Top = lblErrMessage.Top - lblErrMessage.Height
        LbLTimeoutMessage.Left = lblErrMessage.Left

        ' The board's lock word ("P" on the open port) decides: another word asks for the password.
        ' Boards older than the lock are open; a password still counting down is kept over a
        ' channel change.
        If ParamLockPW.FLag_Version_Before_Param_Locked Then
            ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True
        ElseIf ParamLockPW.iPARAM_LOCK_Status <> 2 Then
            OpenPort(m_LCICPort, iBaudRateCur)
            Get_ParamLock_Status()
        End If
        ' Text boxes are editable only when the lock check leaves the correct-password flag set.
        Do_txt_enabled(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)

        Flag_Open_ButtonWCF = True
        ReadSampRate()


        toolTip_Big.SetToolTip(GrMinMaxLimitationType, TooltipsSettings.gTipEnabledMinMaxZeroLimits)
        toolTip_Big.SetToolTip(RB_Fixed, TooltipsSettings.gTipFixedMinMaxZeroLimits)
        toolTip_Big.SetToolTip(RB_Floating, TooltipsSettings.gTipFloatingMinMaxZeroLimits)
        toolTip_Big.SetToolTip(RB_SemiFloating, TooltipsSettings.gTipSemiFloatingMinMaxZeroLimits)

        ' A threshold read back as "-1" is treated as corrupt: the box is emptied, the user is
        ' warned and focus is moved there for a new value.
        If txtThreshold.Text = "-1" Then

            txtThreshold.Tag = ""
            txtThreshold.Text = ""

            Dim ssMessage As String

            ssMessage = Messages.sThresholdIscorrupt_Txt1
            ssMessage = ssMessage & vbNewLine & Messages.sThresholdIscorrupt_Txt2
            MessageBox.Show(ssMessage, CommonMessages.cAttention, MessageBoxButtons.OK)
            txtThreshold.Focus()

        End If
        SetChannel(giCurChan)

        LbLChannel.Left = LbLA2DPoints.Left
        LbLChannel.Top = DLED_WGT.Top

        LbLChannel.Width = LbLA2DPoints.Width
        ' The channel label fills the space from the top of the LED display down to the A2D points
        ' label, at the same width.
        LbLChannel.Height = DLED_WGT.Height - LbLA2DPoints.Height

        LbLChannel.Text = Messages.LbLChannel_Text.Replace("XXXXX", giCurChan)

        bFlag_Channel_Was_Changed_By_CTRL_N = False

        do_A2D_WGT()
    End Sub


    Private Sub FrmLCIC_WIM_FILTERS_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Only the first activation runs startup; the flag is set inside the startup routine, so
        ' returning to the window later does nothing.
        If Activated_form_Flag Then
            Exit Sub
        End If

        Dim bArr As Boolean

        bArr = IsWeightWithResolution(11, 2)

        FrmLCIC_WIM_FILTERS__Activated(False)

    End Sub

    ''' <summary>
    ''' Fills Serial_Number from index 0 with one entry per device counted into NumDevs. SN and
    ''' Description are first padded with 256 underscores so they have room for the text returned by
    ''' each device detail call.
    ''' </summary>
    Private Sub GetUSB_Serial_Numbers()
        Dim iDev, loc_id As Integer
        Dim DevType, DevID, FT_Handle As Integer
        Dim SN, Description As String
        Dim FFlag As Integer
        Dim ret As Integer
        Dim FFIx As Integer

        For FFIx = 1 To 256
            SN = SN & "_"
        Next
        Description = SN
        ret = COMport_DirectUSB.FT_CreateDeviceInfoList(NumDevs)
        For iDev = 0 To (NumDevs - 1)
            ret = COMport_DirectUSB.FT_GetDeviceInfoDetail(iDev, FFlag, DevType, DevID, loc_id, SN, Description, FT_Handle)
            Serial_Number(iDev) = SN
        Next

    End Sub


    ''' <summary>
    ''' Builds a 255-character buffer for GetWindowsDirectory and cuts the result at the first NUL.
    ''' If no NUL is found, IndexOf gives -1 and Substring throws. The catch shows "Stop 1" and ends
    ''' the process.
    ''' </summary>
    Private Function GetLCIC_Driver_Type() As String

        Dim ssWinDirPath, sResultXP As String
        Dim iBufferSize As Integer

        Try

            Dim Legt As Integer
            Dim iPathLength As Integer
            Dim s_DirToDriver2K As String
            Dim s_DirToDriverXP As String

            For Legt = 1 To 255
                ssWinDirPath = ssWinDirPath + "0"
            Next

            iBufferSize = ssWinDirPath.Length
            GetWindowsDirectory(ssWinDirPath, iBufferSize)

            Legt = ssWinDirPath.IndexOf(ChrW(0))

            ssWinDirPath = ssWinDirPath.Substring(0, Legt)

            iPathLength = ssWinDirPath.Length

            s_DirToDriver2K = ssWinDirPath & "\System32\Drivers\FTSER2K.SYS"
            s_DirToDriverXP = ssWinDirPath & "\System32\Drivers\FTD2XX.SYS"

            ' FTSER2K.SYS yields "COM", else FTD2XX.SYS "USB", otherwise "NONE".
            If System.IO.File.Exists(s_DirToDriver2K) Then

                ' The VCP case also appends the detected driver text to the form title.
                Detected_Driver = " (detected: VCP (Virtual COM Port) Driver)"
                Me.Text = Me.Text & Detected_Driver
                sResultXP = "COM"

            ElseIf System.IO.File.Exists(s_DirToDriverXP) Then
                sResultXP = "USB"
            Else
                sResultXP = "NONE"
            End If


        Catch ex As Exception
            sCurrentStopMessage = "Stop 1"
            MessageBox.Show(sCurrentStopMessage, "Critical error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try

        Return sResultXP


    End Function


    ''' <summary>
    ''' Tries the remembered port first and returns True at once if a board answers there. With no
    ''' remembered port it rebuilds the port list; otherwise it scans the existing list up to that
    ''' port. If no board is found anywhere, the message is shown and the process ends.
    ''' </summary>
    Private Function Init_Ports() As Boolean
        Dim bOKInit As Boolean

        Dim iQuestion As DialogResult

        If Last_LCIC_Port > 0 Then
            RealMaxNumberOfPorts = Last_LCIC_Port
            If Is_LCIC_Port(RealMaxNumberOfPorts) Then
                m_IsLCICFound = True
                m_LCICPort = RealMaxNumberOfPorts
                Virtual_LCIC_Flag = False
                bOKInit = True
                GoTo ExitInit_Ports
            End If

        Else
            CheckForPorts()

        End If

        If LCIC_WIM_is_detected() Then
            Virtual_LCIC_Flag = False
            bOKInit = True
        Else

            Virtual_LCIC_Flag = True
            iQuestion = MessageBox.Show("No free LCIC detected." & vbCrLf & "Possibly controller in use by another application or none is connected.", CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End

            If iQuestion = Windows.Forms.DialogResult.No Then
                m_CommPort.Close()
                End
            Else
                Virtual_LCIC_Flag = True
                Me.Text = "LCIC-4CH-SETTINGS (DEMO-MODE)"
                bOKInit = False
            End If
        End If

ExitInit_Ports:
        Return bOKInit

    End Function


    ''' <summary>
    ''' Lists cMaxNumberOfPorts COM entries or NumDevs USB entries, then checks those that open.
    ''' RealMaxNumberOfPorts ends as the highest index that opened: with ports 1 and 3 free out of
    ''' 4, items 0 and 2 are checked and the value is 3.
    ''' </summary>
    Private Sub CheckForPorts()
        Dim itmHotFix As Integer
        Dim itmIndex As Integer

        If m_CommPort.sPortType = "COM" Then
            itmHotFix = cMaxNumberOfPorts
            PortType = "COM"
        Else
            itmHotFix = NumDevs
            PortType = "USB"
        End If

        For itmIndex = 1 To itmHotFix
            clstPorts.Items.Add(PortType & CStr(itmIndex), False)
            Application.DoEvents()
        Next

        For itmIndex = 1 To itmHotFix
            If IsPortAvailable(itmIndex) Then
                clstPorts.SetItemChecked(itmIndex - 1, True)
                RealMaxNumberOfPorts = itmIndex
            Else
                ' Here we make sure that "invalid" ports like COM2 and COM4 are unchecked.
                clstPorts.SetItemChecked(itmIndex - 1, False)
            End If
        Next

    End Sub

    ' return true if selected COMport is available and can be opened
    Private Function IsPortAvailable(ByVal ComPort As Integer) As Boolean
        Try

            If m_CommPort.sPortType = "COM" Then
                ' Opens at the current baud rate, 8 data bits, no parity and 1 stop bit, then
                ' closes again straight away. A successful open is the whole availability test.
                m_CommPort.Open(ComPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            Else
                ' USB ports are numbered from 1, but Serial_Number is filled from index 0, hence
                ' ComPort - 1.
                m_CommPort.SerialNumber = Serial_Number(ComPort - 1)
                m_CommPort.Open(ComPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            End If
            m_CommPort.Close()
            Return True

        Catch e As Exception
            ' catch all exceptions and return False to indicate
            ' that the Com port is not available
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tests every checked list entry up to RealMaxNumberOfPorts. A later match overwrites
    ''' m_LCICPort, so the highest-numbered answering port wins. m_IsLCICFound is never cleared
    ''' here, so a True set earlier is returned as well.
    ''' </summary>
    Private Function LCIC_WIM_is_detected() As Boolean
        Dim itmIndex As Integer

        For itmIndex = 0 To RealMaxNumberOfPorts - 1
            If clstPorts.GetItemChecked(itmIndex) Then
                If IsPortAvailable(itmIndex + 1) Then
                    If Is_LCIC_Port(itmIndex + 1) Then
                        m_IsLCICFound = True
                        m_LCICPort = itmIndex + 1
                    Else
                    End If
                End If
            End If
        Next

        Return m_IsLCICFound
    End Function

End Class
