Option Strict Off
Option Explicit On

''' <summary>
''' Globals of the programs that open the port dialog. The dialog and the programs share these:
''' each is one variable, reached unqualified or as GlobalConsts.X.
''' </summary>
Public Module GlobalConsts

    ''' <summary>The running program's main window; reached late-bound.</summary>
    Public Master_M_Form As Object
    Public F_SEL_PRT As frmInitLCICPort
    Public F_SEL_RS485Address As FrmRS485Address
    Public m_CommPort As COMport_DirectUSB
    Public MasterForm_Flag As Boolean

    ' Port chosen in the dialog, its short caption ("USB port COM7") and the PC baud rate.
    Public gSelectedPort As Integer
    Public iBaudRateCur As Integer = 115200
    Public sShortPortName As String = ""
    Public sShortPortNameLeftPart As String = ""
    Public sShortPortName_defined_Flag As Boolean

    ' RS-485 address scan and selection; 999 = no address chosen.
    Public gsAddressScanString As String = ""
    Public iFirstRS485Address As Integer = 999
    Public iPrev_RS485Address As Integer
    Public sFirstRS485Address As String = ""
    Public giMaximalAddress As Integer = 64
    Public giTotal_NumberOfBoards As Integer
    Public TotalAddressNumberMax As Integer
    Public gGood_baudrate As Boolean
    Public New_Baudrate_Index As Integer
    Public SelectAddress_Flag As Boolean
    Public Flag_UserStoppedAddressScanning As Boolean
    Public iAutoContinuationStart As Integer
    Public iAutoContinuationLimit As Integer = 10000
    Public ColUnchecked As Color = SystemColors.Control
    Public ColChecked_And_Not_Detected As Color = Color.LightCoral
    Public ColChecked_And_Detected As Color = Color.LightGreen

    ' Program state the programs share: the splash of 003 and 005 and its OK, the driver ("COM",
    ' "USB", "NONE"), the card's version from its "V" reply (e.g. "V3.128"), the addresses found.
    Public zast As frmWelcome
    Public Zast_Close_Flag As Boolean
    Public Driver_TYPE As String = "COM"
    Public Virtual_LCIC_Flag As Boolean
    Public s4CH_BoardVersionPoint As String = ""
    Public sCurrentStopMessage As String = ""
    ''' <summary>1 = a busy controller ends the program when the user answers No; 0 = ignore.</summary>
    Public iEnd1_or_Ignore0 As Integer = 1
    Public TotalAddressNumber, iDefault_Active_Address As Integer
    Public SerialPortAddr0_FLag, New_address_Flag, Caption_defined_Flag As Boolean
    Public CurrentChannelCaption As String = ""
    Public Full_Library_Dir_name As String = CurDir() & "\Library"
    ''' <summary>The local decimal symbol; the board always sends ".".</summary>
    Public DecSym As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

    ' Register commands per channel 0..4 ("R1002" CR ...), filled by the program's Init_Calib_Name_R_Command.
    Public sA2_Unit_CH(4), sR2_Unit_CH(4), sW2_Unit_CH(4), sA3_TotalLoadCellCap_CH(4), sR3_TotalLoadCellCap_CH(4), sW3_TotalLoadCellCap_CH(4) As String
    Public sA4_MaximumLoad_CH(4), sR4_MaximumLoad_CH(4), sW4_MaximumLoad_CH(4), sA5_Resolution_CH(4), sR5_Resolution_CH(4), sW5_Resolution_CH(4) As String
    Public sR6_Zero_A2D_CH(4), sW6_Zero_A2D_CH(4), sA7_Gain_CH(4), sR7_Gain_CH(4), sW7_Gain_CH(4), sA8_Date_CH(4), sR8_Date_CH(4), sW8_Date_CH(4) As String
    Public sA9_CalibNumber_CH(4), sR9_CalibNumber_CH(4), sW9_CalibNumber_CH(4), sA11_Time_CH(4), sR11_Time_CH(4), sW11_Time_CH(4) As String

    ''' <summary>The board's resolution steps by index 0 to 17 (Init_Resolution): 0.0001, 0.0002, 0.0005 … 50.</summary>
    Public ResolutionCalib(17) As String
    Public LastResolutionIndex As Integer = 17

    ' Data logger: graph timer gate, running min/max of readings, load-cell capacity, fast-mode burst.
    Public Flag_Do_GraphTimer_ON As Boolean
    Public LCurMax, LCurMin, LNextMax, LNextMin, LGlobMaxReading, LGlobMinReading As Long
    Public fMaximumLoad As Single
    Public fFastModeWgt() As Single
    Public iFastModeWgtSize As Integer

    Public Appldir As String = Application.StartupPath
    Public sFileNameLog As String = "LogFile.txt"

    ''' <summary>
    ''' Marks a branch that should not happen: it is logged and the program goes on.
    ''' </summary>
    Public Sub DoStop()
        Add_to_LogFile("DoStop in " & New StackFrame(1).GetMethod().Name)
    End Sub

    ''' <summary>
    ''' Waits ms milliseconds and keeps the windows answering meanwhile.
    ''' </summary>
    Public Sub Delay(ByVal ms As Integer)
        Dim iStart As Integer = Environment.TickCount
        Do While Environment.TickCount - iStart < ms
            Application.DoEvents()
            Threading.Thread.Sleep(1)
        Loop
    End Sub

    Public Function GetTickCount() As Integer
        Return Environment.TickCount
    End Function

    ''' <summary>
    ''' True for a plain number with "." as the decimal point, e.g. "-12.5"; False for "1,5", "", Nothing.
    ''' </summary>
    Public Function IsNumeric2(ByVal s As String) As Boolean
        Dim d As Double
        Return Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)
    End Function

    Public Sub Add_to_LogFile(ByVal sLine As String)
        IO.File.AppendAllText(IO.Path.Combine(Appldir, sFileNameLog), sLine & vbCrLf)
    End Sub

    ''' <summary>
    ''' Closes the controller's port and ends the program.
    ''' </summary>
    Public Sub Do_End_Application()
        If m_CommPort IsNot Nothing Then m_CommPort.Close()
        End
    End Sub

    Public Sub Init_Resolution()
        Dim s() As String = {"1", "2", "5"}
        For i As Integer = 0 To LastResolutionIndex
            ResolutionCalib(i) = (CDec(s(i Mod 3)) * CDec(10 ^ (i \ 3 - 4))).ToString(Globalization.CultureInfo.InvariantCulture)
        Next
    End Sub

    ''' <summary>The index of the resolution step fRes, e.g. 0.5 gives 11; -1 when it is no step.</summary>
    Public Function Get_Resolution_Index(ByVal fRes As Single) As Integer
        For i As Integer = 0 To LastResolutionIndex
            If Math.Abs(Val(ResolutionCalib(i)) - fRes) < 0.00001 Then Return i
        Next
        Return -1
    End Function

    Public Sub Beep(ByVal iFreq As Integer, ByVal iMs As Integer)
        Console.Beep(iFreq, iMs)
    End Sub

    ''' <summary>"WinXP" on Windows XP, otherwise the platform and version.</summary>
    Public Function GetOSVersion() As String
        Dim os As OperatingSystem = Environment.OSVersion
        If os.Platform = PlatformID.Win32NT AndAlso os.Version.Major = 5 AndAlso os.Version.Minor >= 1 Then Return "WinXP"
        Return os.Platform.ToString() & " " & os.Version.ToString()
    End Function

    ''' <summary>The Windows folder into sBuffer, ended by Chr(0); returns its length.</summary>
    Public Function GetWindowsDirectory(ByRef sBuffer As String, ByVal iSize As Integer) As Integer
        Dim s As String = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
        sBuffer = s & Chr(0)
        Return s.Length
    End Function

    Public Function Library_File_Exists() As Boolean
        Return IO.Directory.Exists(Full_Library_Dir_name) AndAlso IO.Directory.GetFiles(Full_Library_Dir_name, "*.Lbr").Length > 0
    End Function

    ''' <summary>
    ''' Reads what the controller sends, up to iLength characters, into sResponse. Nothing within
    ''' the port's timeout throws "Read Error: Timeout error".
    ''' </summary>
    Public Sub Read_Data_from_Board(ByVal iLength As Integer, ByRef sResponse As String)
        Dim n As Integer = m_CommPort.ReadCOM(iLength)
        sResponse = m_CommPort.InputStreamString.Substring(0, n)
    End Sub

    ''' <summary>
    ''' Selects RS-485 address iAddress with ":" &amp; address &amp; CR on the open port. 1 when a
    ''' controller answers "&lt;address&gt; OK", 0 when none answers, -1 for any other reply.
    ''' </summary>
    Public Function ActivateNewAddress_New(ByVal iAddress As Integer) As Integer
        Try
            m_CommPort.ClearInputBuffer()
            m_CommPort.WriteCOM(":" & iAddress & vbCr)
            Delay(20)
            Dim n As Integer = m_CommPort.ReadCOM(20)
            If m_CommPort.InputStreamString.Substring(0, n).IndexOf("OK") > 0 Then Return 1
            Return -1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Number format for scale labels by the span shown: 0.5 gives "0.000", 50 gives "0.0".
    ''' </summary>
    Public Function GetAutoFormat(ByVal fSpan As Single) As String
        If Math.Abs(fSpan) >= 100 Then Return "0"
        If Math.Abs(fSpan) >= 10 Then Return "0.0"
        If Math.Abs(fSpan) >= 1 Then Return "0.00"
        Return "0.000"
    End Function

    ''' <summary>
    ''' Enabled and text colour change together, so the look matches the state.
    ''' </summary>
    Public Sub Do_Button_Enabled(ByVal btnEn As NineRays.Win.Widgets.MultimediaButton, ByVal FT As Boolean)
        btnEn.Enabled = FT
        If FT Then
            btnEn.ForeColor = SystemColors.ControlText
        Else
            btnEn.ForeColor = SystemColors.ScrollBar
        End If
    End Sub

End Module
