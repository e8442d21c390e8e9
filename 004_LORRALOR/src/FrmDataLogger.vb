Option Strict Off
Option Explicit On

''' <summary>
''' Main window of the data logger (Master_M_Form). Its Load gets the controller's port from the
''' port dialog and checks it with Is_LCIC_Port before the window opens; the dialog calls back
''' into the port members below. Then it reads the weight ("?") every sampling period, shows it,
''' writes it to the data log while logging and feeds the real-time graph while that is open.
''' </summary>
Public Class FrmDataLogger

    Public m_LCICPort As Integer
    Public MenuItem64(63) As MenuItem
    Public sCard_version As String = ""

    ' Data-logger parameters, kept as "name: value" lines in DataLoggerParameters.txt beside the
    ' program; the limits and defaults hold before any form is made.
    Private ReadOnly sDL_ParamNames() As String = {"TxtGraphMaxWgt_Text", "TxtGraphMinWgt_Text", "TxtSamplingRate_sec_Text", "TxtLog_MaxWgt_Text", "TxtLog_MinWgt_Text", "iSelectedRange", "sLog_Also_Temperature", "sTemperatureSumpFactor", "sGraphHeight4Win7"}
    Public TxtGraphMaxWgt_Text As String = "100", TxtGraphMaxWgt_Text_Def As String = "100", TxtGraphMaxWgt_Text_Min As String = "1", TxtGraphMaxWgt_Text_Max As String = "50000"
    Public TxtGraphMinWgt_Text As String = "0", TxtGraphMinWgt_Text_Def As String = "0", TxtGraphMinWgt_Text_Min As String = "-1000", TxtGraphMinWgt_Text_Max As String = "49999"
    Public TxtLog_MaxWgt_Text As String = "80", TxtLog_MaxWgt_Min As String = "-1000", TxtLog_MaxWgt_Max As String = "50000"
    Public TxtLog_MinWgt_Text As String = "20", TxtLog_MinWgt_Min As String = "-1000", TxtLog_MinWgt_Max As String = "50000"
    Public TxtSamplingRate_sec_Text As String = "0.1", TxtSamplingRate_sec_Text_Min As String = "0.02", TxtSamplingRate_sec_Text_Max As String = "3600"
    ''' <summary>'&lt;&lt;&lt;' in the data log: 1 = weight inside [R]Min..[R]Max, 2 = outside, 3 = never.</summary>
    Public iSelectedRange As Integer = 2
    Public sLog_Also_Temperature As String = "0", sTemperatureSumpFactor As String = "50", sTemperatureSumpFactor_Min As String = "1"
    ' The graph window's first height, that of its compact layout with a 55 px trace.
    Public sGraphHeight4Win7 As String = "230", sGraphHeight4Win7_Def As Integer = 230
    Public Flag_Correct_TemperaratureFactor, FlagDataLoggerParameters_Closing2 As Boolean
    Public iSamplingRate As Integer = 100
    Public sLastSampleValue As String = ""

    ' Logging, the real-time graph and its screenshot.
    Private Flag_Logging As Boolean
    Private sDataLogFile As String = ""
    Private fDLParameters As FrmDataLoggerParameters
    Private fGraph As frmGraph
    Private fLineAlgoritm As FrmLineAlgoritm
    Public GraphFormExistsFlag, Flag_Stop_RT_Graph As Boolean
    Public GraphCounter, GraphStartTime As Integer
    Private iGraphLogCopies As Integer
    Private rScreenShot As Rectangle
    Private Flag_ScreenShot_Done As Boolean
    Private ReadOnly mClock As Stopwatch = Stopwatch.StartNew()
    Private Const ciFastModeWgtSize As Integer = 200

    ''' <summary>
    ''' Repeats until the chosen port answers as LCIC-4CH. A port that does not is marked in
    ''' COMM_PortsNotLCIC_WIM, and the dialog waits for another choice.
    ''' </summary>
    Private Sub FrmDataLogger_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iPort As Integer
        m_CommPort = New COMport_DirectUSB
        Do
            iPort = F_SEL_PRT.Get_Port_NumberFromFile()
            If Is_LCIC_Port(iPort) Then Exit Do
            MessageBox.Show("This port is not connected to LCIC-4CH." & vbCr & "Select, please, another port", "Error", MessageBoxButtons.OK)
            F_SEL_PRT.COMM_PortsNotLCIC_WIM(iPort) = 1
            F_SEL_PRT.ShowPorts(0)
            F_SEL_PRT.btnUserAction.Text = "Click when disconnected"
            F_SEL_PRT.btnStart.Enabled = False
            F_SEL_PRT.ManualSelectedPort_flag = False
        Loop
        MasterForm_Flag = True
        F_SEL_PRT.Save_LastPort_Config(iPort)
        LbLShortPortName.Text = sShortPortName & ", BaudRate = " & iBaudRateCur
        F_SEL_PRT.Close()
        Read_Data_Logger_Parameters_From_file()
        TmrSampling.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the port at iBaudRateCur, 8N1, and sends "V" up to 3 times; True when a reply holds
    ''' an LCIC-4CH version, e.g. "LCIC-4CH-V3.128". The port stays open on success.
    ''' </summary>
    Public Function Is_LCIC_Port(ByVal port As Integer) As Boolean
        Dim iTry, iPos As Integer
        m_LCICPort = port
        Try
            m_CommPort.Close()
            m_CommPort.Open(port, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
        Catch ex As Exception
            Add_to_LogFile("Is_LCIC_Port(" & port & "): " & ex.Message)
            Return False
        End Try
        ' An RS-485 adapter port reaches the board of the address chosen after the scan.
        If sShortPortName.IndexOf("USB2SCI") >= 0 Then
            If F_SEL_RS485Address Is Nothing Then F_SEL_PRT.Scan_RS_485_Address()
            If ActivateNewAddress_New(iFirstRS485Address) <= 0 Then Return False
            F_SEL_RS485Address.Hide()
        End If
        For iTry = 1 To 3
            Try
                m_CommPort.ClearInputBuffer()
                m_CommPort.WriteCOM("V")
                Delay(10)
                m_CommPort.ReadCOM(20)
                iPos = m_CommPort.InputStreamString.IndexOf("LCIC-4CH-V")
                If iPos >= 0 Then
                    sCard_version = m_CommPort.InputStreamString.Substring(iPos).Trim()
                    Me.Text = "Data Logger, Controller-Version " & sCard_version
                    Return True
                End If
            Catch ex As Exception
                Add_to_LogFile("Is_LCIC_Port(" & port & "): " & ex.Message)
            End Try
        Next
        m_CommPort.Close()
        Return False
    End Function

    ''' <summary>
    ''' Opens the port at 115200 and reads what the device sends; True if anything came.
    ''' </summary>
    Public Function Listen_Comm_Port(ByVal port As Integer, ByRef FirstLCIC_WIM_response As String) As Boolean
        Try
            m_LCICPort = port
            iBaudRateCur = 115200
            m_CommPort.Close()
            m_CommPort.Open(port, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            m_CommPort.ReadCOM(50)
            FirstLCIC_WIM_response = m_CommPort.InputStreamString
            Return FirstLCIC_WIM_response <> ""
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ClosePort(ByVal port As Integer) As Boolean
        m_CommPort.Close()
        Return True
    End Function

    ''' <summary>
    ''' The port dialog's RS-485 scan: ":999" CR, then the replies of 500 ms. "RS232adr0" when one
    ''' board answers on a direct link ("00 OK"), the boards' "*&lt;address&gt;" CR list (shown in
    ''' the address window), "UserStoppedAddScan" after Stop, otherwise "".
    ''' </summary>
    Public Function AddressScan(ByVal NewAddress As Integer) As String
        Dim sReply As String
        Try
            m_CommPort.Close()
            m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            m_CommPort.WriteCOM(":999" & vbCr)
            Delay(500)
            sReply = m_CommPort.InputStreamString.Substring(0, m_CommPort.ReadCOM(500))
        Catch ex As Exception
            sReply = ""
        End Try
        If Flag_UserStoppedAddressScanning Then
            Flag_UserStoppedAddressScanning = False
            Return "UserStoppedAddScan"
        End If
        If sReply.IndexOf("00 OK") >= 0 Then
            SerialPortAddr0_FLag = True
            iFirstRS485Address = 0
            Return "RS232adr0"
        End If
        If sReply.IndexOf("*") < 0 Then Return ""
        F_SEL_RS485Address.AddressesScanning(sReply)
        Return sReply
    End Function

    ''' <summary>
    ''' One context-menu item "RS485-&gt;n" per address ticked in the address dialog, at
    ''' MenuItem64(n - 1); the current address is checked and disabled.
    ''' </summary>
    Public Sub CreateItemsForConMenu()
        Dim j As Integer
        iPrev_RS485Address = iFirstRS485Address
        For j = 0 To 63
            If F_SEL_RS485Address.ChkLstbxRS485Address.GetItemCheckState(j) = CheckState.Checked Then
                MenuItem64(j) = New MenuItem("RS485->" & j + 1)
                ContextMenuSelectAddress.MenuItems.Add(MenuItem64(j))
                MenuItem64(j).Enabled = (j + 1 <> iFirstRS485Address)
                MenuItem64(j).Checked = Not MenuItem64(j).Enabled
                AddHandler MenuItem64(j).Click, AddressOf SelectRS485address_Click
            End If
        Next
    End Sub

    ''' <summary>
    ''' "RS485-&gt;n" selects card n, which the logger reads from then on; its item is checked and
    ''' disabled, the previous card's enabled again. A card that does not answer leaves the card in use.
    ''' </summary>
    Private Sub SelectRS485address_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iAddress As Integer = CInt(CType(sender, MenuItem).Text.Substring("RS485->".Length))
        TmrSampling.Enabled = False
        If ActivateNewAddress_New(iAddress) <= 0 Then
            MessageBox.Show("No response from address " & iAddress & vbLf & vbCr & "Please select another address.", "Attention!!!", MessageBoxButtons.OK)
        Else
            MenuItem64(iPrev_RS485Address - 1).Enabled = True
            MenuItem64(iPrev_RS485Address - 1).Checked = False
            MenuItem64(iAddress - 1).Enabled = False
            MenuItem64(iAddress - 1).Checked = True
            iFirstRS485Address = iAddress
            iPrev_RS485Address = iAddress
        End If
        TmrSampling.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills the parameters from the file; a missing file is written with the defaults first.
    ''' False when the file cannot be read.
    ''' </summary>
    Public Function Read_Data_Logger_Parameters_From_file() As Boolean
        Dim iPos As Integer
        Try
            If Not IO.File.Exists(DL_ParamFile()) Then Save_Data_Logger_Parameters()
            For Each sLine As String In IO.File.ReadAllLines(DL_ParamFile())
                iPos = sLine.IndexOf(": ")
                If iPos > 0 AndAlso Array.IndexOf(sDL_ParamNames, sLine.Substring(0, iPos)) >= 0 Then
                    CallByName(Me, sLine.Substring(0, iPos), CallType.Let, sLine.Substring(iPos + 2))
                End If
            Next
        Catch ex As Exception
            Add_to_LogFile("Read_Data_Logger_Parameters_From_file: " & ex.Message)
            Return False
        End Try
        Set_Sampling_Rate()
        Return True
    End Function

    Public Sub Save_Data_Logger_Parameters()
        Dim sLines As New List(Of String)
        For Each sName As String In sDL_ParamNames
            sLines.Add(sName & ": " & CStr(CallByName(Me, sName, CallType.Get)))
        Next
        IO.File.WriteAllLines(DL_ParamFile(), sLines.ToArray())
        Set_Sampling_Rate()
    End Sub

    Private Function DL_ParamFile() As String
        Return IO.Path.Combine(Appldir, "DataLoggerParameters.txt")
    End Function

    Private Sub Set_Sampling_Rate()
        iSamplingRate = Math.Max(1, CInt(Val(TxtSamplingRate_sec_Text) * 1000))
        TmrSampling.Interval = iSamplingRate
    End Sub

    ''' <summary>
    ''' Sends "?" and returns the weight of the reply, e.g. "1.234500e+01" CR gives 12.345.
    ''' Throws "Read Error: Timeout error" when no full reply comes.
    ''' </summary>
    Public Function Read_Weight() As Single
        Dim sReply As String = ""
        m_CommPort.ClearInputBuffer()
        m_CommPort.WriteCOM("?")
        Do
            m_CommPort.ReadCOM(1)
            sReply &= m_CommPort.InputStreamString
        Loop Until sReply.EndsWith(vbCr)
        Return Val(sReply)
    End Function

    ''' <summary>
    ''' " &lt;&lt;&lt;" when the weight is inside (iSelectedRange 1) or outside (2) the range
    ''' [R]Min..[R]Max, both ends counting as inside; "" otherwise and always for 3.
    ''' </summary>
    Public Function Log_Mark(ByVal fWgt As Single) As String
        Dim bInside As Boolean = fWgt >= Val(TxtLog_MinWgt_Text) And fWgt <= Val(TxtLog_MaxWgt_Text)
        If (iSelectedRange = 1 And bInside) Or (iSelectedRange = 2 And Not bInside) Then Return " <<<"
        Return ""
    End Function

    ''' <summary>
    ''' One sample: shown in the weight panel, one line in the data log while logging, one point
    ''' on the graph while it is open.
    ''' </summary>
    Private Sub TmrSampling_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TmrSampling.Tick
        Dim fWgt As Single
        Try
            fWgt = Read_Weight()
        Catch ex As Exception
            LBLCurWgt.Text = "----"
            Exit Sub
        End Try
        sLastSampleValue = fWgt.ToString("0.###", Globalization.CultureInfo.InvariantCulture)
        LBLCurWgt.Text = sLastSampleValue
        If Flag_Logging Then IO.File.AppendAllText(sDataLogFile, Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & vbTab & sLastSampleValue & Log_Mark(fWgt) & vbCrLf)
        If GraphFormExistsFlag Then Do_Graph_Sample(fWgt)
    End Sub

    Private Sub MenuStartLogging_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStartLogging.Click
        sDataLogFile = IO.Path.Combine(Appldir, "DataLog_" & Now.ToString("yyyyMMdd_HHmmss") & ".txt")
        IO.File.WriteAllText(sDataLogFile, "Data Logger, Controller-Version " & sCard_version & ", weight (" & lblUnitNameWGT.Text & ") each " & TxtSamplingRate_sec_Text & " sec." & vbCrLf)
        Do_Logging(True)
    End Sub

    Private Sub MenuStopLogging_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStopLogging.Click
        Do_Logging(False)
    End Sub

    Private Sub Do_Logging(ByVal FT As Boolean)
        Flag_Logging = FT
        MenuStartLogging.Enabled = Not FT
        MenuStopLogging.Enabled = FT
        LbLLogState.Text = IIf(FT, "Logging to ", "Not logging, last log: ") & IO.Path.GetFileName(sDataLogFile)
    End Sub

    ''' <summary>The form hides when closed and re-enables this menu item.</summary>
    Private Sub MenuDataLoggerParam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDataLoggerParam.Click
        If fDLParameters Is Nothing Then fDLParameters = New FrmDataLoggerParameters
        MenuDataLoggerParam.Enabled = False
        fDLParameters.Show()
    End Sub

    ''' <summary>
    ''' Opens the graph below this window, at its width and down to the bottom of the screen (the
    ''' trace takes the added height); the graph's Closed undoes what is set here.
    ''' </summary>
    Private Sub MenuGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuGraph.Click
        If GraphFormExistsFlag Then
            fGraph.Activate()
            Exit Sub
        End If
        Flag_Stop_RT_Graph = False
        iGraphLogCopies = 0
        fGraph = New frmGraph
        fGraph.Show()
        fGraph.SetBounds(Left, Bottom, Width, Screen.PrimaryScreen.WorkingArea.Bottom - Bottom)
        Show_Hide_A2D(False)
        GraphFormExistsFlag = True
        Flag_Do_GraphTimer_ON = True
        fGraph.tmrGraph.Enabled = True
    End Sub

    Sub Show_Hide_A2D(ByVal FT As Boolean)
        PnlA2D.Visible = FT
    End Sub

    ''' <summary>
    ''' Answers a click on the graph's copy button, then, unless the graph is paused, adds the
    ''' sample scaled from txtMinRange..txtMaxRange to 0..OscGraph.Maximum (one pixel per sample).
    ''' Each time the trace has moved on by one more division of the time strip, a new time label
    ''' (0 s, counted up by the graph each second) is sorted in left of the labels already shown;
    ''' the right-hand slot holds the seconds shown at the right end (TxtMaxTime).
    ''' </summary>
    Private Sub Do_Graph_Sample(ByVal fWgt As Single)
        Dim fMin, fMax, fStep As Single
        If fGraph.CopyLogFileCounter <> iGraphLogCopies Then Do_Copy_LogFile()
        If Flag_Stop_RT_Graph Then
            If Not Flag_ScreenShot_Done Then Do_ScreenShot()
            Exit Sub
        End If
        Flag_ScreenShot_Done = False
        fMin = Val(fGraph.txtMinRange.Text)
        fMax = Val(fGraph.txtMaxRange.Text)
        fGraph.OscGraph.AddValue((fWgt - fMin) / (fMax - fMin) * fGraph.OscGraph.Maximum)
        GraphCounter += 1
        If fGraph.XscaleMax > 1 AndAlso fGraph.TimeX(0) < 0 Then
            fStep = fGraph.pctXscale.Width / fGraph.XscaleMax
            If Int(GraphCounter / fStep) > Int((GraphCounter - 1) / fStep) Then
                fGraph.TimeX(fGraph.XscaleMax) = Val(fGraph.TxtMaxTime.Text)
                fGraph.TimeX(0) = 0
                fGraph.Do_Sortiii()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the current data log to "&lt;log name&gt;_copy&lt;hhmmss&gt;.txt" and enables the graph's
    ''' copy button again.
    ''' </summary>
    Private Sub Do_Copy_LogFile()
        Dim sCopy As String
        iGraphLogCopies = fGraph.CopyLogFileCounter
        If IO.File.Exists(sDataLogFile) Then
            sCopy = IO.Path.ChangeExtension(sDataLogFile, Nothing) & "_copy" & Now.ToString("HHmmss") & ".txt"
            IO.File.Copy(sDataLogFile, sCopy, True)
            fGraph.LblErr_Msg.Text = "Log file copied: " & IO.Path.GetFileName(sCopy)
        Else
            fGraph.LblErr_Msg.Text = "No log file yet"
        End If
        fGraph.BtnCopyLogFile.Enabled = True
    End Sub

    ''' <summary>The graph window's bounds on the screen, taken after each of its resizes.</summary>
    Public Sub Do_iScreen_Shot_Size()
        If fGraph IsNot Nothing Then rScreenShot = fGraph.Bounds
    End Sub

    ''' <summary>Saves the paused graph window as Graph_&lt;date_time&gt;.png beside the program.</summary>
    Private Sub Do_ScreenShot()
        Dim sFile As String = IO.Path.Combine(Appldir, "Graph_" & Now.ToString("yyyyMMdd_HHmmss") & ".png")
        Flag_ScreenShot_Done = True
        Try
            Using bmp As New Bitmap(rScreenShot.Width, rScreenShot.Height), g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(rScreenShot.Location, Point.Empty, rScreenShot.Size)
                bmp.Save(sFile, Imaging.ImageFormat.Png)
            End Using
            fGraph.LblErr_Msg.Text = "Paused, screenshot: " & IO.Path.GetFileName(sFile)
        Catch ex As Exception
            fGraph.LblErr_Msg.Text = "Paused"
            Add_to_LogFile("Do_ScreenShot: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Milliseconds since the program started.</summary>
    Public Function GetTickCount_Ext() As Integer
        Return CInt(mClock.ElapsedMilliseconds)
    End Function

    ''' <summary>
    ''' Reads a burst of ciFastModeWgtSize weights into fFastModeWgt(1..) and opens the final-weight
    ''' estimate on it.
    ''' </summary>
    Private Sub MenuFinalWeight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFinalWeight.Click
        Dim i As Integer
        ReDim fFastModeWgt(ciFastModeWgtSize)
        Try
            For i = 1 To ciFastModeWgtSize
                fFastModeWgt(i) = Read_Weight()
            Next
        Catch ex As Exception
            MessageBox.Show("No weight from the controller: " & ex.Message, "Final Weight")
            Exit Sub
        End Try
        iFastModeWgtSize = ciFastModeWgtSize
        If fLineAlgoritm IsNot Nothing Then fLineAlgoritm.Close()
        fLineAlgoritm = New FrmLineAlgoritm
        fLineAlgoritm.Show()
        ' Mono raises no Activated here, so the form's max, min and threshold are filled now.
        fLineAlgoritm.Init_FastModeWgt()
    End Sub

End Class
