' Holds the state of a Windows Forms settings form that exchanges text commands with a controller
' board. A command is the letter R or W, a parameter number and the cChar13 terminator. A complete
' write such as cW2_23_Filter1Wim then adds the value and a second terminator. Most parameters
' come as a group: command constants, a default kept as text, and a value field with its own _Min
' and _Max bounds. Class-level flags, counters and UnRe snapshot fields live as long as the form,
' so they keep their values between calls. Imports are not case sensitive, so system.IO.Ports
' resolves exactly like System.IO.Ports.
Imports System
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Threading
Imports system.IO.Ports
Imports System.IO

Partial Public Class FrmTORLATOS
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Each MenuSR item matches by name one of the fifteen cSR rate constants further down, for
	''' example MenuSR8500 with cSR8500 = 8500. Being WithEvents, the item keeps any Handles-clause
	''' handlers, and assigning a new item to the field moves those handlers onto it.
	''' </summary>
	Friend WithEvents MenuSR200 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR300 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR400 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR500 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR800 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR1000 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR1500 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR2000 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR3000 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR4000 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR5000 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR8500 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR10000 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Pairs with cSR17578Max, the highest preset. That value equals cMaxSamplingRate and also
    ''' 52734 / 3, the ratio of cMaxTansmitImpuls to cMinTansmitImpuls.
    ''' </summary>
    Friend WithEvents MenuSR17578 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR12500 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSamplingRate As System.Windows.Forms.MenuItem
    Friend WithEvents ctmShowSimulatorForm As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuGrParam As System.Windows.Forms.ContextMenu
    Friend WithEvents LbLExpectedSpeed As System.Windows.Forms.Label
    Friend WithEvents LbLUnitExpectedSpeed As System.Windows.Forms.Label
    Friend WithEvents txtExpectedSpeed As System.Windows.Forms.TextBox
    Friend WithEvents Menu_USB_port As System.Windows.Forms.MenuItem
    Friend WithEvents Menu_SCI_port As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The three SCI rate items match by name the divisors cSR_sci_1900_br115200pc_3_B = 3,
    ''' cSR_sci_1000_br115200pc_50_B = 50 and cSR_sci_500_br115200pc_100_B = 100. The divisors 4 to
    ''' 7 for 1900 have no menu item of their own.
    ''' </summary>
    Friend WithEvents MenuSR_sci_3 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ComboBox reports SelectedIndex = -1 while nothing is chosen. Any code that takes a
    ''' setpoint index from this box has to allow for that value.
    ''' </summary>
    Friend WithEvents cbxSetPointIndex As System.Windows.Forms.ComboBox
    Friend WithEvents MenuSR_sci_50 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSR_sci_100 As System.Windows.Forms.MenuItem
    Friend WithEvents GrLazyFilling As System.Windows.Forms.GroupBox
    Friend WithEvents btnLibrary As System.Windows.Forms.Button
    Friend WithEvents LbLRS485addressName As System.Windows.Forms.Label
    Friend WithEvents btnUnReDo As System.Windows.Forms.Button
    Friend WithEvents txtMainReadings As System.Windows.Forms.TextBox
    Friend WithEvents LbLIntegration As System.Windows.Forms.Label
    Friend WithEvents LbLUnitIntegration As System.Windows.Forms.Label
    Friend WithEvents TxtIntegration As System.Windows.Forms.TextBox
    Friend WithEvents LbLUnitMainReadings As System.Windows.Forms.Label
    Friend WithEvents LbLUnitStartNoise As System.Windows.Forms.Label
    Friend WithEvents txtStartNoise As System.Windows.Forms.TextBox
    Friend WithEvents LbLUnitStartUp_ms As System.Windows.Forms.Label
    Friend WithEvents GrNewWimParam As System.Windows.Forms.GroupBox
    Friend WithEvents LBLUnitSamplingRate_CW As System.Windows.Forms.Label
    Friend WithEvents btnSuspendResume As System.Windows.Forms.Button
    Friend WithEvents LbLWork2 As System.Windows.Forms.Label
    Friend WithEvents ChkWithPC As System.Windows.Forms.CheckBox
    Friend WithEvents txtRS485address As System.Windows.Forms.TextBox
    Friend WithEvents MenuSetpoints As System.Windows.Forms.MenuItem
    Friend WithEvents GrCurWeight As System.Windows.Forms.GroupBox
    Friend WithEvents LbLA2DPoints As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LbLWeight As System.Windows.Forms.Label
    Friend WithEvents LbLStability As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can touch controls
    ''' directly. The form cannot paint or take input until a Tick handler returns, so a slow serial
    ''' exchange inside it freezes the window for that long.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents LBLSamplingRate_CW As System.Windows.Forms.Label
    Friend WithEvents LbLStabilityComments As System.Windows.Forms.Label
    Friend WithEvents GrCommunication As System.Windows.Forms.GroupBox
    Friend WithEvents lblErrMessage As System.Windows.Forms.Label
    Friend WithEvents GrBaudrate As System.Windows.Forms.GroupBox
    Friend WithEvents GrPortName As System.Windows.Forms.GroupBox
    Friend WithEvents LbLWim_Timeout As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_Timeout As System.Windows.Forms.Label
    Friend WithEvents txtWim_Timeout As System.Windows.Forms.TextBox
    Friend WithEvents ChkGetResultsimmediately As System.Windows.Forms.CheckBox
    Friend WithEvents txtFilter1 As System.Windows.Forms.TextBox
    Friend WithEvents txtImpactLevel_CW As System.Windows.Forms.TextBox
    Friend WithEvents GrFiltering As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoZeroAct As System.Windows.Forms.CheckBox
    Friend WithEvents GrSpecParam As System.Windows.Forms.GroupBox
    Friend WithEvents LbLUnitImpactLevel_CW As System.Windows.Forms.Label
    Friend WithEvents txtZeroMin As System.Windows.Forms.TextBox
    Friend WithEvents txtZeroMax As System.Windows.Forms.TextBox
    Friend WithEvents txtAutoZero_TimeLimit As System.Windows.Forms.TextBox
    Friend WithEvents LbLImpactLevel_CW As System.Windows.Forms.Label
    Friend WithEvents LbLThreshold_In As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_In As System.Windows.Forms.Label
    Friend WithEvents TxtThreshold_Out As System.Windows.Forms.TextBox
    Friend WithEvents GrCW_WAM As System.Windows.Forms.GroupBox
    Friend WithEvents LbLThreshold_Out As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_Out As System.Windows.Forms.Label
    Friend WithEvents TxtThreshold_In As System.Windows.Forms.TextBox
    Friend WithEvents chkCW_modeStartsByReSet As System.Windows.Forms.CheckBox
    Friend WithEvents LbLSanpleRate As System.Windows.Forms.Label
    Friend WithEvents ChkStartsByReset As System.Windows.Forms.CheckBox
    Friend WithEvents LbLUnit_SampRate As System.Windows.Forms.Label
    Friend WithEvents txtSamplingRate_CW As System.Windows.Forms.TextBox
    Friend WithEvents GrCowParam As System.Windows.Forms.GroupBox
    Friend WithEvents ChkmodeStartsByReSet As System.Windows.Forms.CheckBox
    Friend WithEvents LbLZeroMin As System.Windows.Forms.Label
    Friend WithEvents txtMinTimeMS_onScale As System.Windows.Forms.TextBox
    Friend WithEvents LbLAutoTare_TimeLimit As System.Windows.Forms.Label
    Friend WithEvents LbLZeroMax As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_TareMax As System.Windows.Forms.Label
    Friend WithEvents LBLUnitMinTimeMS_onScale As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_TareMin As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_AutoTare_TimeLimit As System.Windows.Forms.Label
    Friend WithEvents GrAutoZero As System.Windows.Forms.GroupBox
    Friend WithEvents LBLMinTimeMS_onScale As System.Windows.Forms.Label
    Friend WithEvents GrParameters As System.Windows.Forms.GroupBox
    Friend WithEvents LbLKoeff As System.Windows.Forms.Label
    Friend WithEvents txtKoeff As System.Windows.Forms.TextBox
    Friend WithEvents GrOpticSensor As System.Windows.Forms.GroupBox
    Friend WithEvents LbLSpeedFilter As System.Windows.Forms.Label
    Friend WithEvents LbLThreshold As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_threshold As System.Windows.Forms.Label
    Friend WithEvents ChkOpticSensorInUse As System.Windows.Forms.CheckBox
    Friend WithEvents txtThreshold As System.Windows.Forms.TextBox
    Friend WithEvents LbLScaleWidth As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_ScaleWidth As System.Windows.Forms.Label
    Friend WithEvents GrThreshold As System.Windows.Forms.GroupBox
    Friend WithEvents txtScaleWidth As System.Windows.Forms.TextBox
    Friend WithEvents LbLMaxSpeed As System.Windows.Forms.Label
    Friend WithEvents LbLUnit_MaxSpeed As System.Windows.Forms.Label
    Friend WithEvents txtThreshold_In_CW As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxSpeed As System.Windows.Forms.TextBox
    Friend WithEvents GrWim_Parameters As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons in the same container clear each other when one is checked. By name these
    ''' three match the start-mode codes Start_by_PC_only = 0, StartEnd_by_Input1_on_off = 1 and
    ''' Start_by_Input1_on__End_By_input2_on = 3.
    ''' </summary>
    Friend WithEvents RB_Starts_Ends_by_input1_on_input2_on As System.Windows.Forms.RadioButton
    Friend WithEvents LBLUnitThreshold_In_CW As System.Windows.Forms.Label
    Friend WithEvents RB_Starts_Ends_by_input1_on_off As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Starts_by_PC As System.Windows.Forms.RadioButton
    Friend WithEvents Gr_Start_End_Mode As System.Windows.Forms.GroupBox
    Friend WithEvents LBLThreshold_In_CW As System.Windows.Forms.Label
    Friend WithEvents Cbx_Unit As System.Windows.Forms.ComboBox
    Friend WithEvents LBLWork As System.Windows.Forms.Label
    ''' <summary>
    ''' The only control here declared Public rather than Friend, so code outside this assembly can
    ''' also reach the port list and its checked items.
    ''' </summary>
    Public WithEvents clstPorts As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtOpticSensorTimeout As System.Windows.Forms.TextBox
    ''' <summary>
    ''' CM_Lang is a single item. The MenuLang array beside it stays Nothing until it is ReDim'd.
    ''' </summary>
    Friend WithEvents CM_Lang As System.Windows.Forms.MenuItem
    Friend WithEvents LbLUnit As System.Windows.Forms.Label
	''' <summary>
	''' The baud-rate items carry the rate in their names, from 115200 down to 19200. The chosen
	''' rate is held in iNewBaudRate and New_baudRate_Flag, and the clicked item in BaudRateSender.
	''' </summary>
	Friend WithEvents MenuBR115200 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuBR57600 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuBR38400 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuBR28800 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuTools As System.Windows.Forms.MenuItem
	Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
	Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
	Friend WithEvents MenuBR19200 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuSelectBaudRate As System.Windows.Forms.MenuItem

	Friend Flag_Read_SpeedCorrFactorTable As Boolean
	Friend iSpeedUnitIndex As Integer
	Private Flag_SaveDefaultParamExitWimMode As Boolean
	Private iFlag_Channel_Changed As Integer
	Private bFlag_Channel_Was_Changed_By_CTRL_N As Boolean

	'Real number of channels
	Friend REAL_NumberOfChannels As Integer 'Total number of physical channels
	''' <summary>
	''' Declared without bounds, so these arrays are Nothing until ReDim. Indexing them earlier
	''' throws NullReferenceException, and the same holds for every unsized array field in this
	''' class.
	''' </summary>
	Friend ChannelCalibDate() As String
	Friend ChannelCalibTime() As String

	'Constants should be defined public, as in bas-file
	Public Const cR356_REAL_NumberOfChannels As String = "R356" & cChar13
	Public Const cW356_REAL_NumberOfChannels As String = "W356" & cChar13
	Public Const cChanBase As Integer = 1000

	'Board Parameters; True - means that it's Board's default value
	Public Board_Param_Is_Default() As Boolean 'One false - the flag is False

	
    Public Const CHN_SIZE As Integer = 4
    ''' <summary>
    ''' Read and write prefixes for parameter 8. The per-channel string arrays sA8_Date_CH,
    ''' sR8_Date_CH and sW8_Date_CH are declared beside them.
    ''' </summary>
    Public Const cR8_Date As String = "R8" & cChar13
    Public Const cW8_Date As String = "W8" & cChar13

    Public sA8_Date_CH() As String
    Public sR8_Date_CH() As String
    Public sW8_Date_CH() As String
    Private LbLDate_Text() As String
    Private LbLTime_Text() As String

    ''' <summary>
    ''' Carries the same number, 8, that appears in cR8_Date and cW8_Date. cN11_Time does the same
    ''' for R11 and W11, and cM8_Date and cM11_Time hold the matching labels.
    ''' </summary>
    Public Const cN8_Date As Integer = 8
    Public Const cM8_Date = "Date"

    Public Const cR11_Time As String = "R11" & cChar13
    Public Const cW11_Time As String = "W11" & cChar13

    Public sA11_Time_CH() As String
    Public sR11_Time_CH() As String
    Public sW11_Time_CH() As String

    Public Const cN11_Time As Integer = 11
    Public Const cM11_Time As String = "Time"

    ''' <summary>
    ''' Held as text. Converting it to Single gives 100000000, not 99999999, because a Single has
    ''' about seven significant digits. Convert to Integer, Long or Double to keep the exact value.
    ''' </summary>
    Friend Const StartWeight As String = "99999999"
    Friend giCurChan As Integer


    Private sRAddr2 As String

	''' <summary>
	''' An array of menu items that stays Nothing until sized. Each element is a reference to a
	''' MenuItem, so the same item object can also sit in a menu.
	''' </summary>
	Friend MenuLang() As System.Windows.Forms.MenuItem
	Private sArrExternParams() As String
	Private sExternParam As String

	'#### Default parameters ######
	Private Flag_Do_DefaultParam As Boolean
	Private Const Do_DefaultParam As String = "Do_DefaultParam"

	Private Prev_Name_Suspend_Resune As String 'Putted together
	Private Curr_Name_Suspend_Resune As String 'Putted together
	Private Flag_Open_ButtonWCF As Boolean
	Private Const csOperation_completed_successfully As String = "Operation completed successfully"
	Friend Const csBoardIsLocked2 As String = "Controller is locked. To release the controller by supplying the password, key <Ctrl> + 'P'."
	''' <summary>
	''' Typed Object, so reading members of the stored sender needs a cast, or late binding that
	''' works only with Option Strict Off. New_Baudrate, BaudRateSender and NewResolution_Index have
	''' the same type.
	''' </summary>
	Private SamplingRateSENDER As Object
    Private iSPI_Baudrate As Integer

    Private iFlag_SaveToBoardStarted As Integer 'Flag_Save_To_Board_Started
    Private sFull_Library_File_name As String
    Private Flag_frm_Output4_BringToFront As Boolean

    Friend Flag_Are_Data_Changed As Boolean
    Friend Flag_Before_OUTPUT4_Formload As Boolean

    Private iCommunication_Error_Counter As Integer
    Friend Flag_Show_Password_window_by_CtrL_P As Boolean
    Private Flag_Version_APPL As Boolean
    ''' <summary>
    ''' Holds a reference to a control, not a copy. The control stays reachable from the form until
    ''' this field is set to Nothing.
    ''' </summary>
    Private Ctrl_InvalidParamControl As System.Windows.Forms.Control
    Private iCard_version_EX As Integer
    ''' <summary>
    ''' A bare file name: System.IO resolves it against the process's current directory, not the
    ''' executable's folder. The same applies to cSave_Board_SORT_RANGE_Flag_txt.
    ''' </summary>
    Private Const csSerial_Number_txt As String = "Serial_Number.txt"
    ''' <summary>
    ''' Dim at class level gives Private access, so this flag and the other Dim fields below behave
    ''' like the Private fields around them.
    ''' </summary>
    Dim Flag_Allow_Find_Board_Using_AppL As Boolean

    Dim Flag_Apllication_Send_to_board_Hello As Boolean
    Private sTTT_AfterBoardReset_runs As String
    Private New_Baudrate As Object
    Dim Flag_Do_txt_enabled As Boolean

    ''' <summary>
    ''' 321-Recovery Timeout - 321: 100 milliseconds. This resets the date and time display and indexes on the screen to the current values if no key has been pressed.
    ''' </summary>
    ''' <remarks></remarks>
