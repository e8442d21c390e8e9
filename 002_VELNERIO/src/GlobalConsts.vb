Option Strict Off
Option Explicit On

''' <summary>
''' The calibration wizard's own globals. Names the programs share live in LORRALOR.GlobalConsts;
''' the members below that forward to it keep one variable where the files write GlobalConsts.X.
''' </summary>
Public Module GlobalConsts

#Region "Forwarded to LORRALOR.GlobalConsts"
    ''' <summary>Typed here, so the wizard's own Friend members stay reachable through it.</summary>
    Public Property Master_M_Form As frm_LCIC_4CH_CALIB
        Get
            Return LORRALOR.GlobalConsts.Master_M_Form
        End Get
        Set(ByVal value As frm_LCIC_4CH_CALIB)
            LORRALOR.GlobalConsts.Master_M_Form = value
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
    Public Property m_CommPort As COMport_DirectUSB
        Get
            Return LORRALOR.GlobalConsts.m_CommPort
        End Get
        Set(ByVal value As COMport_DirectUSB)
            LORRALOR.GlobalConsts.m_CommPort = value
        End Set
    End Property
    Public Property sFileNameLog As String
        Get
            Return LORRALOR.GlobalConsts.sFileNameLog
        End Get
        Set(ByVal value As String)
            LORRALOR.GlobalConsts.sFileNameLog = value
        End Set
    End Property
    Public Property iFirstRS485Address As Integer
        Get
            Return LORRALOR.GlobalConsts.iFirstRS485Address
        End Get
        Set(ByVal value As Integer)
            LORRALOR.GlobalConsts.iFirstRS485Address = value
        End Set
    End Property
    Public Property DecSym As String
        Get
            Return LORRALOR.GlobalConsts.DecSym
        End Get
        Set(ByVal value As String)
            LORRALOR.GlobalConsts.DecSym = value
        End Set
    End Property
    Public Property Driver_TYPE As String
        Get
            Return LORRALOR.GlobalConsts.Driver_TYPE
        End Get
        Set(ByVal value As String)
            LORRALOR.GlobalConsts.Driver_TYPE = value
        End Set
    End Property

    Public Sub Delay(ByVal ms As Integer)
        LORRALOR.GlobalConsts.Delay(ms)
    End Sub
    Public Function GetTickCount() As Integer
        Return LORRALOR.GlobalConsts.GetTickCount()
    End Function
    Public Function IsNumeric2(ByVal s As String) As Boolean
        Return LORRALOR.GlobalConsts.IsNumeric2(s)
    End Function
    Public Sub DoStop()
        LORRALOR.GlobalConsts.DoStop()
    End Sub
    Public Sub Beep(ByVal iFreq As Integer, ByVal iDuration_ms As Integer)
        LORRALOR.GlobalConsts.Beep(iFreq, iDuration_ms)
    End Sub
    Public Sub Init_Resolution()
        LORRALOR.GlobalConsts.Init_Resolution()
    End Sub
#End Region

    Public zast2 As frmWelcome
    Public Lib_Calib_Form As Lib_CalibForm

    Public giCurChan As Integer = 1
    Public ProgressCounter As Integer
    Public SpecifyWeight_counter As Integer
    Public iErrLogFileCounter As Integer
    Public iCalibrationNnumber As Integer
    Public SimNext_calib_counter As Integer
    Public gCaption_origin As String = ""
    Public sLibraryCheckSum As String = ""
    Public sNow As String = ""
    Public ContinueMode As Boolean
    Public Save_Calibration_Flag As Boolean
    Public Calib_From_Library_Flag As Boolean
    Public Library_Gain As String = "0"
    Public Library_Zero_A2D As Integer

    ' Only the port search CheckModemsClick uses these.
    Public m_IsModemFound As Boolean
    Public m_ModemPort As Integer
    Public m_ModemPortNumber As Integer
    Public PortNumber As String = ""
    Public RealNumberOfPorts As Integer = 255

    ' Slots 1..9 of a channel's calibration read: True where the board gave no valid value.
    Public Board_Param_Is_Default(11) As Boolean

    ' Register strings of the auto-zero limits and threshold per channel 1..4 (address ch * 1000 + N),
    ' built by Init_Calib_Name_R_Command with the shared ones of LORRALOR.GlobalConsts.
    Public sA42_Threshold_CH(4), sW42_Threshold_CH(4), sA48_ZeroMin_CH(4), sW48_ZeroMin_CH(4) As String
    Public sA49_ZeroMax_CH(4), sW49_ZeroMax_CH(4) As String
    ' Calibration name: up to 11 words of 3 characters per channel, from address iNameAddr(ch).
    Public iCalib_Name(10, 4) As Integer
    Public iCalib_NameR(10, 4), iCalib_NameW(10, 4) As String
    Public iNameAddr(4) As Integer

#Region "UI texts"
    ' Make_Hot_Keys puts "&" before these while Alt is held.
    Public btnNext_Text As String = "Next"
    Public btnNextSave2Board_Text As String = "Save"
    Public btnBack_Text As String = "Back"
    Public btnCancel_Text As String = "Exit"
    Public btnLibrary_Text As String = "Library"
    Public btnReady_Text As String = "Ready"
    Public btnSkip_Text As String = "Skip"
    Public btnZero_Text As String = "Zero"

    Public cNext1 As String = "Click 'Next' to start a new calibration"
    Public cNext1_NO_PW As String = "The board is locked: you can view the calibration but not change it."
    Public cNext2 As String = "Check the parameters and click 'Next'"
    Public cNext2_NO_PW As String = "The board is locked: the parameters can't be changed"
    Public cNext2_XXXXX As String = "Enter the load cell's mV/V and zero balance, then click 'XXXXX'."
    Public cNext3 As String = "Click 'Next' to keep the new zero"
    Public cNext3_NO_PW As String = "The board is locked: a new zero can't be taken"
    Public cNext4 As String = "Click 'Next' to keep the new gain"
    Public cNext4_NO_PW As String = "The board is locked: the weight can't be captured"
    Public cNext5 As String = "Click 'Save' to store the new calibration on the board"
    Public cNext5_NO_PW As String = "The board is locked: the calibration can't be saved"

    Public GrSteps_Text1_of_2 As String = "Step 1 of 2"
    Public GrSteps_Text2_of_2 As String = "Step 2 of 2"
    Public GrSteps_Text1_of_5 As String = "Step 1 of 5: Current board calibration"
    Public GrSteps_Text2_of_5 As String = "Step 2 of 5: Parameters"
    Public GrSteps_Text3_of_5 As String = "Step 3 of 5: Zero"
    Public GrSteps_Text4_of_5 As String = "Step 4 of 5: Known weight"
    Public GrSteps_Text5_of_5 As String = "Step 5 of 5: Review and save"
    Public GrBoxParameters_Text As String = "Calibration parameters"
    Public GrCurrentReading_Text As String = "Current reading"
    Public GrLastCalibration_Text As String = "Last calibration"
    Public clbLCalib_Efficiency_Tip As String = "Calibration efficiency: the share of the A/D range that the maximum load uses." & vbCr & _
        "A low value means a coarse weight reading."

    Public WLWelcomeTo_Text As String = "Welcome to"
    Public WL_ELRELIO_WIM_Text As String = "LCIC-4CH"
    Public WLCalibration_Text As String = "Calibration"
    Public gsFirst_Warning As String = "Warning:" & vbCr & "The calibration changes the weight readings of the selected channel." & vbCr & _
        "Make sure the scale is empty and nothing else uses it, then click 'OK'."
    Public gsFirst_WarningMaxStr As String = "The calibration changes the weight readings of the selected channel."

    Public gsMustBeAtLeast As String = "XXXXX must be at least YYYYY."
    Public gsErrorString1 As String = "The value must not exceed XXXXX"
    Public gsValueNotNumeric As String = " is not a number."
    Public gsUndo As String = "&Undo"
    Public gsCurrBoardValue_Tip As String = "Value on the board: XXXXX"
#End Region

    ''' <summary>
    ''' Appends a line to the calibration protocol (sFileNameLog, started afresh by Init_Labels).
    ''' </summary>
    Public Sub Do_current_protocoll(ByVal sText As String)
        Dim iFile As Integer = FreeFile()
        FileOpen(iFile, sFileNameLog, OpenMode.Append)
        PrintLine(iFile, Now.ToString("HH:mm:ss") & "  " & sText)
        FileClose(iFile)
    End Sub

    ''' <summary>
    ''' Appends to the error log and counts the lines written this run: End_Application writes
    ''' "No Errors" when only the start line stands. iFlag 1 marks an error line.
    ''' </summary>
    Public Sub App_To_ErrorLogFile(ByVal sText As String, ByVal iFlag As Integer)
        iErrLogFileCounter += 1
        IO.File.AppendAllText(IO.Path.Combine(LORRALOR.GlobalConsts.Appldir, "ErrorLogFile.txt"), _
            Now.ToString("yyyy-MM-dd HH:mm:ss ") & IIf(iFlag = 1, "Error: ", "") & sText & vbCrLf)
    End Sub

    ''' <summary>Waits ms milliseconds; the windows keep answering meanwhile.</summary>
    Public Sub DelayWithDoEvents(ByVal ms As Integer)
        Delay(ms)
    End Sub

    ''' <summary>The name without the characters a file name can't hold: "a:b?c" gives "abc".</summary>
    Public Function Is_FileName_Valid(ByVal FileName As String) As String
        For Each c As Char In "\|/:<>*?,""" & vbCr & vbLf
            FileName = FileName.Replace(c, "")
        Next
        Return FileName
    End Function

    ''' <summary>Fills the label with dots after its text up to its width, as in a table of contents.</summary>
    Public Sub AddDots2end(ByVal Lbl As Label)
        Dim sText As String = Lbl.Text.TrimEnd("."c, " "c) & " "
        Using g As Graphics = Lbl.CreateGraphics()
            Do While g.MeasureString(sText & ".", Lbl.Font).Width < Lbl.Width - 4
                sText &= "."
            Loop
        End Using
        Lbl.Text = sText
    End Sub

    ''' <summary>The weight rounded to the nearest step of the resolution: 12.34 at 0.5 gives 12.5.</summary>
    Public Function Get_Wgt_with_Resolution(ByVal fWgt As Single, ByVal fResolution As Single) As Single
        If fResolution <= 0 Then Return fWgt
        Return CSng(Math.Round(fWgt / fResolution) * fResolution)
    End Function

End Module
