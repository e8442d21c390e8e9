' Sets up the starting state of a weighing form. The constructor gives each listed field a
' default: flags, counters, timers, colours, file names, and fixed-size arrays for channels,
' outputs, set-points and ports. Only after that does it call InitializeComponent to build the
' designer controls. Dispose frees the designer's component container before passing control to
' the base form. The WithEvents fields at the end hold designer-created labels, text boxes and a
' group box, whose events can be bound with Handles clauses.
Imports NineRays.Win.Widgets

Imports System.Threading

Imports System.ComponentModel


Partial Public Class A2d_Weight : Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Every field default is set before InitializeComponent runs, so designer code that touches
    ''' these fields already finds them set and not at their type defaults.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        GetResultsImmediatellyOff = True
        Flag_CTRL_B_Show_LAW = False
        Start_Me_text = ""
        Flag_Wgt_Mode = 0
        iLastErrorCode = 0
        iLastWgtCode = 0
        iLastWheelCode = 0
        bFlag_CarIdGotFocus = False
        bFlag_UserPushedON = False
        bFlag_UserPushedOFF = False
        LEDformat3 = ""
        LEDformat4 = ""
        PrevLEDformat3 = ""
        PrevLEDformat4 = ""
        FileLEDformat3LEDformat4 = "FileLEDformat3LEDformat4.txt"
        iFile3_4 = 0
        iFlag_Main_LED = 0
        StartTimeFirstClickStart = 0
        fWgt1Fast = 0.0F
        fWgt2Fast = 0.0F
        ' The form starts in dynamic mode. sFlag_DynamicOrStatic_Mode and sSorDmode start empty,
        ' so no mode has been recorded yet.
        sDynamicOrStatic = csDynamic
        sFlag_DynamicOrStatic_Mode = ""
        LbLErrorMessageStartTime = 0
        iFlag_Truck_StatusInStaic = 10
        Flag_Do_Zero = 0
        iFlag_Truck_Status = 0
        Flag_Sulamit = True
        ' The clock of GetTickCount_Ext starts here: a Stop is refused only within 5 s of an axle.
        L_StartDate = Now
        iLoopCounter = 0L
        Flag_Data_lost0 = False
        Flag_Data_lost = False
        Flag_Do_Stop_TruckDynamic = False
        Flag_Do_Stop_TruckStatic = False
        Flag_Read_Truck_Report_from_Board = False
        Flag_Stop_MouseMove = False
        Flag_LED = False
        NewAxleCounter = 0
        ' The wheel counter and the last static wheel start at -1, while the axle counter starts
        ' at 0.
        NewWheelCounter = -1
        LastWheelStatic = -1
        sSorDmode = ""
        fLeftWgt = 0.0F
        fRightWgt = 0.0F
        fLeftSpeed = 0.0F
        fRightSpeed = 0.0F
        iLeftError = 0
        iRightError = 0
        totalShift = 0
        iFlagWgt1_is_Great_Threshold1 = 0
        iFlagWgt2_is_Great_Threshold2 = 0
        Flag_CTRL_S = False
        Flag_CTRL_L = False
        Flag_CTRL_R = False
        Flag_CTRL_GRI = False
        iCTRL_S_counter = 0
        iCTRL_S_Limit = 1
        ' A VB array size is an upper bound, so each (2) array has three slots, indices 0 to 2.
        ' giCurChan = 2 below is therefore a valid index into all of the per-channel arrays.
        LastZeroFrom = New String(2) {}
        GrScaleLR = New System.Windows.Forms.GroupBox(2) {}
        GrCurrWgtLR = New System.Windows.Forms.GroupBox(2) {}
        GrSetZeroWgtToLR = New System.Windows.Forms.GroupBox(2) {}
        DLedCurWgtLR = New NineRays.Win.Widgets.DigitalLED(2) {}
        btnZeroManualLR = New System.Windows.Forms.Button(2) {}
        btnZeroCalibLR = New System.Windows.Forms.Button(2) {}
        picZeroFromLR = New System.Windows.Forms.PictureBox(2) {}
        ApplWgtFilter1 = New Single(2) {}
        ApplWgtFilter2 = New Single(2) {}
        fMaxZeroShiftCh = New Single(2) {}
        iFilterForCh = New Integer(2) {}
        fWimThresholdForCh = New Single(2) {}
        giCurChan = 2
        i_RS485_address_Min = 0
        ' RS485 addresses span 0 to 64 inclusive, and CurrRS485Address = 1 falls inside that
        ' range.
        i_RS485_address_Max = 64
        Flag_Version_APPL = False
        ' With upper bound 100 the array has 101 slots, while iVersion_APPL_size is 8. The size
        ' field, not the array length, gives the count in use.
        iVersion_APPL = New Integer(100) {}
        iVersion_APPL_size = 8
        Flag_Only_For_Garlevik_Use = False
        Flag_Apllication_Send_to_board_Hello = False
        iFlag_Apll_Sends2Board_HelloStart = 0
        ApplicationFolder = ""
        ' Upper bound 4 gives five serial-number slots each for the Long values and for the read
        ' and write strings.
        iCalib_SerialNumber = New Long(4) {}
        iCalib_SerialNumberR = New String(4) {}
        iCalib_SerialNumberW = New String(4) {}
        ' Max starts far below and Min far above any value in the ±99999999 range. Any running
        ' maximum or minimum updated by comparison therefore takes the first reading it sees.
        Max_A2D = -99999999L
        Min_A2D = 99999999L
        iProgressBAR_Save_Delay = 50
        Save_all_parameters_Flag = False
        Save_all_parameters_Flag2 = False
        cDefaultValueBackColor = System.Drawing.Color.YellowGreen
        iSpeed_Unit_code = 0
        sSpeed_Unit_xxxh = csSpeed_Unit_kmph
        fLeft_Weight = 0.0F
        fRight_Weight = 0.0F
        iLeftLeftTimeMs = 0
        iLeftMidTimeMs = 0
        iLeftRightTimeMs = 0
        iRightLeftTimeMs = 0
        iRightMidTimeMs = 0
        iRightRightTimeMs = 0
        ' Upper bound 8 gives nine slots, indices 0 to 8. The same holds for fSP_Value and for the
        ' Output*, swtOutput, LBL_In_Arr, Light_In_Arr and SentStringOut arrays.
        Flag_SP = New Boolean(8) {}
        fSP_Value = New Single(8) {}
        sA2DFile = "ErrorsFile.log"
        iA2DFile = 1
        Flag_Scan_IOWA2DAOT = 0
        i329AllowChangeAZeroLimits = 100
        i312AllowChangeAZeroLimits = 0
        fAutoZeroMax1 = 1000.0F
        fAutoZeroMin1 = -1000.0F
        fAutoZeroMax2 = 1000.0F
        fAutoZeroMin2 = -1000.0F
        New_Ziro_Flag = False
        ' Upper bound 64 gives 65 menu-item slots.
        MenuItem64 = New System.Windows.Forms.MenuItem(64) {}
        dtlStartTime = DTStartTime.Ticks
        CurrRS485Address = 1
        RS485address_Flag = False
        boolCbxEffectiveRateFocus2 = False
        youngest_index_spk = 0
        oldest_index_spk = 1
        ' The spike sample buffer has four slots. The youngest and oldest indices start at 0 and
        ' 1, one apart.
        samples_spk = New Single(3) {}
        cFilter_buffer_size_spk_1 = 2
        DeltaSpike = 0.1F
        SpikeCounter = 0
        StartSpikeSum = 0.0F
        Board_isBuzy_by_another_Application = False
        iErrMessageStackSize = 0
        TimeoutCounter = 0
        Setpoint_is_defined_Flag = New Boolean(4) {}
        LastSavedFile_2 = ""
        OutputMode = New Byte(8) {}
        OutputLeft = New Integer(8) {}
        OutputTop = New Integer(8) {}
        OutputRight = New Integer(8) {}
        OutputBottom = New Integer(8) {}
        LWM_Config_txt = "LWM_Config.txt"
        DefaultFolderMonitorData = "..\MonitorData"
        ProgressBar_0_flag = False
        Inp_BackColor_On = System.Drawing.Color.Red
        Inp_ForeColor_On = System.Drawing.Color.Yellow
        Inp_BackColor_Off = System.Drawing.Color.Brown
        Inp_ForeColor_Off = System.Drawing.Color.Violet
        ' Current and previous status strings start with different contents: "22221111" against
        ' "11111111", and "33333333" against "44444444". A comparison between each pair therefore
        ' reports a difference on its first check.
        Cur__Input_Status_String = "22221111"
        Prev_Input_Status_String = "11111111"
        Cur__Output_Status_String = "33333333"
        Prev_Output_Status_String = "44444444"
        swtOutput = New LanroBex.LanroBex(8) {}
        LBL_In_Arr = New System.Windows.Forms.Label(8) {}
        Light_In_Arr = New NineRays.Win.Widgets.Light(8) {}
        SentStringOut = New String(8) {}
        Output_button_Clicked_Flag2 = New Integer(8) {}
        Max_voltage = 2.5F
        End_Reading_Flag = False
        Activated_form_Flag = False
        Flag_Ready = False
        m_IsLCICFound = False
        m_LCICPort = 0
        cMaxNumberOfPorts = 255
        RealMaxNumberOfPorts = 255
        ' Upper bound 255 gives 256 slots, so any port number from 0 to cMaxNumberOfPorts (255)
        ' can index it directly.
        Serial_Number = New String(255) {}
        PortType = "COM"
        CommunicationStatus = False
        Start_Flag = False
        Flag_Start_Button = False
        Flag_Start_By_IN_Thresh = False
        Stop_Flag = False
        Inputs_Caption_in_File = ""
        New_Inputs_Caption_in_File = ""
        toolTip1 = New System.Windows.Forms.ToolTip()
        iMax = cFastModeBlockSize
        ' rd has 2001 slots and iRd has 4001.
        rd = New String(2000) {}
        iRd = New String(4000) {}
        StartDateTime = Now
        iFlag_Show_Details4Garlevik = 0
        StartTimeWgtOnLED = 0
        CurrWheel = 0
        NextWheel = 0
        PrevWheel = 0
        LastAxleNumber = 0
        PrevLastAxleNumber = 0
        GrAxlesLineBase_Top = 0
        LastVisibleTop = 0
        LastInvisibleTop = 0
        LastScrollvalue = 0
        PrevScrollvalue = 0
        StartFirstTop = 0
        VScrollBarAxlesAllCounter = 0
        iMain_LED_Counter = 0
        WeightCounter = 0
        ' WeightCounter starts at 0, with WeightCounterSize set to 2.
        WeightCounterSize = 2
        ic = 0
        ' Previous and current times both start at 0, so their first difference is 0.
        PrevTime_ms = 0
        CurTime_ms = 0
        StartTimeOfLastAxle = 0
        TimeLimitAfterLastAxle = 5000
        StartTimeOfLastStop = 0
        ' The limit after a stop (4000) is shorter than the limit after an axle (5000). Both start
        ' times begin at 0.
        TimeLimitAfterLastStop = 4000

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is released only on an explicit Dispose, where disposing is
        ' True. The Nothing check covers a form with no designer components.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed in both cases, whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses. Assigning a new control to one of
    ''' these fields moves those handlers to the new control.
    ''' </summary>
    Public WithEvents lblUnitNameWGT As System.Windows.Forms.Label
    Public WithEvents LbLWeight2 As System.Windows.Forms.Label
    Public WithEvents LbLCounterD As System.Windows.Forms.Label
    Public WithEvents LBLCurA2D As System.Windows.Forms.Label
    Public WithEvents txtZeroMax As System.Windows.Forms.TextBox
    Public WithEvents txtZeroMin As System.Windows.Forms.TextBox
    Public WithEvents LbLLoopTime_ms As System.Windows.Forms.Label
    Public WithEvents LbLReadingCounter As System.Windows.Forms.Label
    Public WithEvents TxtBoardResetByInp4 As System.Windows.Forms.TextBox
    Public WithEvents GrCurrentReading As System.Windows.Forms.GroupBox
#End Region

End Class