#Region "A321 Recovery_Timeout W321"
    ''' <summary>
    ''' The register number 321 matches the W321 write prefix. The value field is a Single while its
    ''' bounds are Integer, so comparing them widens each bound to Single.
    ''' </summary>
    Private Const cA_RecoveryTimeout As Integer = 321
    Private Const cW_RecoveryTimeout As String = "W321" & cChar13
    Private Const cD_RecoveryTimeout As String = "100"
    Private i_RecoveryTimeout As Single
    Private i_RecoveryTimeout_Min As Integer
    Private i_RecoveryTimeout_Max As Integer
#End Region

#Region "A330 MaxZeroShift W330"
    ''' <summary>
    ''' The write prefix for parameter 330 is not in this region. It is cW02_MAX_ZERO_SHIFT_N2
    ''' further down, which carries no value and needs one appended together with a terminator.
    ''' </summary>
    Private Const cA_MaxZeroShift As Integer = 330
    Private Const cD_MaxZeroShift As String = "0"
    Private fMaxZeroShift As Single
    Private fMaxZeroShift_Min As Single
    Private fMaxZeroShift_Max As Single
#End Region

#Region "A329 AllowChangeAZ_Limits W329"
    ''' <summary>
    ''' Parameter 329 keeps its default as the text "170". Its board value is an Integer,
    ''' i_AllowChangeAZ_LimitsBRD, with Integer bounds.
    ''' </summary>
    Private Const cA_AllowChangeAZ_Limits As Integer = 329
    Private Const cW_AllowChangeAZ_Limits As String = "W329" & cChar13
    Private Const cD_AllowChangeAZ_Limits As String = "170"
    Private i_AllowChangeAZ_LimitsBRD As Integer
    Private i_AllowChangeAZ_Limits_Min As Integer
    Private i_AllowChangeAZ_Limits_Max As Integer
