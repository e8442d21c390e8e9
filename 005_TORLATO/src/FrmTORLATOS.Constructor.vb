' Gives every field of the form a starting value in the constructor, then builds the controls
' through InitializeComponent, and releases the designer's component container on disposal. Most
' assignments set flags to False, counters to zero, and paired _Min/_Max bounds that define
' allowed input ranges. Arrays are sized here, before any control exists. Because all of this runs
' before InitializeComponent, control events raised while the designer code builds the form
' already see these values rather than defaults. Some bounds come from class constants such as
' cMinSamplingRate, cMaxSamplingRate and cD_ExpectedSpeed, so changing those constants moves the
' ranges.
Imports System.Threading
Imports System.Math

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Assigns fields in a fixed order and only then calls InitializeComponent, so any field a
    ''' designer-triggered handler reads must be set above that call.
    ''' </summary>
    Public Sub New()
        ' Visual Basic requires the base constructor call to be the first statement of an explicit
        ' constructor.
        MyBase.New()

        Flag_Read_SpeedCorrFactorTable = False
        iSpeedUnitIndex = 0
        Flag_SaveDefaultParamExitWimMode = False
        iFlag_Channel_Changed = 0
        bFlag_Channel_Was_Changed_By_CTRL_N = False
        REAL_NumberOfChannels = 2
        ' A Visual Basic array bound is the upper index, so New String(4) {} holds five elements,
        ' indexes 0 to 4; each element is Nothing until assigned.
        ChannelCalibDate = New String(4) {}
        ChannelCalibTime = New String(4) {}
        ' An upper bound of 20 gives 21 Boolean entries, all False at creation.
        Board_Param_Is_Default = New Boolean(20) {}
        sA8_Date_CH = New String(4) {}
        sR8_Date_CH = New String(4) {}
        sW8_Date_CH = New String(4) {}
        LbLDate_Text = New String(4) {}
        LbLTime_Text = New String(4) {}
        sA11_Time_CH = New String(4) {}
        sR11_Time_CH = New String(4) {}
        sW11_Time_CH = New String(4) {}
        ' Starts at 2, the same value given to REAL_NumberOfChannels above.
        giCurChan = 2
        Flag_Do_DefaultParam = False
        Prev_Name_Suspend_Resune = ""
        Curr_Name_Suspend_Resune = ""
        Flag_Open_ButtonWCF = False
        SamplingRateSENDER = Nothing
        iFlag_SaveToBoardStarted = 0
        sFull_Library_File_name = ""
        Flag_frm_Output4_BringToFront = False
        Flag_Are_Data_Changed = False
        Flag_Before_OUTPUT4_Formload = False
        iCommunication_Error_Counter = 0
        Flag_Show_Password_window_by_CtrL_P = False
        Flag_Apllication_Send_to_board_Hello = False
        sTTT_AfterBoardReset_runs = ""
        Flag_Do_txt_enabled = False
        i_RecoveryTimeout_Min = 0
        ' Each _Min/_Max pair from here on is a closed range kept as two fields; this one allows 0
        ' to 100000.
        i_RecoveryTimeout_Max = 100000
        fMaxZeroShift_Min = 0.0F
        fMaxZeroShift_Max = 10000.0F
        i_AllowChangeAZ_Limits_Min = 0
        i_AllowChangeAZ_Limits_Max = 255
        i_AllowByMZ_ChangeAZLimits_Min = 0
        i_AllowByMZ_ChangeAZLimits_Max = 1
        i_Input3Status_Min = 0
        i_Input3Status_Max = 2
        i_Input4Status_Min = 0
        i_Input4Status_Max = 2
        i_RS485_address_Min = 0
        i_RS485_address_Max = 64
        ' Upper bound 9000 gives 9001 bytes, all zero when created.
        bReadAfterSave_Flag = New Byte(9000) {}
        fAuto_Stop_Time_sec = 0.0F
        ' The lower bound comes from the constant cD_ExpectedSpeed, so this range depends on that
        ' constant's value.
        fAuto_Stop_Time_sec_min = cD_ExpectedSpeed
        fAuto_Stop_Time_sec_max = 1000.0F
        fBlockSize = 0.0F
        fBlockSize_min = 0.0F
        fBlockSize_max = 50000.0F
        Flag_Save_Correction_Factor_table = False
        f_CFT_DEVIA_min = 0.1F
        f_CFT_DEVIA_max = 10.0F
        i_CFT_TableSize_Min = 0
        i_CFT_TableSize_Max = 5
        fCFT_Speed_CorFacTab_Min = 0.0F
        ' The upper bound reuses cMinSamplingRate, so this range moves with that constant.
        fCFT_Speed_CorFacTab_Max = cMinSamplingRate
        iA_CFT_CorrFact_CorFacTab = 336
        Save_Default_Parameters_Counter = 0
        Total_Default_Parameters_Counter = -1
        Total_Default_Parameters_Size = 10
        fProgressBarDeltaValue = 1.0F
        Flag_Create_Output4_Form = False
        Flag_Output4_Form_is_open2 = False
        Flag_User_is_Closing_Output4Form = False
        Flag_Read_Sensors_parameters = False
        Flag_Save_To_Board_Sensors_parameters = False
        iProgressBAR_Save_Delay = 50
        cDefaultValueBackColor = Color.YellowGreen
        sA2DFile = "sA2DFile.txt"
        iA2DFile = 1
        ' An upper bound of cSR800_B - 1 yields exactly cSR800_B slots, indexes 0 to cSR800_B - 1;
        ' the slots hold Nothing until menu items are stored in them.
        MenuItem64 = New System.Windows.Forms.MenuItem(cSR800_B - 1) {}
        StabilizationCriterium_Flag = False
        First_Save_To_All_Boards = False
        m_LCICPort = 0
        iTotalNumberOfMachines = 100
        RunSortRangesForm_Flag = False
        ' 256 entries, indexes 0 to 255, the same span as cMaxNumberOfPorts set further down.
        iPortListTemp = New Integer(255) {}
        ' 66 entries, indexes 0 to 65, so every address up to i_RS485_address_Max of 64 has a
        ' slot.
        iRS485AddressListTemp = New Integer(65) {}
        CurrRS485Address = 1
        ' Upper bound 100 gives 101 entries, so index 100, equal to iTotalNumberOfMachines, is
        ' valid.
        Machine = New MachinePortsList(100) {}
        PARAM_PortNumber = 1
        PARAM_Baudrate = 115200
        iPortGroupe = New Integer(255) {}
        PARAM_FirstActiveRS485address = 1
        iStabilizationTimeMin = 1
        iStabilizationTimeMax = 100000
        iSortStabilizationTimeoutMin = 1
        iSortStabilizationTimeoutMax = 100000
        fStableDeltaWeightMin = 1.0E-05F
        fStableDeltaWeightMax = 100000.0F
        fMaximumLoad = 10000.0F
        RS485address_Flag = False
        iNewSamplingRate = 0
        New_SampRate_Flag = False
        iMaxSamplingRate = cMaxSamplingRate
        iMinSamplingRate = cMinSamplingRate
        Invalid_FileName_Flag = False
        ' Inside a Visual Basic string literal the doubled quote "" stands for one quote
        ' character, so the quote is among the listed characters, which are separated by spaces.
        sInvalidChars = " /  \  ""  ,  >  <  |  :  *  ?"
        Board_isBuzy_by_another_Application = False
        sOld_Value_flag = New Boolean(4) {}
        Is_Default_Value = False
        ' Max_A2D starts very low and Min_A2D very high, so the first value compared against them
        ' with greater-than and less-than replaces both.
        Max_A2D = -99999999L
        Min_A2D = 99999999L
        ProgressBar_max = 0
        iStart_by_PC_only_Card = 0
        ' The Card and PC codes carry identical values, 0, 1, 3 and 4, so a code from one set
        ' matches the same-named code in the other.
        iStartEnd_by_Input1_on_off_Card = 1
        iStartByInp1on_EndByInp2onCard = 3
        iSendResultImmediatelly_Card = 4
        iStart_by_PC_only_PC = 0
        iStartEnd_by_Input1_on_off_PC = 1
        iStartByInp1on_EndByInp2on_PC = 3
        iSendResultImmediatelly_PC = 4
        sCard_version = ""
        Activated_form_Flag = False
        m_IsLCICFound = False
        cMaxNumberOfPorts = 255
        RealMaxNumberOfPorts = 255
        Serial_Number = New String(255) {}
        PortType = "COM"
        CommunicationStatus = False
        NotNumberCounter = 0
        New_baudRate_Flag = False
        BaudRateSender = Nothing
        i_FiLL_by = 0
        i_FiLL_by_Start = 0
        i_Option1 = 0
        i_Option1_Start = 0
        Save_all_parameters_Flag = False
        Save_all_parameters_Flag2 = False
        f_BufferSize_Min = 2.0F
        f_BufferSize_Max = cMax_Start_WgtAuto_Timeout_ms
        f_Setpoint1_Min = 0.0001F
        f_Setpoint1_Max = 150000.0F
        f_Setpoint2_Min = 0.0001F
        f_Setpoint2_Max = 150000.0F
        f_Setpoint3_Min = 0.0001F
        f_Setpoint3_Max = 150000.0F
        ' These Single literals are assigned as they stand; if the fields are integers, Visual
        ' Basic converts 1.0 and 3.0 to 1 and 3.
        i_Setpoint_Index_Min = 1.0F
        i_Setpoint_Index_Max = 3.0F
        f_SlowSpeedAmount_Min = 0.0F
        f_SlowSpeedAmount_Max = 99.0F
        f_StartFromNumber_Min = 1.0F
        f_StartFromNumber_Max = 16000.0F
        f_TareHiLimit_Min = -50000.0F
        f_TareHiLimit_Max = 150000.0F
        f_TareLoLimit_Min = -50000.0F
        f_TareLoLimit_Max = 150000.0F
        f_TareTime_Min = 1.0F
        f_TareTime_Max = 100000.0F
        f_TareTimeout_Min = 2.0F
        f_TareTimeout_Max = 100000.0F
        f_Limit_in_procent_Min = 0.0F
        f_Limit_in_procent_Max = 99.0F
        f_WeightInterval_Min = 0.0F
        f_WeightInterval_Max = 99.0F
        f_Fill_Timeout_Min = 1.0F
        f_Fill_Timeout_Max = 10000000.0F
        Library_File_name = "Library_File_name.Lbr"
        f_Threshold_Min = 0.0F
        f_Threshold_Max = 50000.0F
        f_ScaleWidth_Min = 0.01F
        f_ScaleWidth_Max = 50.0F
        i_Wim_Timeout_Min = 0
        i_Wim_Timeout_Max = 100000
        f_WIM_KOEF_Min = 1.1F
        f_WIM_KOEF_Max = 2.0F
        i_SpeedFilter_Min = 10
        i_SpeedFilter_Max = 700
        i_ZeroFilter_Min = 10
        i_ZeroFilter_Max = 1500
        f_AutoZero_TimeLimit_Min = 5.0F
        f_Autozero_TimeLimit_Max = 1000.0F
        i_AutoZeroAct_Min = 0
        i_AutoZeroAct_Max = 1
        f_AutoZeroMin_Min = -100000.0F
        f_AutoZeroMin_Max = 100000.0F
        ' Copies the bounds assigned just above, so both auto-zero fields share the range -100000
        ' to 100000; moving these two lines above those assignments would copy 0 instead.
        f_AutoZeroMax_Min = f_AutoZeroMin_Min
        f_AutoZeroMax_Max = f_AutoZeroMin_Max
        f_CowThreshold_In_Min = 0.0F
        f_CowThreshold_In_Max = 2000.0F
        f_CowThreshold_Out_Min = 0.0F
        f_CowThreshold_Out_Max = 2000.0F
        f_CowSamplingRate_Min = 2.0F
        f_CowSamplingRate_Max = 5000.0F
        f_CowmodeStartsByReSet_Min = 0.0F
        f_CowmodeStartsByReSet_Max = 1.0F
        ' The current and previous strings start with different values, so they stay unequal until
        ' one is assigned from the other.
        Cur__Output_Status_String = "3333"
        Prev_Output_Status_String = "4444"
        f_CATCH_W_Threshold_In_Min = 0.0F
        f_CATCH_W_Threshold_In_Max = 2000.0F
        f_CATCH_W_OpticSensorTimeout_Min = 0.0F
        f_CATCH_W_OpticSensorTimeout_Max = 20000.0F
        f_CATCH_W_ImpactLevel_Min = 0.0F
        f_CATCH_W_ImpactLevel_Max = cMinSamplingRate
        f_CATCH_W_MinTimeMS_onScale_Min = cMinSamplingRate
        f_CATCH_W_MinTimeMS_onScale_Max = 9999.0F
        f_CATCH_W_SamplingRate_Min = 50.0F
        f_CATCH_W_SamplingRate_Max = 5000.0F
        f_CATCH_W_modeStartsByReSet_Min = 0.0F
        f_CATCH_W_modeStartsByReSet_Max = 1.0F
        Weight_width_M = 0.5F
        f_WIM_MAX_SPEED = 10.0F
        Min_Ind_Limit = 1
        AccumulatedDelta = 222
        AccumulatedDelta2 = 222
        cMin_AccumulatedDelta = 0
        cMax_AccumulatedDelta = 1000
        f_ExpectedSpeed = 1.0F
        fExpectedSpeed = 0.1F
        DLT_F2 = 9999999
        iA_T_Counter = 0
        ' Uses the same opposite-extremes start as Max_A2D and Min_A2D, so the first reading
        ' replaces both values.
        iF_A_T_A2D_CurMax = -9999999
        iF_A_T_A2D_CurMin = 9999999
        chF_A_T_A2D_MinMaxCount = 0
        StabilizationStatus = 0
        iCalibZero = 0
        fCalibGain = 0.1234F
        Read_Simulator_Param_Flag = False
        Save_Simulator_Param_Flag = False
        DefaultParamFlag = False
        ' Both tooltips are created before InitializeComponent, so they exist before any control
        ' is built.
        toolTip1 = New System.Windows.Forms.ToolTip()
        toolTip_Big = New System.Windows.Forms.ToolTip()
        iFlag_txtError = 0
        bFlag_toAllowToDoNewMemTest = False
        Flag_Default_baudrate = False
        Flag_Sampling_Rate = ""
        Flag_Default_paparm_Operation_completed_successfully = False
        MinMaxLimitationTypeBRD = 0
        ic = 0
        PrevTime_ms = 0
        CurTime_ms = 0

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True; a call with False skips
        ' them and goes straight to the base class.
        If disposing Then
            ' components stays Nothing when the designer added no component that needs a
            ' container, so the check prevents a null reference.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base Form always releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
