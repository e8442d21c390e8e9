' Sets up the calibration form's starting state. The constructor first assigns default flags,
' limits, buffers and counters, and only then builds the designer controls with
' InitializeComponent. Dispose releases the designer's component container before handing off to
' the base form.
Option Strict Off
Option Explicit On

Imports SDMan.SDApplicationStart  '101902
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports SDMan 'new dll for working with comm port

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Order matters here: every assignment runs before InitializeComponent, so any handler
    ''' triggered while the controls are built reads these defaults rather than the fields' zero
    ''' values.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        iFlag_After_Lib_Calib = 0
        iFlag_Channel_Changed = 0
        FlagOpenNonLinearScaleAdjustment = False
        REAL_NumberOfChannels = 2
        ' VB array bounds give the upper index, so New String(4) {} holds five entries, indices 0
        ' to 4, each Nothing until filled.
        ChannelCalibDate = New String(4) {}
        ChannelCalibTime = New String(4) {}
        iFlag_CurrZeroNLSAStatus = 0
        StartCalibCounter = 0
        Flag_AutoExit_From_Mode = False
        Flag_User_Clicked_save_Lib = False
        Flag_End_CALIb_NoExit = False
        ' Holds 5001 bytes, indices 0 to 5000, all zero.
        bReadAfterSave_Flag = New Byte(5000) {}
        Flag_User_Clicked_Cancel_Lib = False
        Flag_Fast_dig_Bad_Pram = False
        Flag_Fast_dig_calibInProcess = False
        Flag_Fast_dig_calibRead = False
        Flag_Vibration_for_txt_OutputLoadcell = False
        Flag_Vibration_for_TimeoutMessage = False
        LbLNext__Text = ""
        i_RS485_address_Min = 0
        i_RS485_address_Max = 64
        LbLNext_Text = ""
        sUp1_PathFileName = ""
        Flag_Allow_Find_Board_Using_AppL = False
        Flag_Apllication_Send_to_board_Hello = False
        Flag_Data_are_canged2 = False
        csBoard_Timing_Error = "Board Timing Error"
        Flag_Try_To_save_Calib = False
        Flag_Try_To_save_Calib_From_Library = False
        sA2DFile = "sA2DFile.txt"
        iA2DFile = 1
        iCalibCounter = 0
        Library_File_name = "Library_File_name.Lbr"
        ' Allocates 65 slots, indices 0 to 64. No MenuItem objects are created here, so every slot
        ' is Nothing.
        MenuItem64 = New System.Windows.Forms.MenuItem(64) {}
        CurrRS485Address = 1
        RS485address_Flag = False
        ' Zero balance is bounded to -10..10 and load cell mV/V to 0.5..3. The simulated output
        ' starts at 1, inside its own 0.5..3 range.
        fZeroBalance_REAL_Max = 10
        fZeroBalance_REAL_Min = -10
        fLoadCellmV_V_REAL_Max = 3
        fLoadCellmV_V_REAL_Min = 0.5
        fLoadCellOutput_SIM = 1
        fLoadCellOutput_SIM_Max = 3
        fLoadCellOutput_SIM_Min = 0.5
        Weight_width_M = 0.5
        f_WIM_MAX_SPEED = 10
        Min_Ind_Limit = 1
        ' Both accumulators start at the same constant used for the status flag, not at zero.
        AccumulatedDelta = ciFlag_WgtZeroNLSAStatus
        AccumulatedDelta2 = ciFlag_WgtZeroNLSAStatus
        iProgressBAR_Save_Delay = 50
        Save_all_parameters_Flag = False
        Save_all_parameters_Flag2 = False
        cDefaultValueBackColor = System.Drawing.Color.YellowGreen
        Timing_Flag = False
        Board_isBuzy_by_another_Application = False
        TimeoutCounter2 = 0
        iCard_version_EX = 0
        New_Date_calib = Now
        adc_filtered = 0
        adc_filtered_previous = 0
        ' Using ciFlag_StartZeroNLSAStatus - 1 as the upper bound gives exactly
        ' ciFlag_StartZeroNLSAStatus elements; for example, a value of 8 gives indices 0 to 7.
        samples = New Integer(ciFlag_StartZeroNLSAStatus - 1) {}
        ' The youngest and oldest indices start one apart, at 0 and 1.
        youngest_index = 0
        oldest_index = 1
        At_least_1_calib_param_changed_Flag = False
        Invalid_sample_weight_Flag = False
        VirtTimerInterval = 25
        cGraph_Max_Limit_Exceeded_Flag = False
        cGraph_Min_Limit_Exceeded_Flag = False
        ' These limits are kept as strings through CStr, giving "-8388608" and "8388608".
        MinTemp = CStr(-8388608)
        MaxTemp = CStr(8388608)
        CurToolTipText_FlagUp = False
        Virtual_counter = 0
        b_LoadCell_mV_V_Flag = False
        b_Unit_Flag = False
        b_TotalLoadCellCapacity_Flag = False
        b_MaximumLoad_Flag = False
        b_Resolution_Flag = False
        b_Zero_A2D_Flag = False
        b_Gain_Flag = False
        CurBackColor = System.Drawing.Color.White
        iZeroA2D_new = 9999999
        Weight_defined_flag = False
        ' The seeds are inverted: the maximum starts at -99999999 and the minimum at 99999999. Any
        ' reading between them is above the max seed and below the min seed on the first
        ' comparison.
        Max_A2D = -99999999
        Min_A2D = 99999999
        Max2_A2D = -99999999
        Min2_A2D = 99999999
        Zero_A2D_Flag = False
        Zero_SkipTrue_NextFalse_Flag = False
        Weight_SkipTrue_NextFalse_Flag = False
        Weight_SkipTrue_NextFalse_Flag2 = False
        End_Reading_Flag = False
        Activated_form_Flag = False
        m_IsLCICFound = False
        m_LCICPort = 0
        cMaxNumberOfPorts = 255
        RealMaxNumberOfPorts = 255
        ' 256 entries, indices 0 to 255, the same upper value as cMaxNumberOfPorts.
        Serial_Number = New String(255) {}
        PortType = "COM"
        CommunicationStatus = False
        oldtxtWeigh = ""
        toolTip1 = New System.Windows.Forms.ToolTip
        toolTip_Big = New System.Windows.Forms.ToolTip
        ' The F suffix makes the literal a Single before CDbl widens it, so the Double carries
        ' single-precision rounding rather than the exact decimal.
        MaxFactor = CDbl(1.2636185E-06F)
        CurStep = 1
        Flag_AppLSupports_NonLinearScale = False
        sW_NLC_TableSize = ""
        NLC_TableSize = 0
        NLC_TableSize_min = 0
        LbLGainStep1Val_Text = 0
        fNLC_MaxSlope = 0.1F
        iNLC_DateYYMMDD = 110320
        iNLC_TimeHHmm = cD_NLC_TimeHHmm
        NLC_CardTableSize = 0
        NLC_TableSizeUser = 0
        NLC_TableSizeUser_min = 0
        ' The two point arrays, their two string arrays and the two set-point arrays each hold ten
        ' entries, indices 0 to 9.
        iA2Dpoints = New Integer(9) {}
        fGainPoints = New Single(9) {}
        cW_NLC_A2Dpoints = New String(9) {}
        cW_NLC_Gainpoints = New String(9) {}
        fWGT_SPreal = New Single(9) {}
        fWGT_SPreal_Min = CStr(0)
        fWGT_SPreal_Max = CStr(9999999)
        fWGT_SPcard = New Single(9) {}
        fWGT_SPcard_Min = CStr(0)
        fWGT_SPcard_Max = CStr(9999999)
        iFlag_End_Appl_With_Output7_OFF = 0
        Flag_Ready = False
        fMinDeltaGain = 0.0000001
        sZero7String = "0.0000000000"
        fLoadCellmV_V_REAL_Old = 0
        fZeroBalance_REAL_Old = 0
        iZERO_A2D_REAL_old = 0
        txtGAIN_Text_Old = 0
        StartTimeAverA2D = 0
        Flag_AverA2D = False
        AverA2DCounter = 0
        AverA2DTotalSum = 0
        Flag_SaveToBoard_NLCParameters = False
        First_Bad_Line = 0
        Flag_ReadWeightOfAllChanals = False
        iA2D_Counter = 0
        iA2D_GOOD = 0
        ZeroMiniMaxStatus = MAP_Zero.NotDefined

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit Dispose, not when disposing is False.
        If disposing Then
            ' The check skips the call when components was never assigned.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Base disposal runs whether disposing is True or False, after the components have been
        ' released.
        MyBase.Dispose(disposing)
    End Sub

#End Region


End Class