#End Region

#Region "A312 AllowByMZ_ChangeAZLimits W312"
    ''' <summary>
    ''' Parameter 312 follows the same layout as 329: a register number, a W prefix, a text default
    ''' and an Integer board value with bounds.
    ''' </summary>
    Private Const cA_AllowByMZ_ChangeAZLimits As Integer = 312
    Private Const cW_AllowByMZ_ChangeAZLimits As String = "W312" & cChar13
    Private Const cD_AllowByMZ_ChangeAZLimits As String = "0"
    Private i_AllowByMZ_ChangeAZLimitsBRD As Integer

    Private i_AllowByMZ_ChangeAZLimits_Min As Integer
    Private i_AllowByMZ_ChangeAZLimits_Max As Integer
#End Region

    ''' <summary>
    ''' 317-Input3 (zero current) W2_317 - Input 3. Action options are 0 for no action and 1 to activate the input.
    ''' </summary>
    ''' <remarks></remarks>
#Region "A317 Input3Status W317"
    ''' <summary>
    ''' The register number is 317 and the prefix is W317. As with parameter 333 below, the status
    ''' value is held as a Single while its bounds are Integer.
    ''' </summary>
    Private Const cA_Input3xStatus As Integer = 317
    Private Const cW_Input3Status As String = "W317" & cChar13
    Private Const cD_Input3Status As String = "0"
    Private i_Input3Status As Single
    Private i_Input3Status_Min As Integer
    Private i_Input3Status_Max As Integer
#End Region

    ''' <summary>
    ''' 333-Input4 mode W2_333 - Input 4 mode. Action options are 0 for no action and 1 to activate the input.
    ''' </summary>
    ''' <remarks></remarks>
#Region "A333 Input4Status W333"
    Private Const cA_Input4Status As Integer = 333
    Private Const cW_Input4Status As String = "W333" & cChar13
    Private Const cD_Input4Status As String = "0"
    Private i_Input4Status As Single
    Private i_Input4Status_Min As Integer
    Private i_Input4Status_Max As Integer
#End Region

    ''' <summary>
    ''' Parameter 301 has both read and write prefixes. Int32 and Integer are the same 32-bit type
    ''' in Visual Basic, so the value and its bounds compare without conversion.
    ''' </summary>
    Private Const cR_RS485_address As String = "R301" & cChar13
    Private Const cW_RS485_address As String = "W301" & cChar13
    Private Const cD_RS485_adress As String = "0"
    Private i_RS485_address As Int32
    Private i_RS485_address_Min As Integer
    Private i_RS485_address_Max As Integer

    ''' <summary>
    ''' The limit 9000 is declared next to the Byte flag array. Each element of bReadAfterSave_Flag
    ''' can only hold 0 to 255, and assigning a larger value raises OverflowException.
    ''' </summary>
    Private Const ciReadAfterSave_Max As Integer = 9000
    Friend bReadAfterSave_Flag() As Byte

    ''' <summary>
    ''' 902-Auto_Stop_Time_sec
    ''' </summary>
    ''' <remarks></remarks>
#Region "Auto Stop Time(Sec) A902 W902"
    ''' <summary>
    ''' For parameter 902 only the register number is declared, together with a Single value and its
    ''' bounds. There is no read or write constant for it here.
    ''' </summary>
    Private Const cA_Auto_Stop_Time_sec As Integer = 902
    Private fAuto_Stop_Time_sec As Single
    Private fAuto_Stop_Time_sec_min As Single
    Private fAuto_Stop_Time_sec_max As Single
#End Region

    ''' <summary>
    ''' 904-BlockSize W904 This entry determines the size in milliseconds in the data memory that is allocated 
    ''' for the wim data. A period of time equal to the block size is allocated to any new data that is detected. When N seconds of memory 
    ''' storage becomes full, all new data will be ignored. The BLOCK SIZE x (MAX_BLOCKS - 1) = number of milliseconds of memory. This is 
    ''' the maximum time the controller can record wim data. This time can be increased to prevent a memory overrun by increasing the CYCLE 
    ''' TIME (sig 9). Block size should be equal to or smaller than the scan cycle time when run in CW or other no auto stop modes.
    ''' </summary>
    ''' <remarks></remarks>
