Option Strict Off
Option Explicit On

''' <summary>
''' This program's own globals. The names it shares with the port dialog and the other programs
''' stand once in LORRALOR.GlobalConsts; the members below that the files reach as GlobalConsts.X
''' only forward to those.
''' </summary>
Public Module GlobalConsts

    ' Baud rates last used on the PC side and set on the board side.
    Public iBaudRateCurPC As Integer
    Public iBaudRateCurBrd As Integer
    Public cFileName_tmpPath As String

    ' Unit and resolution index read from each channel (1 and 2), and each channel's max load.
    Public i2_Unit_indexCH(4) As Integer
    Public i5_Resolution_indexCH(4) As Integer
    Public fMaximumLoad(4) As Single

    Public sAreUsureUwant2ExitFromLCW As String = "Are you sure you want to exit from LCIC-4CH-CAR-HUNTER?"

    ' Calibration name: read commands and the 24-bit words, 3 characters in each, 0 ends the name.
    Public iCalib_NameR(10) As String
    Public iCalib_Name(10) As Integer

    ''' <summary>Report windows by the index in their Tag; "" is a free slot.</summary>
    Public openPrintReports(9) As String

    ''' <summary>
    ''' The highest byte is the first character and 0 bytes are left out: 4276803 (&amp;H414243) gives "ABC".
    ''' </summary>
    Public Function Get_Calib_Name_From_Int32_Array() As String
        Dim s As String = ""
        For i As Integer = 0 To iCalib_Name.Length - 1
            If iCalib_Name(i) = 0 Then Exit For
            For iShift As Integer = 16 To 0 Step -8
                If ((iCalib_Name(i) >> iShift) And 255) <> 0 Then s &= Chr((iCalib_Name(i) >> iShift) And 255)
            Next
        Next
        Return s
    End Function

    ''' <summary>The resolution step as a number: "0.05" gives 0.05.</summary>
    Public Function Get_Resolution_Factor(ByVal sResolution As String) As Single
        Return Single.Parse(sResolution, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>3 gives "Mar".</summary>
    Public Function Month3(ByVal iMonth As Integer) As String
        Return "JanFebMarAprMayJunJulAugSepOctNovDec".Substring(3 * (iMonth - 1), 3)
    End Function

    ''' <summary>5 March 2024 14:07 gives "05-Mar-2024 14:07".</summary>
    Public Function Get_Date_Time_DD_Mmm_YYYY_HH_MM(ByVal d As Date) As String
        Return d.ToString("dd") & "-" & Month3(d.Month) & "-" & d.ToString("yyyy HH:mm")
    End Function

    ' Forwarders to the shared globals that the files write as GlobalConsts.X.
    Public Property m_CommPort As COMport_DirectUSB
        Get
            Return LORRALOR.GlobalConsts.m_CommPort
        End Get
        Set(ByVal value As COMport_DirectUSB)
            LORRALOR.GlobalConsts.m_CommPort = value
        End Set
    End Property

    Public Property F_SEL_PRT As frmInitLCICPort
        Get
            Return LORRALOR.GlobalConsts.F_SEL_PRT
        End Get
        Set(ByVal value As frmInitLCICPort)
            LORRALOR.GlobalConsts.F_SEL_PRT = value
        End Set
    End Property

    Public Property iBaudRateCur As Integer
        Get
            Return LORRALOR.GlobalConsts.iBaudRateCur
        End Get
        Set(ByVal value As Integer)
            LORRALOR.GlobalConsts.iBaudRateCur = value
        End Set
    End Property

    Public Property iEnd1_or_Ignore0 As Integer
        Get
            Return LORRALOR.GlobalConsts.iEnd1_or_Ignore0
        End Get
        Set(ByVal value As Integer)
            LORRALOR.GlobalConsts.iEnd1_or_Ignore0 = value
        End Set
    End Property

    Public Property Virtual_LCIC_Flag As Boolean
        Get
            Return LORRALOR.GlobalConsts.Virtual_LCIC_Flag
        End Get
        Set(ByVal value As Boolean)
            LORRALOR.GlobalConsts.Virtual_LCIC_Flag = value
        End Set
    End Property

    Public ReadOnly Property ResolutionCalib As String()
        Get
            Return LORRALOR.GlobalConsts.ResolutionCalib
        End Get
    End Property

    Public ReadOnly Property LastResolutionIndex As Integer
        Get
            Return LORRALOR.GlobalConsts.LastResolutionIndex
        End Get
    End Property

    Public ReadOnly Property sR2_Unit_CH As String()
        Get
            Return LORRALOR.GlobalConsts.sR2_Unit_CH
        End Get
    End Property

    Public ReadOnly Property sR5_Resolution_CH As String()
        Get
            Return LORRALOR.GlobalConsts.sR5_Resolution_CH
        End Get
    End Property

    Public Sub Delay(ByVal ms As Integer)
        LORRALOR.GlobalConsts.Delay(ms)
    End Sub

    Public Sub DoStop()
        LORRALOR.GlobalConsts.DoStop()
    End Sub

    Public Sub Add_to_LogFile(ByVal sLine As String)
        LORRALOR.GlobalConsts.Add_to_LogFile(sLine)
    End Sub

    Public Sub Beep(ByVal iFreq As Integer, ByVal iMs As Integer)
        LORRALOR.GlobalConsts.Beep(iFreq, iMs)
    End Sub

    Public Function GetTickCount() As Integer
        Return LORRALOR.GlobalConsts.GetTickCount()
    End Function

    Public Function IsNumeric2(ByVal s As String) As Boolean
        Return LORRALOR.GlobalConsts.IsNumeric2(s)
    End Function

    Public Function GetOSVersion() As String
        Return LORRALOR.GlobalConsts.GetOSVersion()
    End Function

    Public Function GetWindowsDirectory(ByRef sBuffer As String, ByVal iSize As Integer) As Integer
        Return LORRALOR.GlobalConsts.GetWindowsDirectory(sBuffer, iSize)
    End Function

End Module
