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