#Region "BlockSize A904 W904"
    ''' <summary>
    ''' The default text already ends with cChar13. Appending it to cW_BlockSize therefore gives
    ''' "W904", terminator, "0", terminator, the same shape as the full commands such as
    ''' cW2_23_Filter1Wim.
    ''' </summary>
    Private Const cA_BlockSize As Integer = 904
    Private Const cW_BlockSize As String = "W904" & cChar13
    Private Const cD_BlockSize As String = "0" & cChar13
    Private fBlockSize As Single
    Private fBlockSize_min As Single
    Private fBlockSize_max As Single
#End Region

    Friend Flag_Save_Correction_Factor_table As Boolean
    '  W2_332 - Speed correction factor table deviation. Description: This entry determines the maximum deviation allowed 
    ''' between speed correction factors. When 2 consecutive speed correction factor entries have a deviation that is less 
    ''' than the value in this entry, the speed correction table is interpolated instead of extrapolated.
    ''' Minimum: 0.0 Maximum: 0.5 Default Value: 0.1
    ''' 
    ''' 334-CFT_Size W2_334 - Speed correction factor table size. Description: This entry requires no changes if using 
    ''' the supplied table. It is to remain at the default. Minimum: 0 Maximum: 55 
    ''' Default Value: 0 
    ''' 335-Speed CF (speed correction factor) W2_335 - Speed correction factor. Description: This entry contains the 
    ''' various speeds at which the truck was weighed to obtain the table. This is extrapolated to speeds as low as 1 
    ''' and as high as 80 m.p.h. The table values are based directly on multiple truck speeds at speeds most commonly encountered 
    ''' on weigh tariff applications and will work well on other sites if the speeds are simular. Units: miles per hour Minimum: 
    ''' 1.0 Maximum: 80.0 Default Value: 20.0 
    ''' 336-CF (speed correction factor), W2_336 - Speed correction factor table #1. Description: This entry contains the 
    ''' various speed correction factors at which the truck was weighed to obtain the table. The table values are based directly 
    ''' on multiple truck speeds at speeds most commonly encountered on weight tariff applications and will work well on other 
    ''' sites if the speeds are similar. Minimum: 0.800 Maximum: 1.200 Default Value: 1.000
    Private Const iA_CFT_DEVIA As Integer = 332
    ''' <summary>
    ''' Matches iA_CFT_DEVIA = 332. The default is kept as "0.1" so it can be sent as written. Once
    ''' parsed into f_CFT_DEVIA it becomes about 0.100000001, since a Single cannot hold 0.1
    ''' exactly.
    ''' </summary>
    Private Const cW_CFT_DEVIA As String = "W332" & cChar13
    Private Const cD_CFT_DEVIA As String = "0.1"
    Private f_CFT_DEVIA As Single
    Private f_CFT_DEVIA_min As Single
    Private f_CFT_DEVIA_max As Single

    ''' <summary>
    ''' Parameter 334 has a register number, a text default "0" and Int32 bounds, but no read or
    ''' write constant in this class.
    ''' </summary>
    Private Const iA_CFT_TableSize As Integer = 334
    Private Const cD_CFT_TableSize As String = "0"
    Private i_CFT_TableSize As Int32
    Private i_CFT_TableSize_Min As Int32
    Private i_CFT_TableSize_Max As Int32

    ''' <summary>
    ''' Parameter 335 pairs the W335 prefix with the text default "20" and a Single value and
    ''' bounds.
    ''' </summary>
    Private Const iA_CFT_Speed_CorFacTab As Integer = 335
    Private Const cW_CFT_Speed_CorFacTab As String = "W335" & cChar13
    Private Const cD_CFT_Speed_CorFacTab As String = "20"
    Private fCFT_Speed_CorFacTab As Single
    Private fCFT_Speed_CorFacTab_Min As Single
    Private fCFT_Speed_CorFacTab_Max As Single

    ''' <summary>
    ''' Unlike the other CFT register numbers this one is a variable, not a constant. It reads 0
    ''' until it is assigned.
    ''' </summary>
    Private iA_CFT_CorrFact_CorFacTab As Integer
    ''' <summary>
    ''' The text keeps three decimals for sending as written. Converted with CSng it becomes exactly
    ''' 1.
    ''' </summary>
    Private Const cD_CFT_CorrFact_CorFacTab As String = "1.000"
    Private fCFT_CorrFact_CorFacTab As Single

    Private FLAG_Save_Default_Parameters As Boolean
    Private Save_Default_Parameters_Counter As Integer
    Private Total_Default_Parameters_Counter As Integer
    Private Total_Default_Parameters_Size As Integer
    Private fProgressBarDeltaValue As Single

    ''' <summary>
    ''' A complete write: prefix W23, terminator, value 256, terminator. cW2_23_Filter12 on the next
    ''' line holds exactly the same text, so swapping one for the other changes nothing that is
    ''' sent.
    ''' </summary>
    Private Const cW2_23_Filter1Wim As String = "W23" & cChar13 & "256" & cChar13
    Private Const cW2_23_Filter12 As String = "W23" & cChar13 & "256" & cChar13
    ''' <summary>
    ''' A complete write of "0" to parameter 974, the same value as cD_CowmodeStartsByReSet. It
    ''' differs only by the position of the 2 in its name from cW_CowmodeStartsByReSet2 further
    ''' down, which is a bare prefix and needs the value appended.
    ''' </summary>
    Private Const cW2_CowmodeStartsByReSet2 As String = "W974" & cChar13 & "0" & cChar13
    '#### End Default parameters ######

    ''' <summary>
    ''' 939-Wim With PC W2_939 - WIM with PC. 1=impact, weight readings are transmitted instantly with no filtering 
    ''' or averaging. 0=wim weight readings are averaged and then transmitted at end of stabilization Entry is a 0 or 1. Default Value: 1
    ''' </summary>
    ''' <remarks></remarks>
    Public Const cW2_WIM_WITH_PC_N As String = "W939" & cChar13 & "1" & cChar13
    ''' <summary>
    ''' 940-WIM_PARAM40 W2_940 - WIM Parameter flag. This entry determines what parameters go out via communication 
    ''' when impact, stabilized and end result weights are sent. 4=instant, stabilized, end weights plus station number. 7=same as 4 
    ''' plus stabilization time and vehicle direction. Minimum: 0 Maximum: 10 Recommended Value: 4 
    ''' </summary>
    ''' <remarks></remarks>
    Public Const cW2_WIM_4PARAM40_N As String = "W940" & cChar13 & "4" & cChar13

    ''' <summary>
    ''' Identical to cW2_WIM_4PARAM40_N except for the value, 7 instead of 4. Which one is sent is
    ''' the only difference between the two settings; iWIM_PARAM40_OLD and iWIM_PARAM40_NEW are
    ''' Integer fields.
    ''' </summary>
    Public Const cW2_WIM_7PARAM40_N As String = "W940" & cChar13 & "7" & cChar13

    ''' <summary>
    ''' 941-Wim Timeout W2_941 - WIM timeout, 0-10 sec (timeout only used in WIM with PC mode). Defines the maximum 
    ''' time after the beginning of the vehicle passage that relationship must be accomplished. If this time is passed then formation 
    ''' of the standard forming the final readings is going (regardless of the accomplishment of the criteria of stabilization). Minimum: 
    ''' 1 Maximum: 10 Recommended Value: Between 4 and 6.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const cW2_WIM_TIMEOUT_N2 As String = "W941" & cChar13 & "1" & cChar13
    ''' <summary>
    ''' 941-WIM_TIMEOUT
    ''' </summary>
    ''' <remarks></remarks>
    Public Const cD2_WIM_TIMEOUT_N As String = "5"

    ''' <summary>
    ''' A complete write of 0 to parameter 315, unlike the bare prefixes such as cW_CFT_DEVIA.
    ''' </summary>
    Public Const cW2_SPEED_FORMAT_N As String = "W315" & cChar13 & "0" & cChar13

    ''' <summary>
    ''' W02_MAX_ZERO_SHIFT-is used in WIM & WIM_CW & OptiS
    ''' </summary>
    ''' <remarks></remarks>
    Public Const cW02_MAX_ZERO_SHIFT_N2 As String = "W330" & cChar13


    ''' <summary>
    ''' A complete write of 90 to parameter 331. Because the value is built in, sending a different
    ''' level needs the bare prefix instead.
    ''' </summary>
    Public Const cW2_AXLE_REPORT_LEVEL_N As String = "W331" & cChar13 & "90" & cChar13

    ''' <summary>
    ''' Nothing until an OUTPUT4 is created. A modeless form that has been closed is disposed and
    ''' cannot be shown again, so reopening it needs a new instance. Flag_Create_Output4_Form and
    ''' Flag_Output4_Form_is_open2 are the flags kept alongside it.
    ''' </summary>
    Friend frm_Output4 As OUTPUT4
    Private Flag_Create_Output4_Form As Boolean
    Public Flag_Output4_Form_is_open2 As Boolean
    Private itxtSetPointIndex As Integer

    ''' <summary>
    ''' A Private form reference with the same lifetime rule as frm_Output4.
    ''' Flag_Read_Sensors_parameters and Flag_Save_To_Board_Sensors_parameters are the flags
    ''' declared with it.
    ''' </summary>
    Private Frm_Sensors As FrmSensors

    Public Flag_User_is_Closing_Output4Form As Boolean

    Private Flag_Read_Sensors_parameters As Boolean 'Flag is set to True after Sensors Form has been open and closed for the first time
    Friend Flag_Save_To_Board_Sensors_parameters As Boolean

    Private dPBval As Single
    Private iProgressBAR_Save_Delay As Integer

    ''' <summary>
    ''' A Color is a structure. Until assigned, this field equals Color.Empty rather than any
    ''' visible colour.
    ''' </summary>
    Private cDefaultValueBackColor As System.Drawing.Color
    Private sA2DFile As String
    Private iA2DFile As Integer

    ''' <summary>
    ''' A Public array of menu items, Nothing until sized, so any class can replace the whole array
    ''' or one of its elements.
    ''' </summary>
    Public MenuItem64() As System.Windows.Forms.MenuItem
	Private sCommand_n_Result As String
	Private iCommand_n_Result As Integer
	Public iTotalNumber_of_RS485_Adresses As Integer

	Private iRS485_AdressesCounter As Integer 'To save all parameters for all RS485 addresses
	Private StabilizationCriterium_Flag As Boolean
	Private StabilizationCriteriumStartTime As Integer
	Private StabilizationCriteriumTimeLimit As Integer
	Private StabilizationCriteriumMinWgt As Single
	Private StabilizationCriteriumMaxWgt As Single

	'13.05.2010 -'--------------------Compare Versions-----------
	Private gsSelsCard_version As String 'Version to do operation (store parameters) with
	''' <summary>
	''' This is the common prefix of the seven versioned strings that follow, V1 to V7. A StartsWith
	''' test against it matches all seven at once.
	''' </summary>
	Private Const gcCommon_Card_version As String = "LCIC-4CH-V"
	Private Const gc1FILL_Card_version1 As String = "LCIC-4CH-V1"
	Private Const gc2COW_Card_version2 As String = "LCIC-4CH-V2"
	Private Const gc3WIM_Card_version3 As String = "LCIC-4CH-V3"
	Private Const gc4CATCH_Card_version4 As String = "LCIC-4CH-V4"
	Private Const gc5CHECK_Card_version5 As String = "LCIC-4CH-V5"
	Private Const gc6CATCH_Card_version6 As String = "LCIC-4CH-V6"
	Private Const gc7SORT_Card_version7 As String = "LCIC-4CH-V7"
	''' <summary>
	''' These two versions are bare digits without the common prefix, so a prefix test against
	''' gcCommon_Card_version does not match them.
	''' </summary>
	Private Const gc8Liw_Card_version8 As String = "8"
	Private Const gc9FLW_Card_version9 As String = "9"

	Private All_Boards_With_TheSameVersion_Flag As Boolean
	Private All_RS485_Boards_With_TheSameVersion_Flag As Boolean
	Private First_Save_To_All_Boards As Boolean
	Private PortCounter As Integer
	Public m_LCICPort As Integer
	''' <summary>
	''' The constant fixes the value 100. iTotalNumberOfMachines is a separate variable that starts
	''' at 0.
	''' </summary>
	Private Const ciTotalNumberOfMachines As Integer = 100
	Private iTotalNumberOfMachines As Integer
    ''' <summary>
    ''' Parameter 1149 has read and write prefixes and the text default "10". No value field with
    ''' bounds is declared for it.
    ''' </summary>
    Private Const cR_SORT_RANGE_SIZE_N As String = "R1149" & cChar13
    Private Const cW_SORT_RANGE_SIZE_N As String = "W1149" & cChar13
    Private Const cD_SORT_RANGE_SIZE As String = "10"
	Private RunSortRangesForm_Flag As Boolean
	Private iPortListTemp() As Integer 'To save ports in table one by one
	Private iRS485AddressListTemp() As Integer 'To save ports in table one by one
	Private CurrRS485Address As Integer
	Private Machine() As MachinePortsList
	'------------LIW----------------
	Private PARAM_PortNumber As Integer
	Private PARAM_Baudrate As Integer
	Private PARAM_ListboxGroup_SelectedIndex As Integer

	Private iPortGroupe() As Integer 'iPortGroup(chan)
    Private PARAM_RangeSize As Integer
    Private PARAM_UseAllMachineCard As Integer
    Private PARAM_FirstActiveRS485address As Integer

    ''' <summary>
    ''' The three SORT defaults below carry their own cChar13, as cD_BlockSize does. Each has an
    ''' Integer or Single value field with _Min and _Max bounds.
    ''' </summary>
    Private Const cR_SORT_StabilizationTime As String = "R1163" & cChar13
    Private Const cW_SORT_StabilizationTime As String = "W1163" & cChar13
    Private Const cD_SORT_StabilizationTime As String = "303" & cChar13
    Private iStabilizationTime As Integer
    Private iStabilizationTimeMin As Integer
    Private iStabilizationTimeMax As Integer

    Private Const cR_SORT_StabilizationTimeout As String = "R1168" & cChar13
    Private Const cW_SORT_StabilizationTimeout As String = "W1168" & cChar13
    Private Const cD_SORT_StabilizationTimeout As String = "308" & cChar13
    Private iSortStabilizationTimeout As Integer
    Private iSortStabilizationTimeoutMin As Integer
    Private iSortStabilizationTimeoutMax As Integer

    Private Const cR_SORT_StableDeltaWeight As String = "R1164" & cChar13
    Private Const cW_SORT_StableDeltaWeight As String = "W1164" & cChar13
    Private Const cD_SORT_StableDeltaWeight As String = "304" & cChar13
    Private fStableDeltaWeight As Single
    Private fStableDeltaWeightMin As Single
    Private fStableDeltaWeightMax As Single


	'-------------------------------
	Public fMaximumLoad As Single

	Private RS485address_Flag As Boolean

	''' <summary>
	''' Parameters 20 use the prefixes R20 and W20. The default "3" is text, while iNewSamplingRate
	''' and New_SampRate_Flag hold a newly chosen rate and whether one is pending.
	''' </summary>
	Private iNewSamplingRate As Integer
	Private Const cR20_SamplingRate As String = "R20" & cChar13
	Private Const cW20_SamplingRate As String = "W20" & cChar13
	Private Const cD20_SamplingRate As String = "3"
	Private New_SampRate_Flag As Boolean
	''' <summary>
	''' In Visual Basic, one As clause after a comma list types every name in it, so all three
	''' fields are Single.
	''' </summary>
	Private fTransmitReding, fTransmitRedingOld, fTransmitRedingNew As Single
	''' <summary>
	''' 52734 divided by 3 is exactly 17578, the same as cMaxSamplingRate and cSR17578Max.
	''' </summary>
	Private Const cMaxTansmitImpuls As Single = 52734
	Private Const cMinTansmitImpuls As Single = 3
	Private Const cMaxSamplingRate As Single = 17578
	''' <summary>
	''' The floor is 100, below the smallest menu preset cSR200 = 200. The variable limits
	''' iMaxSamplingRate and iMinSamplingRate on the next lines are Singles that read 0 until set.
	''' </summary>
	Private Const cMinSamplingRate As Single = 100
	Private iMaxSamplingRate As Single
	Private iMinSamplingRate As Single

	''' <summary>
	''' There are fifteen preset rates from 17578 down to 200, one for each MenuSR item declared at
	''' the top.
	''' </summary>
	Private Const cSR17578Max As Integer = 17578
	Private Const cSR12500 As Integer = 12500
	Private Const cSR10000 As Integer = 10000
	Private Const cSR8500 As Integer = 8500
	Private Const cSR5000 As Integer = 5000
	Private Const cSR4000 As Integer = 4000
	Private Const cSR3000 As Integer = 3000
	Private Const cSR2000 As Integer = 2000
	Private Const cSR1500 As Integer = 1500
	Private Const cSR1000 As Integer = 1000
	Private Const cSR800 As Integer = 800
	Private Const cSR500 As Integer = 500
	Private Const cSR400 As Integer = 400
	Private Const cSR300 As Integer = 300
	Private Const cSR200 As Integer = 200

	'Devision 
	Private Const cSR17578Max_B As Integer = 3
	''' <summary>
	''' Each _B divisor pairs by name with a rate above and grows as the rate falls, from 3 up to
	''' 263. The quotient cMaxTansmitImpuls / divisor lies at or just above the paired rate, for
	''' example 52734 / 3 = 17578, 52734 / 52 ≈ 1014 and 52734 / 263 ≈ 200.5.
	''' </summary>
	Private Const cSR12500_B As Integer = 4
	Private Const cSR10000_B As Integer = 5
	Private Const cSR8500_B As Integer = 6
	Private Const cSR5000_B As Integer = 10
	Private Const cSR4000_B As Integer = 13
	Private Const cSR3000_B As Integer = 17
	Private Const cSR2000_B As Integer = 26
	Private Const cSR1500_B As Integer = 35
	Private Const cSR1000_B As Integer = 52
	Private Const cSR800_B As Integer = 65
	Private Const cSR500_B As Integer = 105
	Private Const cSR400_B As Integer = 131
	Private Const cSR300_B As Integer = 175
	Private Const cSR200_B As Integer = 263

	'SCI
	Private Const cSR_sci1900_br115200pc As Integer = 1900
	''' <summary>
	''' Three SCI rates, 1900, 1000 and 500. Only the 1900 rate has several divisors, 3 to 7; the
	''' other two have one each, 50 and 100.
	''' </summary>
	Private Const cSR_sci1000_br115200pc As Integer = 1000
	Private Const cSR_sci500_br115200pc As Integer = 500

	Private Const cSR_sci_1900_br115200pc_3_B As Integer = 3
	Private Const cSR_sci_1900_br115200pc_4_B As Integer = 4
	Private Const cSR_sci_1900_br115200pc_5_B As Integer = 5
	Private Const cSR_sci_1900_br115200pc_6_B As Integer = 6
	Private Const cSR_sci_1900_br115200pc_7_B As Integer = 7
	Private Const cSR_sci_1000_br115200pc_50_B As Integer = 50
	Private Const cSR_sci_500_br115200pc_100_B As Integer = 100

	'--------------Simulator-----------
	Friend SimulatorForm As frmWimSimulator

	Private Invalid_FileName_Flag As Boolean
	Private sInvalidChars As String
	''' <summary>
	''' Three Integer start times for the same label. Each starts at 0 until set.
	''' </summary>
	Private LbLWork2_is_Visible_Start_time As Integer
	Private LbLWork2_is_Visible_Start_time1 As Integer
	Private LbLWork2_is_Visible_Start_time2 As Integer
	'---------------- The variables which will be changed only after the Save button is pressed ---------
	Private ValidLibName As String
	''' <summary>
	''' Snapshot fields are kept as Strings for typed values and as Booleans for on/off options.
	''' Restoring a String snapshot puts back the exact text, including its number format.
	''' </summary>
	Private UnReLibName As String
	Private UnReFilter1 As String
	Private UnReFilter2 As String
	Private UnReDecimator As String
	Private UnReAutoZeroMax As String
	Private UnReAutoZeroMin As String
	Private UnReRS485address As String
	Private UnReAutoZero_TimeLimit As String
	Private UnReGetResultsimmediately2 As Boolean
	Private UnReSplitted_1st_Batch As Boolean
	Private UnRemodeStartsByReSet As Boolean
	Private UnReChkRS485address As Boolean
	Private UnReSetpoint1 As String
	Private UnReSetpoint2 As String
	Private UnReSetpoint3 As String
	Private UnReSlowSpeedAmount As String
	Private UnReDeltaTime_ms As String
	Private UnReHiLimit As String
	Private UnReLoLimit As String
	Private UnReStartFromNumber As String
	Private UnReTareHiLimit As String
	Private UnReTareLoLimit As String
	Private UnReBufferSize As String
	Private UnReStabilizationTimeout As String
	Private UnReFill_Timeout As String
	Private UnReWeightInterval As String
	Private UnReWim_Timeout As String
	Private UnReWithPC As String
	Private UnReAutoZeroAct As Boolean
    Private UnRe_OptFillingBy_1 As Boolean
    Private UnRe_OptFillingBy_2 As Boolean
    Private UnRe_Option1_1 As Boolean
    Private UnRe_Option1_2 As Boolean
	Private UnReSetPointIndex As String
	Private UnReAutoCorrection As Boolean
	Private UnReAutoTare As Boolean
	Private UnReLazyFillingActive As Boolean

	''' <summary>
	''' Microsoft.VisualBasic.Collection objects are Nothing until created with New. Their items are
	''' numbered from 1, not 0, and keys are compared without regard to case.
	''' </summary>
	Friend Coll As Collection
	Friend Coll_Common As Collection
	Friend Coll_Wim As Collection
	Friend Coll_FILL As Collection
	Private Board_isBuzy_by_another_Application As Boolean
    Private PrevLbLNext_Text As String
    ''' <summary>
    ''' A Boolean array, Nothing until sized. Each element starts False after a ReDim.
    ''' </summary>
    Private sOld_Value_flag() As Boolean
    Private Port_Stop_Flag As Boolean
    Private Port_Cont_Flag As Boolean
    Private LbLFilter1_Text As String
    Private LbLFilter2_Text As String
    Private lblDecimator_Text As String
    Private LbLFilter1D_Text As String
    Private LbLFilter2D_Text As String
    Private lblDecimatorD_Text As String
    Private i_Wim_TimeoutD_Text As String
    Private LbLFilter1D__Text As String
    Private LbLFilter2D__Text As String
    Private lblDecimatorD__Text As String
    Private i_Wim_TimeoutD__Text As String
    Private MouseDown_True__Up_False_Flag As Boolean
    Private Control_B As Boolean
    Private Is_Default_Value As Boolean
    Private Const Show_frequency As Integer = 5
    Private fCard_version As Single 'Card_version
    Private contr As System.Windows.Forms.Control
    Private fResponse As Double 'return true  if its default value
    Private Timer_counter As Integer
    Private Cursor_X_CFT As Integer
    Private Cursor_Y_CFT As Integer
    Private Cursor_Xb As Integer
    Private Cursor_Yb As Integer
    Private User_Clicked_on_Form_Flag As Boolean
    Friend Save_Board_Flag As Boolean
    Private Data1_are_changed_Flag As Boolean
    Private Data2_are_changed_Flag As Boolean
    Private DataD_are_changed_Flag As Boolean
    Private Data_are_changed_Flag As Boolean
    Private Stability_Flag As Boolean
	''' <summary>
	''' Long is 64-bit, so these extremes can hold values beyond the Integer range used by
	''' iF_A_T_A2D_CurMax and iF_A_T_A2D_CurMin.
	''' </summary>
	Private Max_A2D As Long
	Private Min_A2D As Long
	Private sLibName As String
    Private iFilter1 As Integer
	Private ProgressBar_max As Integer
	''' <summary>
	''' The default of 100 lies inside the range 2 to 1000, so it passes a range check without
	''' adjustment. iFilter1 starts at 0, which is below the minimum until assigned.
	''' </summary>
	Private Const ciFilter_Min As Integer = 2
    Private Const ciFilter_Max As Integer = 1000
    Private Const ciFilter_default As Integer = 100
    ''' <summary>
    ''' Four start-mode codes: 0, 1, 3 and 4. No constant here takes the value 2.
    ''' </summary>
    Private Const Start_by_PC_only As Integer = 0
    Private Const StartEnd_by_Input1_on_off As Integer = 1
    Private Const Start_by_Input1_on__End_By_input2_on As Integer = 3
    Private Const SendResultImmediatelly As Integer = 4
    ''' <summary>
    ''' The _Card set and the _PC set below are parallel Integers, one per start-mode code. Both
    ''' sets start at 0.
    ''' </summary>
    Private iStart_by_PC_only_Card As Integer
    Private iStartEnd_by_Input1_on_off_Card As Integer
	Private iStartByInp1on_EndByInp2onCard As Integer
	Private iSendResultImmediatelly_Card As Integer

    Private iStart_by_PC_only_PC As Integer
    Private iStartEnd_by_Input1_on_off_PC As Integer
    Private iStartByInp1on_EndByInp2on_PC As Integer
    Private iSendResultImmediatelly_PC As Integer
    ''' <summary>
    ''' Byte holds 0 to 255, and assigning a negative index raises OverflowException. For example, a
    ''' ComboBox's -1 for no selection cannot be stored here.
    ''' </summary>
    Private PrevRadioButtonIndex As Byte
    Private CurrRadioButtonIndex As Byte
    Private sCard_version As String
    Private Activated_form_Flag As Boolean
    Private Detected_Driver As String
    Private m_IsLCICFound As Boolean
    ''' <summary>
    ''' Declared as Public variables despite the c prefix, so both read 0 until set and any class
    ''' can change them.
    ''' </summary>
    Public cMaxNumberOfPorts As Integer
    Public RealMaxNumberOfPorts As Integer
    Private NumDevs As Integer
    Public Serial_Number() As String
    Private PortType As String
    Private CommunicationStatus As Boolean
    Private NotNumberCounter As Integer
    Private New_baudRate_Flag As Boolean
    Private iNewBaudRate As Integer
    Private BaudRateSender As Object
    ''' <summary>
    ''' Filling_By starts at 0, which is neither Filling_By_Weight = 1 nor Filling_By_Time = 2,
    ''' until it is assigned.
    ''' </summary>
    Private Filling_By As Integer
	Private Const Filling_By_Weight As Integer = 1
	Private Const Filling_By_Time As Integer = 2
	''' <summary>
	''' In Windows Forms text with mnemonics on, &amp;&amp; shows as a single ampersand, so a label
	''' displays "Stabilization Criterion (Tare &amp; Stop)".
	''' </summary>
	Private Const csStabilizationCriterionTareStop As String = "Stabilization Criterion (Tare && Stop)"
	Private Const csStabilizationCriterionStop As String = "Stabilization Criterion (Stop)"

	Private Setpoint_toolTip_Flag As Boolean
    ''' <summary>
    ''' A format string and a Single resolution kept side by side. Changing one without the other
    ''' leaves them describing different resolutions.
    ''' </summary>
    Private gsCurResolutionFormat As String 'For Set SetPoint 
    Private gfCurResolution As Single 'For Set SetPoint 
    Private i_FiLL_by As Integer
    Public i_FiLL_by_Start As Integer
	Private i_Option1 As Integer
	Private i_Option1_Start As Integer
	Private Save_all_parameters_Flag As Boolean
	Private Save_all_parameters_Flag2 As Boolean
    ''' <summary>
    ''' Each setpoint and fill value is Public so other classes can read and set it, while its _Min
    ''' and _Max bounds stay Private to this form.
    ''' </summary>
    Public f_BufferSize As Single
    Private f_BufferSize_Min As Single
    Private f_BufferSize_Max As Single
    Public f_Setpoint1 As Single
    Private f_Setpoint1_Min As Single
    Private f_Setpoint1_Max As Single
    Public f_Setpoint2 As Single
    Private f_Setpoint2_Min As Single
    Private f_Setpoint2_Max As Single
    Public f_Setpoint3 As Single
    Private f_Setpoint3_Min As Single
    Private f_Setpoint3_Max As Single
    Public i_Setpoint_Index As Single ' 4Ch numder of Setpoint_Index
	Private i_Setpoint_Index_Min As Single
	Private i_Setpoint_Index_Max As Single
	Public f_SlowSpeedAmount As Single 'Final Contact Amount
	Private f_SlowSpeedAmount_Min As Single
	Private f_SlowSpeedAmount_Max As Single
	Public f_StartFromNumber As Single
	Private f_StartFromNumber_Min As Single
	Private f_StartFromNumber_Max As Single
	Public f_TareHiLimit As Single
	Private f_TareHiLimit_Min As Single
	Private f_TareHiLimit_Max As Single
	Public f_TareLoLimit As Single
	Private f_TareLoLimit_Min As Single
	Private f_TareLoLimit_Max As Single
    Public f_DeltaTime As Single 'F2_Fill_time_Weight_Interval_ms
    Private f_TareTime_Min As Single
    Private f_TareTime_Max As Single
    Public f_StabilizationTimeout As Single
    Private f_TareTimeout_Min As Single
    Private f_TareTimeout_Max As Single
    Public f_Limit_in_procent As Single
    Private f_Limit_in_procent_Min As Single
    Private f_Limit_in_procent_Max As Single
    Public f_WeightInterval As Single
	Private f_WeightInterval_Min As Single
	Private f_WeightInterval_Max As Single
	Public f_Fill_Timeout As Single
    Private f_Fill_Timeout_sec As Single
    Private f_Fill_Timeout_Min As Single
    Private f_Fill_Timeout_Max As Single
	''' <summary>
	''' The i_ fields are Public Integers; each txt_ partner is a Private Integer beside it. All of
	''' them start at 0.
	''' </summary>
	Public i_AutoTareAct_Fill As Integer
	Private txt_AutoTareAct_Fill As Integer
	Public i_LazyAct_Fill As Integer
	Private txt_LazyTareAct_Fill As Integer
	Public i_AutoCorrection As Integer
	Private txt_AutoCorrection As Integer
	Public i_Splitted1stBatch As Integer
	Private txt_Splitted1stBatch As Integer
	Private Library_File_name As String

	''' <summary>
	''' The WIM values and their bounds are all Private and all start at 0 until read or defaulted.
	''' </summary>
	Private f_Threshold As Single
	Private f_Threshold_Min As Single
	Private f_Threshold_Max As Single
	Private f_ScaleWidth As Single
	Private f_ScaleWidth_Min As Single
	Private f_ScaleWidth_Max As Single
	Private i_Wim_Timeout As Integer
	Private i_Wim_Timeout_Min As Integer
	Private i_Wim_Timeout_Max As Integer
	Private f_WIM_KOEF As Single
	Private f_WIM_KOEF_Min As Single
	Private f_WIM_KOEF_Max As Single
	Private i_SpeedFilter As Integer
	Private i_SpeedFilter_Min As Integer
	Private i_SpeedFilter_Max As Integer
	Private i_ZeroFilter As Integer
	Private i_ZeroFilter_Min As Integer
	Private i_ZeroFilter_Max As Integer
    ''' <summary>
    ''' Fixed bounds of 0.1 to 999.9. As Singles, 0.1 is about 0.100000001 and 999.9 about
    ''' 999.900024, so an equality test against typed text can miss by that amount.
    ''' </summary>
    Private f_MaxSpeed As Single
    Private Const cf_MaxSpeed_Min As Single = 0.1
    Private Const cf_MaxSpeed_Max As Single = 999.9
    Private f_SpeedCorrectionFactor As Single
    ''' <summary>
    ''' A ratio bounded to 0.5 to 2. Both bounds are exact in Single, so comparisons at the edges
    ''' behave as written.
    ''' </summary>
    Private Const cf_SpeedCorrectionFactor_Min As Single = 0.5
    Private Const cf_SpeedCorrectionFactor_Max As Single = 2
    Private i_WIM_WITH_PC_D As Integer
    Private i_WIM_PARAM40_D As Integer
    Private f_AutoZero_TimeLimit As Single
    Private f_AutoZero_TimeLimit_Min As Single
    Private f_Autozero_TimeLimit_Max As Single
    Private i_AutoZeroAct As Integer
    Private txt_AutoZeroAct As Integer
    Private i_AutoZeroAct_Min As Integer
    Private i_AutoZeroAct_Max As Integer
    Private f_AutoZeroMin As Single
    Private f_AutoZeroMin_Min As Single
    Private f_AutoZeroMin_Max As Single
    Private f_AutoZeroMax As Single
    Private f_AutoZeroMax_Min As Single
    Private f_AutoZeroMax_Max As Single

    ''' <summary>
    ''' Parameters 971 to 973 have read and write prefixes. The threshold defaults are "350" in and
    ''' "250" out, and the rate default is "50".
    ''' </summary>
    Private Const cR_CowThreshold_In As String = "R971" & cChar13
    Private Const cW_CowThreshold_In As String = "W971" & cChar13
    Private Const cD_CowThreshold_In As String = "350"
    Private Const cR_CowThreshold_Out As String = "R972" & cChar13
    Private Const cW_CowThreshold_Out As String = "W972" & cChar13
    Private Const cD_CowThreshold_Out As String = "250"
    Private Const cR_CowSamplingRate As String = "R973" & cChar13
    Private Const cW_CowSamplingRate As String = "W973" & cChar13
    Private Const cD_CowSamplingRate As String = "50"

    ''' <summary>
    ''' Both constants here are bare prefixes. The complete write of "0" is
    ''' cW2_CowmodeStartsByReSet2, declared higher up.
    ''' </summary>
    Private Const cR_CowmodeStartsByReSet As String = "R974" & cChar13
    Private Const cW_CowmodeStartsByReSet2 As String = "W974" & cChar13
    Private Const cD_CowmodeStartsByReSet As String = "0"


    ''' <summary>
    ''' Cow value triples, all Private Singles that start at 0. This includes the start-by-reset
    ''' option, which is held as a Single like the thresholds.
    ''' </summary>
    Private f_CowThreshold_In As Single
    Private f_CowThreshold_In_Min As Single
    Private f_CowThreshold_In_Max As Single
    Private f_CowThreshold_Out As Single
    Private f_CowThreshold_Out_Min As Single
    Private f_CowThreshold_Out_Max As Single
    Private f_CowSamplingRate As Single
    Private f_CowSamplingRate_Min As Single
    Private f_CowSamplingRate_Max As Single
    Private f_CowmodeStartsByReSet As Single
    Private f_CowmodeStartsByReSet_Min As Single
    Private f_CowmodeStartsByReSet_Max As Single

    ''' <summary>
    ''' The txt_ and i_ Integers come in pairs. i_WiMStartByReSet_PC and i_WIMStartByReSet_BRD carry
    ''' the same option under two suffixes.
    ''' </summary>
    Private txt_With_PC As Integer
    Private i_With_PC As Integer
    Private txt_Resultsimmediatelly As Integer
    Private i_Resultsimmediatelly As Integer
    Private txt_Acttivate_Auto_Tare As Integer
    Private i_Acttivate_Auto_Tare As Integer
    Private txt_CowStartByReSet As Integer
    Private i_CowStartByReSet As Integer
    Private txt_CwStartByReSet As Integer
    Private i_WiMStartByReSet_PC As Integer
    Private i_WIMStartByReSet_BRD As Integer
    Private txt_RS485_address As Integer
    Private i_RS485_address1 As Integer
    Private txt_RS485_address1 As Integer
		
    Private NewResolution_Index As Object
	''' <summary>
	''' Current and previous status strings start as Nothing. Comparing Nothing with "" using = in
	''' Visual Basic gives True.
	''' </summary>
	Private Cur__Output_Status_String As String
	Private Prev_Output_Status_String As String 'Prev_Output_Status_String

    ''' <summary>
    ''' Parameter 1105 has read and write prefixes. Its default "0" carries its own cChar13, as does
    ''' the timeout default for 1107 below.
    ''' </summary>
    Private Const cR_CATCH_W_OpticSensorInUse As String = "R1105" & cChar13
    Private Const cW_CATCH_W_OpticSensorInUse As String = "W1105" & cChar13
    Private Const cD_CATCH_W_OpticSensorInUse As String = "0" & cChar13
    Private Const cR_CATCH_W_OpticSensorTimeout As String = "R1107" & cChar13
    Private Const cW_CATCH_W_OpticSensorTimeout As String = "W1107" & cChar13
    ''' <summary>
    ''' 1107-T_o_sensor.A = "Sensor Timeout"; V_min = 2; V_max = 12000; V_def = 10000; STR_V_def = 10000; par_ind = 14; IND = 3; LCIC_Name = ""; LCICUnit = "TimeMS". W2_1107- 
    ''' Optic Sensor Timeout. Description: A vehicle must pass by the optical sensor in less time than this entry in order to be detected. When 
    ''' the stabilization criterion (tilt sensor or load sensor) is set to TIMEOUT, it defines the maximum period of time where the system will 
    ''' wait for the stabilization criterion to become valid. After the timeout, the final values will be calculated regardless if the truck has 
    ''' stabilized or not. Units: milliseconds Minimum: 2 Maximum: 12000 Default Value: 10000
    ''' </summary>
    ''' <remarks></remarks>
    Private Const cD_CATCH_W_OpticSensorTimeout As String = "10000" & cChar13

    ''' <summary>
    ''' The impact level default "50" has no terminator, unlike the sensor defaults above. The
    ''' threshold-in default "350" is the same text as cD_CowThreshold_In.
    ''' </summary>
    Private Const cR_CATCH_W_ImpactLevel As String = "R1209" & cChar13
    Private Const cW_CATCH_W_ImpactLevel As String = "W1209" & cChar13
    Private Const cD_CATCH_W_ImpactLevel As String = "50"
    Private Const cR_CATCH_W_Threshold_In As String = "R1071" & cChar13
    Private Const cW_CATCH_W_Threshold_In As String = "W1071" & cChar13
    Private Const cD_CATCH_W_Threshold_In As String = "350"
    Private Const cR_CATCH_W_MinTimeMS_onScale As String = "R1113" & cChar13
    Private Const cW_CATCH_W_MinTimeMS_onScale As String = "W1113" & cChar13
    ''' <summary>
    ''' 1113-T_mim.A = "Min Time on Scale"; V_min = 1; V_max = 60000; V_def = 250; STR_V_def = 250; par_ind = 18; IND = 4; LCIC_Name = ""; LCICUnit = "TimeMS". W2_1113- 
    ''' Tare Timeout. Description: This Entry defines the amount of time between the trigger and the instant the system looks for a zero 
    ''' or tare reading. Alternately, this delay defines the time when the beginning of the active state for slow (3 speed modes) starts filling. Units: miliseconds Minimum: 0.1 Maximum: 10.0 Default Value: 0.8
    ''' </summary>
    ''' <remarks></remarks>
    Private Const cD_CATCH_W_MinTimeMS_onScale As String = "250"
    ''' <summary>
    ''' Parameter 1073's rate default "50" is the same text as cD_CowSamplingRate. The average
    ''' factor 1104 below has prefixes and a default but no value field here.
    ''' </summary>
    Private Const cR_CATCH_W_SamplingRate As String = "R1073" & cChar13
    Private Const cW_CATCH_W_SamplingRate As String = "W1073" & cChar13
    Private Const cD_CATCH_W_SamplingRate As String = "50"

    Private Const cR_CATCH_W_Average_factor As String = "R1104" & cChar13
    Private Const cW_CATCH_W_Average_factor As String = "W1104" & cChar13
    Private Const cD_CATCH_W_Average_factor As String = "50"

    ''' <summary>
    ''' CATCH_W value triples, all Private Singles that start at 0 until read or defaulted.
    ''' </summary>
    Private f_CATCH_W_Threshold_In As Single
    Private f_CATCH_W_Threshold_In_Min As Single
    Private f_CATCH_W_Threshold_In_Max As Single
    Private f_CATCH_W_OpticSensorTimeout As Single
    Private f_CATCH_W_OpticSensorTimeout_Min As Single
    Private f_CATCH_W_OpticSensorTimeout_Max As Single
    Private f_CATCH_W_ImpactLevel As Single
    Private f_CATCH_W_ImpactLevel_Min As Single
    Private f_CATCH_W_ImpactLevel_Max As Single
    Private f_CATCH_W_MinTimeMS_onScale As Single

    Private f_CATCH_W_MinTimeMS_onScale_Min As Single
    Private f_CATCH_W_MinTimeMS_onScale_Max As Single

    Private f_CATCH_W_SamplingRate As Single
    Private f_CATCH_W_SamplingRate_Min As Single
    Private f_CATCH_W_SamplingRate_Max As Single
    Private f_CATCH_W_modeStartsByReSet As Single
    Private f_CATCH_W_modeStartsByReSet_Min As Single
    Private f_CATCH_W_modeStartsByReSet_Max As Single

    Private txt_CATCH_W_StartByReSet As Integer
    Private i_CATCH_W_StartByReSet As Integer
    Private txt_Fill_W_StartByReSet As Integer
    Private i_Fill_W_StartByReSet As Integer
    Private iReaD_CATCH_W_OpticSensorInUse As Integer

    ''' <summary>
    ''' Unlike most defaults this one is an Integer, 10, not text. It lies inside its Single bounds
    ''' of 1 to 20.
    ''' </summary>
    Private Const sR_Start_WgtAuto_Timeout_ms As String = "R1201" & cChar13
    Private Const csW_Start_WgtAuto_Timeout_ms As String = "W1201" & cChar13
    Private Const cD_Start_WgtAuto_Timeout_ms As Integer = 10
    Private Const cMin_Start_WgtAuto_Timeout_ms As Single = 1
    Private Const cMax_Start_WgtAuto_Timeout_ms As Single = 20
    Private fStart_WgtAuto_Timeout_ms As Single
    ''' <summary>
    ''' Both percentage defaults lie inside their bounds: 40 in 1 to 50, and 25 in 1 to 40.
    ''' </summary>
    Private Const cD_Interval_perc As Single = 40
    Private fInterval_perc As Single
    Private Const cMin_Interval_perc As Single = 1
    Private Const cMax_Interval_perc As Single = 50
    Private Const cD_StartInterval_perc As Single = 25
    Private fStartInterval_perc As Single
    Private Const cMin_StartInterval_perc As Single = 1
    Private Const cMax_StartInterval_perc As Single = 40
    Private Const cSampling_rate_sec As Double = 0.0000948155 'sec for 255000 bouds rate

    Private Weight_width_M As Single
    Private f_WIM_MAX_SPEED As Single
    Private Min_Ind_Limit As Integer
    Private AccumulatedDelta As Integer
    Private AccumulatedDelta2 As Integer
    ''' <summary>
    ''' A fixed limit of 500, next to Integer delta accumulators that start at 0.
    ''' </summary>
    Private Const MAX_LOCAL_MAX As Integer = 500
    ''' <summary>
    ''' Parameter 910 has an Integer default of 1. The bounds cMin_AccumulatedDelta and
    ''' cMax_AccumulatedDelta are variables, not constants, so both read 0 until set.
    ''' </summary>
    Private Const cR_AccumulatedDelta As String = "R910" & cChar13
    Private Const cW_AccumulatedDelta As String = "W910" & cChar13
    Private Const cD_AccumulatedDelta As Integer = 1
    Private iAccumulatedDelta As Integer
    Private cMin_AccumulatedDelta As Integer

    Private cMax_AccumulatedDelta As Integer
    ''' <summary>
    ''' Shares the 0.1 to 999.9 range with the max speed bounds. The default 30 is inside it;
    ''' f_ExpectedSpeed and fExpectedSpeed are separate Single fields.
    ''' </summary>
    Private Const cD_ExpectedSpeed As Single = 30
    Private f_ExpectedSpeed As Single
    Private Const cMin_ExpectedSpeed As Single = 0.1
    Private Const cfMax_ExpectedSpeed As Single = 999.9
    Private fExpectedSpeed As Single
    ''' <summary>
    ''' Parameters 358 and 357 both use millisecond bounds of 0 to 10000. Their defaults, 50 and 0,
    ''' lie within them, the second at the lower edge.
    ''' </summary>
    Private Const cR_MinTimeOnScale As String = "R358" & cChar13
    Private Const cW_MinTimeOnScale As String = "W358" & cChar13
    Private Const cD_MinTimeOnScale As Single = 50
    Private fMinTimeOnScale As Single
    Private Const cMin_MinTimeOnScale As Single = 0 'ms
    Private Const cMax_MinTimeOnScale As Single = 10000 'ms
    Private Const cR_MaxTimeBTW_LR As String = "R357" & cChar13
    Private Const cW_MaxTimeBTW_LR As String = "W357" & cChar13
    Private Const cD_MaxTimeBTW_LR As Single = 0
    Private fMaxTimeBTW_LR As Single
    Private Const cMin_MaxTimeBTW_LR As Single = 0 'ms
    Private Const cMax_MaxTimeBTW_LR As Single = 10000 'ms
    Private AutoTx_Timer As Integer
    Private iSTABILIZATION_TIMEOUT As Integer
    Private iDELTA_TIME As Integer
    Private iEND_STABILIZATION_WGT As Integer
    Private iStabilization_Start_Timeout As Integer
    Private iStabilization_Start_Delta_Time As Integer
    ''' <summary>
    ''' iCurrentTimer-iF_OnStabilization_Time
    ''' </summary>
    ''' <remarks></remarks>
    Private DLT_F2 As Integer
    ''' <summary>
    ''' An Integer counter that starts at 0. It sits beside A2D extremes that are Integer, with a
    ''' Byte count that wraps its range at 255.
    ''' </summary>
    Private iA_T_Counter As Integer

    Private iF_A_T_A2D_CurMax As Integer
    Private iF_A_T_A2D_CurMin As Integer
    Private chF_A_T_A2D_MinMaxCount As Byte
    ''' <summary>
    ''' Four distinct fixed values, 1500, 500, 50 and 5, ordered from largest to smallest.
    ''' </summary>
    Private Const cStabilizationTimeout As Integer = 1500
    Private Const cStabilizationIsDeltaTime As Integer = 500
    Private Const cStabilizationIsTrue As Integer = 50
    Private Const cStabilizationIsNotDefined As Integer = 5
    Private StabilizationStatus As Integer
    ''' <summary>
    ''' Integer zero and Single gain are kept separately, so the gain can hold fractions while the
    ''' zero stays whole.
    ''' </summary>
    Private iCalibZero As Integer
    Private fCalibGain As Single
    ''' <summary>
    ''' The break is written as vbLf followed by vbCr, which places the recommendation on a new
    ''' line.
    ''' </summary>
    Private Const cStabilizationCriterionIsToStrict As String = "Warning: Current readings indicate that your Stabilization Criterion is too strong." & vbLf & vbCr & " Recommendation: Increase Delta Weight and/or decrease Delta Time."
    Friend Read_Simulator_Param_Flag As Boolean
	Friend Save_Simulator_Param_Flag As Boolean
	Private Const cSave_Board_SORT_RANGE_Flag_txt As String = "Save_Board_SORT_RANGE_Flag.txt"
	''' <summary>
	''' Two distinct comparison codes, 0 and 1.
	''' </summary>
	Private Const cLess As Integer = 0
	Private Const cLess_and_EQ As Integer = 1
	Private DefaultParamFlag As Boolean
	Private GrWim_Parameters_Flag As Boolean
	Private oldtxtWeigh As String
	''' <summary>
	''' toolTip1 is Private. toolTip_Big is Friend, so other classes in the assembly can set text on
	''' it.
	''' </summary>
	Private toolTip1 As System.Windows.Forms.ToolTip
	Friend toolTip_Big As System.Windows.Forms.ToolTip
	Private A2D_WGT_Flag As Boolean 'a2d
	Private WGT_Flag As Boolean 'fl
	Private Activated_form_End_Flag As Boolean
	Private Overflow_Flag As Boolean
	Private Overflow_Zero_Flag As Boolean
	Private Overflow_Sample_Weight_Flag As Boolean

	''' <summary>
	''' Components added to this container are disposed when it is disposed. A component created
	''' outside it has to be disposed separately.
	''' </summary>
	Private components As System.ComponentModel.IContainer

	Private MouseX As Integer
	Private MouseY As Integer
	Private MouseXprev As Integer
	Private MouseYprev As Integer

	'----------------Save Board---------Default paramneters----
	Private iFlag_txtError As Integer
	Private iWIM_PARAM40_OLD As Integer
	Private iWIM_PARAM40_NEW As Integer
	Private bFlag_toAllowToDoNewMemTest As Boolean
	Private Flag_Default_baudrate As Boolean
	Private Flag_Sampling_Rate As String
	Private Flag_Default_paparm_Operation_completed_successfully As Boolean
	''' <summary>
	''' Duration and start time are Integers in milliseconds. Elapsed time is the current time minus
	''' ErrMessageStartTime, compared against ErrMessageDuration_ms.
	''' </summary>
	Private ErrMessageDuration_ms As Integer
	Private ErrMessageStartTime As Integer
	Private Const csMore2 As String = "More"
	Private Const csLess As String = "Less"
	''' <summary>
	''' Three type codes, 1 to 3. MinMaxLimitationTypeBRD starts at 0, which matches none of them
	''' until assigned.
	''' </summary>
	Private Const ciFixed As Integer = 1
	Private Const ciFloating As Integer = 2
	Private Const ciSemiFloating As Integer = 3
	Private MinMaxLimitationTypeBRD As Integer
	Private ic As Integer
	Private PrevTime_ms As Integer
	Private CurTime_ms As Integer
	''' <summary>
	''' A Friend Const fixed at True, so the compiler folds any If that tests it. Changing it means
	''' rebuilding, not setting it at run time.
	''' </summary>
	Friend Const Flag_Do_mainLoop_with_timer As Boolean = True
End Class
