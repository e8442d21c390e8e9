Imports System.Data.SqlClient


Imports NineRays.Win.Widgets
Imports System.Resources


Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

    Friend WithEvents LbLWeight_C As System.Windows.Forms.Label
    Friend WithEvents LbLCounter As System.Windows.Forms.Label
    Friend WithEvents LbLCounterD As System.Windows.Forms.Label
    Friend WithEvents LbLNext As System.Windows.Forms.Label
    Friend WithEvents LbLUnitZero As System.Windows.Forms.Label
    Friend WithEvents LbLZeroZeroA2D As System.Windows.Forms.Label
    Friend WithEvents LbLWarning As System.Windows.Forms.Label
    Friend WithEvents LbLWeight As System.Windows.Forms.Label
    Friend WithEvents DLED_Weight As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents LbLClickWeight As System.Windows.Forms.Label
    Friend WithEvents DLED_A2D As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Public WithEvents clstPorts As System.Windows.Forms.CheckedListBox
    Friend WithEvents LbLNext2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents LbLAutoSize As System.Windows.Forms.Label
    Friend WithEvents LBLWork As System.Windows.Forms.Label
    Friend WithEvents LbLCalibEfficiencyOld As System.Windows.Forms.Label
    Friend WithEvents lbLCalib_EfficiencyDold As System.Windows.Forms.Label
    Friend WithEvents LbLCalibEfficiency As System.Windows.Forms.Label
    Friend WithEvents lbLCalib_EfficiencyD As System.Windows.Forms.Label
    Friend WithEvents LbLCalibDate As System.Windows.Forms.Label
    Friend WithEvents LbLCalibTime As System.Windows.Forms.Label
    Friend WithEvents txtSpecifyWeight As System.Windows.Forms.TextBox
    Friend WithEvents btnSkip As System.Windows.Forms.Button
    Friend WithEvents lblNewZero As System.Windows.Forms.Label
    Friend WithEvents LbLClickZero As System.Windows.Forms.Label
    Friend WithEvents btnReady As System.Windows.Forms.Button
    Friend WithEvents LbLResolution_S1 As System.Windows.Forms.Label
    Friend WithEvents LbLResolution_S1_D_unit As System.Windows.Forms.Label
    Friend WithEvents TimerMainLoop As System.Windows.Forms.Timer
    Friend WithEvents LED_Chan1Wgt As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents LbLLoadCellsCapacity_S1 As System.Windows.Forms.Label
    Friend WithEvents LbLSpecifyWeight As System.Windows.Forms.Label
    Friend WithEvents LbLLoadCellsCapacity_S1_D As System.Windows.Forms.Label
    Friend WithEvents LbLMaximumLoad_S1 As System.Windows.Forms.Label
    Friend WithEvents LbLMaximumLoad_S1_D As System.Windows.Forms.Label
    Friend WithEvents LED_Chan2Wgt As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents GrLastCalibration As System.Windows.Forms.GroupBox
    Friend WithEvents LbLLoadCellmV_V_S1 As System.Windows.Forms.Label
    Friend WithEvents LbLLoadCellmV_V_S1_D As System.Windows.Forms.Label
    Friend WithEvents LbLStability As System.Windows.Forms.Label
    Friend WithEvents txtA2D_Fast As System.Windows.Forms.TextBox
    Friend WithEvents GrChannel2 As System.Windows.Forms.GroupBox
    Friend WithEvents LbLStabilityComments As System.Windows.Forms.Label
    Friend WithEvents txtA2D_Wgt_Aver As System.Windows.Forms.TextBox
    Friend WithEvents btnLibrary As System.Windows.Forms.Button
    Friend WithEvents txtCalib_Name As System.Windows.Forms.TextBox
    Friend WithEvents LbLCalibName As System.Windows.Forms.Label
    Friend WithEvents GrWeight As System.Windows.Forms.GroupBox
    Friend WithEvents ChkSave2Library As System.Windows.Forms.CheckBox
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents LbLCalibrationName As System.Windows.Forms.Label
    Friend WithEvents GrSteps As System.Windows.Forms.GroupBox
    Friend WithEvents LbLCalibrationNameD As System.Windows.Forms.Label
    Friend WithEvents Gr_SerialNumber As System.Windows.Forms.GroupBox
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents btnZero As System.Windows.Forms.Button
    Friend WithEvents btnSerialNumber As System.Windows.Forms.Button
    Friend WithEvents LBLCalib_SerialNumber As System.Windows.Forms.Label
    Friend WithEvents LbLSerialNumberD As System.Windows.Forms.Label
    Friend WithEvents GrZero As System.Windows.Forms.GroupBox
    Friend WithEvents GrPortName As System.Windows.Forms.GroupBox
    Friend WithEvents LbLA2DPoints As Label
    Friend WithEvents LbLUnitWgt As Label
    Friend WithEvents GrCurrentReading As GroupBox
    Friend WithEvents LbLZeroA2D_LC As Label
    Friend WithEvents GrChannel1 As GroupBox
    Friend WithEvents LbLZeroA2D_C_LC As Label
    Friend WithEvents LbLGain_NC As Label
    Friend WithEvents GrBaudrate As GroupBox
    Friend WithEvents LbLGainC_NC As Label
    Friend WithEvents LbLZeroA2DC As Label
    Friend WithEvents GrShowAllChannels As GroupBox
    Friend WithEvents LbLZeroA2D As Label
    Friend WithEvents GrNewCalibration As GroupBox
    Friend WithEvents btnSuspendResume As Button
    Friend WithEvents LbLTime As Label
    Friend WithEvents LbLDate As Label
    Friend WithEvents ContextMenuSelectAddress As ContextMenu
    Friend WithEvents LbLResolutionUnit As Label
    Friend WithEvents CMenuItem1 As MenuItem
    Friend WithEvents LbLMaxUnit As Label
    Friend WithEvents LbLFullUnit As Label
    Friend WithEvents CM_Lang As MenuItem
    Friend WithEvents LbLmV_V As Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents txtCalibCounter As TextBox
    Friend WithEvents TmrLCIC_ResponceSimulator As System.Windows.Forms.Timer
    Friend WithEvents cmShowAllChannalsWgt As ContextMenu
    Friend WithEvents CbxResolution As ComboBox
    Friend WithEvents txtLoadCellsCapacity As TextBox
    Friend WithEvents LbLResolution As Label
    Friend WithEvents txtMaximumLoad As TextBox
    Friend WithEvents TimerPasswordTimeout As System.Windows.Forms.Timer
    Friend WithEvents LbLMaximumLoad As Label
    Friend WithEvents LbLLoadCellsCapacity As Label
    Friend WithEvents LbL_Unit As Label
    Friend WithEvents Cbx_Unit As ComboBox
    Friend WithEvents LbLLoadCellmV_V As Label
    Friend WithEvents GrBoxParameters As GroupBox
    Friend WithEvents LbLbtnNLAdjustment As Label
    Friend WithEvents lblErrMessage As Label
    Friend WithEvents LbLTimeoutMessage As Label
    Friend WithEvents CbxLoadCellmV_V As ComboBox
    Friend WithEvents btnNLAdjustment As Button
    Friend WithEvents ChkSIM_CALIB As CheckBox
    Friend WithEvents txtLoadCellOutput_SIM As TextBox
    Friend WithEvents txtLoadCellmV_V_REAL As TextBox
    Friend WithEvents ProgressBarLC As System.Windows.Forms.ProgressBar
    Friend WithEvents ChkFast_digital_calibration As CheckBox
    Friend WithEvents LbLGainStep1Val As Label
    Friend WithEvents LbLLastTypeCalib As Label
    Friend WithEvents LlblCC As Label
    Friend WithEvents LbLGainStep1Capt As Label
    Friend WithEvents CMLang As ContextMenu
    Friend WithEvents LbLLoadCellOutput_SIM As Label
    Friend WithEvents LbLZeroVoltage_REAL_unit As Label
    Friend WithEvents txtZeroBalance_REAL As TextBox
    Friend WithEvents LbLZeroBalance As Label
    Friend WithEvents TimerFastDigCalib As System.Windows.Forms.Timer
    Friend WithEvents btnLang As Button

    Private iFlag_After_Lib_Calib As Integer             '!!!!!import. to initiate load cell and division after Library calib 
    Private iFlag_Channel_Changed As Integer             '!!!!!import. to Do not show "Save Altert"
    Private frm_NonLinearScaleAdjustment As frmNonLinearScaleAdjustment
    Public FlagOpenNonLinearScaleAdjustment As Boolean
    Friend REAL_NumberOfChannels As Integer
    Friend ChannelCalibDate() As String
    Friend ChannelCalibTime() As String
    Private Const Flag_LCIC_Family As Boolean = False
    Private iFlag_CurrZeroNLSAStatus As Integer
    Private Const ciFlag_StartZeroNLSAStatus As Integer = 11
    Private Const ciFlag_WgtZeroNLSAStatus As Integer = 222
    Private Const ciFlag_YesZeroNLSAStatus As Integer = 3333
    Friend StartCalibCounter As Integer
    Private Flag_AutoExit_From_Mode As Boolean
    Private fStarWelcomeWidth As Single
    Private fStarWelcomeHeight As Single

    Friend Flag_User_Clicked_save_Lib As Boolean

    Private Flag_End_CALIb_NoExit As Boolean
    Private Const ciReadAfterSave_Max As Integer = 5000

    Private bReadAfterSave_Flag() As Byte
    Private Flag_User_Clicked_Cancel_Lib As Boolean

    Private Flag_Fast_dig_Bad_Pram As Boolean
    Private Flag_Fast_dig_calibInProcess As Boolean
    Private Flag_Fast_dig_calibRead As Boolean

    Private Flag_Vibration_for_txt_OutputLoadcell As Boolean
    Friend Flag_Vibration_for_TimeoutMessage As Boolean

    Private Color_Data_Changed As System.Drawing.Color

    Private iFlag_Calib_Param_Changed As Integer     'Calib Parameters are changed
    Private iCTRL_S_Counter As Integer

    Private LbLNext__Text As String
    Private btnNext_Enabled As Boolean
    Private txtResolution_Text As String
    Private txtMaximumLoad_SIM_Text As String
    Private txtGAIN_SIM_Text As String
    Private txtResolution_SIM_Text As String
    Private txtZIRO_A2D_SIM_Text As String
    Private txtZeroBalance_Text As String
    Private txtCL_mV_V_SIM_Text As String
    Private txtCL_mV_V_Text As String
    Private txtGAIN_Text As String
    Private txtZERO_A2D_REAL_Text As String

    Private Const gcCommon_Card_version As String = "LCIC-4CH-V"

    Private i_RS485_address_Min, i_RS485_address_Max As Integer
    Private Timing_Test_countr As Integer
    Private Flag_Version_APPL As Boolean
    Private LbLNext_Text As String
    Private sUp1_PathFileName As String
    Private Const csSerial_Number_txt As String = "Serial_Number.txt"
    Private Flag_Allow_Find_Board_Using_AppL As Boolean
    Private Flag_Apllication_Send_to_board_Hello As Boolean
    Private Flag_Data_are_canged2 As Boolean
    Private Const csLbLNext_StartText As String = ""
    Private csBoard_Timing_Error As String 'FOR TEST
    Private Flag_Try_To_save_Calib As Boolean
    Private Coll As Microsoft.VisualBasic.Collection
    Friend Flag_Try_To_save_Calib_From_Library As Boolean
    Private Const csBoardDefaultValue As String = "-1.797693e+308"
    Private sA2DFile As String
    Private iA2DFile As Integer
    Private Flag_ReadError As Boolean
    Private iCalibCounter As Long
    Private iActivateNewAddress As Integer
    Private sCommand_n_Result As String
    Private iCommand_n_Result As Integer
    Private sCard_VersionfromMode As String
    Private Cmd_n_FName As String
    Private Library_File_name As String

    Public MenuItem64() As System.Windows.Forms.MenuItem
    Friend MenuLang() As MenuItem

    '********************************LCIC-4CHv************************************
    Private CurrRS485Address As Integer
    Private RS485address_Flag As Boolean

    'W103	Zero Balance(mV_V)	 -1.00000	1.00000	0	4
    Private fZeroBalance_REAL As Single
    Private fZeroBalance_REAL_Max As Single
    Private fZeroBalance_REAL_Min As Single
    Private fLoadCellmV_V_REAL As Single
    Private Const cfLoadCellmV_V_Max As Single = 3.0
    Private Const cfLoadCellmV_V_Min As Single = 0.5
    Private fLoadCellmV_V_REAL_Max As Single
    Private fLoadCellmV_V_REAL_Min As Single
    Private fLoadCellOutput_SIM As Single
    Private fLoadCellOutput_SIM_Max As Single
    Private fLoadCellOutput_SIM_Min As Single

    Public Const cChanBase As Integer = 1000 'Base address for Weight channels. Times the channel number (2 .. ?).
    Public Const cA_WIM_THRESHOLD_N As Integer = 42

    Public Const cD_WIM_THESHOLD_N As String = "10"
    Public Const cA_WIM_AUTOZERO_WGT_LO_N As Integer = 48
    Public Const cD_WIM_AUTOZERO_WGT_LO_N As String = "-10"
    Public Const cA_WIM_AUTOZERO_WGT_UP_N As Integer = 49
    Public Const cD_WIM_AUTOZERO_WGT_UP_N As String = "-10"

    Private fWIM_AUTOZERO_WGT_UP As Single
    Private fWIM_AUTOZERO_WGT_LO As Single
    Private fWIM_THRESHOL As Single

    Private Const cW_Start_WgtAuto_Timeout_ms As String = "W1201" & vbCr & "10" & vbCr
    Private Const cW_End_WgtAuto_Timeout_ms As String = "W1202" & vbCr & "10" & vbCr

    Private Const cW_Start_WgtThre_Timeout_ms As String = "W1204" & vbCr & "10" & vbCr
    Private Const cW_Threshold_TimeoutLo_ms As String = "W1205" & vbCr & "10" & vbCr
    Private Const cW_Threshold_TimeoutUp_ms As String = "W1206" & vbCr & "10" & vbCr
    Private Const cW_Threshold_TimeoutLoUp_ms As String = "W1207" & vbCr & "10" & vbCr
    Private Const cW_Interval_perc As String = "W1208" & vbCr & "25" & vbCr

    Private Const cW_StartInterval_perc As String = "W1209" & vbCr & "25" & vbCr
    Private Const cW_AccumulatedDelta As String = "W1210" & vbCr & "1" & vbCr
    Private Const cW_ExpectedSpeed As String = "W1211" & vbCr & "30" & vbCr
    Private Const cW_CowmodeStartsByReSet As String = "W1074" & vbCr & "1" & vbCr

    Public Const cW_WIM_WITH_PC_N As String = "W1039" & vbCr & "1" & vbCr
    Public Const cD_WIM_PARAM40_N As String = "5"
    Public Const cW_WIM_TIMEOUT_N As String = "W1041" & vbCr & "1" & vbCr
    Public Const cD_WIM_TIMEOUT_N As String = "5"
    Public Const cW_WIM_THRESHOLD_N As String = "W1042" & vbCr
    Public Const cW_WIM_SCALE_WIDTH_N As String = "W1044" & vbCr & "0.85" & vbCr
    Public Const cW_WIM_MAX_SPEED_N As String = "W1045" & vbCr & "45" & vbCr

    'Max/Min Counts = 1Count/(9.48155µsec * 100mph) = 1056/sec
    'Speed/Period Resolution = Sampling rate/4 = 95mph@100KHz, 23mph@25KHz
    Private Const cSampling_rate_sec As Double = 0.0000948155
    Private Weight_width_M As Single
    Private f_WIM_MAX_SPEED As Single

    Private Min_Ind_Limit As Integer
    Private AccumulatedDelta As Integer
    Private AccumulatedDelta2 As Integer
    Private iProgressBAR_Save_Delay As Integer
    Private dPBval As Single

    Private Save_all_parameters_Flag As Boolean
    Private Save_all_parameters_Flag2 As Boolean
    Private cDefaultValueBackColor As System.Drawing.Color


    'Only Read: 3101291 = W:302 = BoardResetByInp4 (4 values) ////BoardReset 13 Jan 2017
    Public Const cR_304_BoardResetByInp4_N As String = "R304" & vbCr

    Public Const cD_304_BoardResetByInp4_N As String = "5"
    Public Const cW_304_BoardResetByInp4_N As String = "W304" & vbCr
    Private fBoardResetByInp4 As Single
    Private fBoardResetByInp4_Before As Single
    Private fBoardResetByInp4_Max As Single
    Private fBoardResetByInp4_Min As Single

    Private Timing_Flag As Boolean
    Private StartTimingBRD_ms As Long
    Private EndTimingBRD_ms As Long
    Private StartTimingPC_ms As Long
    Private EndTimingPC_ms As Long
    Private CurrentTimingValue As Double
    Private DeltaTimingBRD As Long
    Private DeltaTimingPC As Long
    Private TotalTimingValue As Double
    Private TimingCounter As Long

    Private Const csInvalidChars4FileName As String = vbLf & vbCr & " /  \  ""  ,  >  <  |  :  *  ?"

    Private LbLWork2_is_Visible_Start_time As Integer
    Private Board_isBuzy_by_another_Application As Boolean

    Private PrevLbLNext_Text As String

    Private Port_Stop_Flag As Boolean
    Private Port_Cont_Flag As Boolean
    Private ValidLibName As String

    'This section declare the variable to keep the default colors.  
    Private txtMaximumLoad_BackColor As System.Drawing.Color


    Private TimeoutCounter2 As Integer

    Private Virtual_Weight As Single
    Private fCard_version As Single
    Private iCard_version_EX As Integer
    Private Save_SerialNumber_Flag As Boolean
    Private Save_CalibrationNumber_Flag As Boolean

    '!!! import.(26.02.13)
    Private Old_txtCalib_Name_text As String
    Private New_txtCalib_Name_text As String
    Private Next_txtCalib_Name_text As String

    Private Stability_Flag As Boolean
    Private New_Date_calib As Date
    Private fNew_Date_calib As Single
    Private fNew_Time_calib As Single
    Private csCard_Not_Calibrated As String

    Private Const cLCIC_Calib_Config_txt As String = "LCIC-Calib-Config.txt"
    Private Const cMaxLoadApplied As Single = 150000  ' lbs
    Private Const cMaxFullLoadCell As Single = 160000 ' lbs
    Private Const cMinLoadApplied As Single = 3    ' lbs
    Private Const cMinFullLoadCell As Single = 4  ' lbs
    Private Const A2D_buffer_size As Integer = 10
    Private Const Show_frequency As Integer = 10
    Private Const Delta_A2D_MaxLoad As Integer = 7549747
    Private Const Delta_A2D_MaxLoad_Efficiancy As Integer = 16777216
    Private Const Waiting_proc_Wgt_A2D As Single = 0.3  ' 0..1
    Private Const cDeltaExpected_Wgt_Proc As Single = 0.3 'we need only 30% on LC
    Private Const Delta_Zero_A2D_proc As Single = 0.01
    Private Const cMin_Zero_A2D As Integer = -7000000
    Private Const cMax_Zero_A2D As Integer = 7000000

    Private Const Min_Sample_Weight_A2D As Integer = -7500000
    Private Const Max_Sample_Weight_A2D As Integer = 7500000


    Private adc_filtered As Integer
    Private adc_filtered_previous As Integer
    Private samples() As Integer
    Private youngest_index As Integer
    Private oldest_index As Integer

    Private Protocoll_String As String
    Private Protocoll_Step1_Flag As Boolean
    Private Control_I As Boolean 'to fill Gr_SiteCode
    Private Control_S As Boolean
    Private At_least_1_calib_param_changed_Flag As Boolean  'True if at least one Calibr Param is ckanged 
    Private Timer_counter As Integer

    Private Invalid_sample_weight_Flag As Boolean

    Private MaxProgrBar As Integer

    Private iE_X As Integer
    Private iE_X_wgt As Integer
    Private iE_X1 As Integer
    Private iE_X2 As Integer  'New A2D_without_load
    Private iE_X3 As Integer
    Private iE_X4 As Integer
    Private fE_X1 As Single
    Private fE_X2 As Single
    Private fE_X3 As Single
    Private fE_X4 As Single
    Private DLED_A2D_Width_0_5 As Single  'True width digital leds: DigitalLED1.Width / 2
    Private VirtTimerInterval, VirtStartTime As Integer
    Private cGraph_Max_Limit_Exceeded_Flag As Boolean
    Private cGraph_Min_Limit_Exceeded_Flag As Boolean
    Public MinTemp As String
    Public MaxTemp As String
    Public CurToolTipText_FlagUp As Boolean
    Private Virtual_counter As Long

    Private b_LoadCell_mV_V_Flag As Boolean
    Private b_Unit_Flag As Boolean
    Private b_TotalLoadCellCapacity_Flag As Boolean
    Private b_MaximumLoad_Flag As Boolean
    Public sResolution_Format As String
    Private b_Resolution_Flag As Boolean
    Private b_Zero_A2D_Flag As Boolean
    Private b_Gain_Flag As Boolean
    Private NewResolution_Index As Integer
    Private OldCBX_Text_mV_V As String
    Private OldCBX_Text_Unit As String
    Private OldCBX_Text_Resol_ind As String
    Private Activated_form_End_Flag As Boolean
    Private Overflow_Flag As Boolean
    Private Overflow_Zero_Flag As Boolean
    Private Overflow_Sample_Weight_Flag As Boolean
    Private CurBackColor As System.Drawing.Color
    Private fCurLoadCellmV_V As Single
    Private sCur_Unit As String
    Private fResponse As Single
    Private fCurLoadCellsCapacity As Single
    Private fCurMaximumLoad As Single
    Private Last As Object
    Private fCurResolution As Single
    Private sCur_Calib_Name_old As String
    Private fcbxCurLoadCellmV_V_old As Single
    Private ftxtCurLoadCellmV_V_old As Single
    Friend fcbxCurLoadCellmV_V_new As Single
    Friend ftxtCurLoadCellmV_V_new As Single
    Friend fCurLoadCellmV_V_new As Single
    Private sCur_Unit_old As String
    Private fCurLoadCellsCapacity_old As Single
    Friend fCurMaximumLoad_old As Single
    Friend fCurResolution_old As Single
    Private dGain_old As Double
    Private iZeroA2D_Old As Integer
    Friend sCur_Board_Serial_Number_Old As String
    Friend sCur_Calib_Serial_Number_Old As String

    Friend sCur_Calib_Name_New As String
    Friend sCur_Unit_new As String
    Friend fCurLoadCellsCapacity_new As Single
    Friend fCurMaximumLoad_new As Single
    Friend fCurResolution_new As Single
    Friend dGain_new As Double
    Friend iZeroA2D_new As Integer

    Friend fZeroBalance_REAL_New As Single
    Friend fLoadCellmV_V_REAL_New As Single
    Friend sCur_Board_Serial_Number_New As String
    Friend sCur_Calib_Serial_Number_New As String

    Private sCur_Calib_Name As String
    Private sCurLoadCellsCapacity_last As String
    Private sCurMaximumLoad_last As String
    Private Old_ZeroA2D_Tip As String
    Private New_ZeroA2D_Tip As String
    Private Weight_defined_flag As Boolean
    Private A2D_WGT_Flag As Boolean
    Private WGT_Flag As Boolean

    Private Const A2D_Stability_buffer As Integer = 44
    Private Const Delta_Waiting_Wgt_A2D As Integer = 2516582
    Private Const Delta_Zero_A2D As Integer = 83886

    Private Resolution_PC As Single
    Private AfterCalibration_flag As Boolean
    Private AfterCalibration_flag_protocoll As Boolean
    Private Cur_ind As Long
    Private Max_ind As Long
    Private Min_ind As Long
    Private Max2_ind As Long
    Private Min2_ind As Long
    Private Cur_A2D As Long
    Private Max_A2D As Long
    Private Min_A2D As Long
    Private Max2_A2D As Long
    Private Min2_A2D As Long
    Private A2D_WGT_AVER As Integer
    Private WGT_on_scale_Flag As Boolean

    Private Zero_A2D_Flag As Boolean
    Private Zero_A2D_Aver As Long
    Private Zero_A2D_index As Integer
    Private Zero_A2D_Start As Integer
    Private Sample_Weight_A2D_Flag As Boolean
    Private Sample_Weight_A2D_Aver As Long
    Private Sample_Weight_A2D_index As Long
    Private Sample_Weight_A2D_Start As Integer
    Private Gain_PC As Double
    Friend Gain_Final As String
    Friend Zero_A2D_Final As Integer
    Private Zero_SkipTrue_NextFalse_Flag As Boolean
    Private Weight_SkipTrue_NextFalse_Flag As Boolean
    Private Weight_SkipTrue_NextFalse_Flag2 As Boolean
    Private End_Reading_Flag As Boolean
    Private sCard_version As String
    Private Activated_form_Flag As Boolean
    Private Detected_Driver As String
    Private m_IsLCICFound As Boolean
    Public m_LCICPort As Integer

    Public cMaxNumberOfPorts As Integer     'Max Number Of Ports for all Drivers
    Public RealMaxNumberOfPorts As Integer  'Max Number Of Ports for choosen Driver
    Private NumDevs As Integer
    Public Serial_Number() As String

    Private PortType As String

    Private CommunicationStatus As Boolean
    Private oldtxtWeigh As String

    Private toolTip1 As ToolTip
    Friend toolTip_Big As ToolTip

    Private LCIC_WIM_CurrentRequest As String
    Private LCIC_WIM_CurrentResponse As String
    Private MaxFactor As Double

    Private sMinProcentWeight As String

    Friend CurStep As Byte
    Private CurResolusion() As String

    Private Calib_Counter As String
    Private Calib_Date As String
    Private Calib_Time As String
    Private Calib_LoadCellmV_V As String
    Private Calib_FullLoadCellCapacity As String
    Private Calib_MaximumAppliedCapacity As String
    Private Calib_Resolution As String
    Private Calib_ZeroA2D As String
    Private Calib_Gain As String
    Private Calib_Unit_Index As String
    Private Calib_A2D As String

    Private Flag_AppLSupports_NonLinearScale As Boolean

    'LCIC4CH-NLC. Nonlinear Scale Adjustment
    'W130 = 0 to  9 To simulate Non Linear Scale (TableSize)
    Private Const BaseAdress As Integer = 1000 'Base address for Weight channels. Times the channel number (2 .. ?).
    Private Const cA_NLC_TableSize As Integer = 130
    Public sW_NLC_TableSize As String
    Private Const cD_NLC_TableSize As String = "0"
    Public NLC_TableSize As Integer
    Public NLC_TableSize_min As Integer
    Public LbLGainStep1Val_Text As Single
    Public Const ciNLC_TableSize_max As Integer = 9

    'W140 = 0.7 MaxSlope
    Private Const cA_NLC_MaxSlope As Integer = 140
    Public fNLC_MaxSlope As Single

    'W151 = 32016 Date of Non Linear Scale Adjustment (month, day, year as the save writes it)
    Private Const cA_NLC_DateYYMMDD As Integer = 151
    Public iNLC_DateYYMMDD As Single
    Private Const cD_NLC_DateYYMMDD As Single = 32016.0

    'W152 = 1648 Time of Non Linear Scale Adjustment
    Private Const cA_NLC_TimeHHmm As Integer = 152
    Public iNLC_TimeHHmm As Single
    Private Const cD_NLC_TimeHHmm As Single = 1648.0

    Public NLC_CardTableSize As Integer
    Public NLC_TableSizeUser As Integer
    Public NLC_TableSizeUser_min As Integer
    Public Const ciNLC_TableSizeUser_max As Integer = 8

    Public iA2Dpoints() As Integer
    Public fGainPoints() As Single
    Private cW_NLC_A2Dpoints() As String
    Private cW_NLC_Gainpoints() As String

    Public fWGT_SPreal() As Single
    Public fWGT_SPreal_Min As String
    Public fWGT_SPreal_Max As String
    Public fWGT_SPcard() As Single
    Public fWGT_SPcard_Min As String
    Public fWGT_SPcard_Max As String
    Private Const cA_NLC_A2Dpoints As Integer = 131
    Private Const cD_NLC_A2Dpoints As String = "0"
    Private Const cA_NLC_GainPoints As Integer = 141
    Private Const cD_NLC_GainPoints As String = "0"

    Private components As System.ComponentModel.IContainer

    Friend Flag_IMS_allows_FastDigCalib As Boolean
    Private iFlag_End_Appl_With_Output7_OFF As Integer

    Private Flag_Ready As Boolean
    Private fMinDeltaGain As Double
    Private sZero7String As String
    Private MouseX As Integer
    Private MouseY As Integer
    Private MouseXprev As Integer
    Private MouseYprev As Integer
    Private fLoadCellmV_V_REAL_Old As Single
    Private fZeroBalance_REAL_Old As Single

    Private iZERO_A2D_REAL_old As Integer
    Private txtGAIN_Text_Old As Single

    Private LbLH As Integer
    Private LbLTop As Integer

    Private StartTimeAverA2D As Integer
    Public Flag_AverA2D As Boolean
    Private AverA2DCounter As Integer
    Private AverA2DTotalSum As Integer

    Public Flag_SaveToBoard_NLCParameters As Boolean
    Private First_Bad_Line As Integer
    Private Flag_ReadWeightOfAllChanals As Boolean
    Private PrevTime_ms As Integer
    Private CurTime_ms As Integer
    Private sWgt As String
    Private Stability As Double
    Private iA2D_Counter As Integer
    Private iA2D_GOOD As Integer
    Private ZeroMiniMaxStatus As MAP_Zero
End Class
