' Declares the state of a Windows Forms weighing screen: control references with WithEvents, fixed
' display texts, integer state codes for the main LED and the truck workflow, strings named R or W
' that end in a carriage return, with defaults held as text, and buffers for filtering, history
' and I/O. Every field is class-level, so its value lasts as long as the form instance and every
' method of the class sees the same copy. Integer state fields start at 0, which is the waiting,
' not-ready or dynamic code for the main LED, truck status and weighing mode groups. Every array
' field is declared without bounds and stays Nothing until it is sized, so nothing may index one
' before it is allocated.
Imports System.IO.Ports
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Messaging
Imports System.Math

Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A class-level Dim makes this field, and every other Dim field here, Private to the form. As
    ''' a Boolean it starts False.
    ''' </summary>
    Dim GetResultsImmediatellyOff As Boolean

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls. Assigning a new control to one of
    ''' these fields moves its handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents CMenuReject As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' This one is Public while the neighbouring controls are Friend, so code outside the assembly
    ''' can reach it as well.
    ''' </summary>
    Public WithEvents clstPorts As System.Windows.Forms.CheckedListBox
    Friend WithEvents LbLSerialNumberD As System.Windows.Forms.Label
    Friend WithEvents GrHuntingControl As System.Windows.Forms.GroupBox
    Friend WithEvents btnStop As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents LbLStabilityComments As System.Windows.Forms.Label
    Friend WithEvents btnStart As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents GrStatus As System.Windows.Forms.GroupBox
    Friend WithEvents LbLStability As System.Windows.Forms.Label
    Friend WithEvents LbLStatus As System.Windows.Forms.Label
    Friend WithEvents GrAxlesAll As System.Windows.Forms.GroupBox
    Friend WithEvents LanroBexOUT As LanroBex.LanroBex
    Friend WithEvents DLED_Weight As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents LbLAxlesErrorBase As System.Windows.Forms.Label
    Friend WithEvents LbLAxlesSerNumberBase As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Cbx_Unit As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread. Its handler can touch these controls
    ''' directly, but the form does not respond while the handler runs.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents LbLWeight As System.Windows.Forms.Label
    Friend WithEvents DLED_A2D As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents Gr_Inputs As System.Windows.Forms.GroupBox
    Friend WithEvents Gr_Outputs As System.Windows.Forms.GroupBox
    Friend WithEvents Light_In As NineRays.Win.Widgets.Light
    Friend WithEvents LBL_In As System.Windows.Forms.Label
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' These are two progress bars of different control types with nearly the same name.
    ''' ProgressBar0 and ProgressBar_0 are separate objects.
    ''' </summary>
    Friend WithEvents ProgressBar0 As NineRays.Win.Widgets.ProgressBar
    Friend WithEvents ProgressBar_0 As System.Windows.Forms.ProgressBar
    Friend WithEvents LblWelcome As System.Windows.Forms.Label
    Friend WithEvents LBLWork As System.Windows.Forms.Label
    Friend WithEvents CMnuSave2BrdEffectRate As System.Windows.Forms.ContextMenu
    Friend WithEvents CMenuSave2Board As System.Windows.Forms.MenuItem
    Friend WithEvents Gr_In_Out As System.Windows.Forms.GroupBox
    Friend WithEvents CMenuSetMaxValue As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDoGraphFile As System.Windows.Forms.MenuItem
    Friend WithEvents LbLErrorMessage As System.Windows.Forms.Label
    Friend WithEvents ContextMenuSelectAddress As System.Windows.Forms.ContextMenu
    Friend WithEvents CMenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents GrAxlesLineBase As System.Windows.Forms.GroupBox
    Friend WithEvents GrLoopTime As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' The four values fit a two-bit layout: left high alone is 1, right high alone is 2, and both
    ''' together is 1 Or 2 = 3. Both low is 0.
    ''' </summary>
    Const ciSWT_Both_Wgts_Low As Integer = 0
    Const ciSWT_Left_Wgt_High As Integer = 1
    Const ciSWT_Right_Wgt_High As Integer = 2
    Const ciSWT_Both_Wgts_High As Integer = 3

    '*******************  My_FirstClick_StartButton01
    '------------------------------------------------
    Dim Flag_CTRL_B_Show_LAW As Boolean
    Dim Flag_Sulamit As Boolean

    Dim Start_Me_text As String                 'MyNewStartClick05

    ''' <summary>
    ''' The default 0 equals WGT_MODE_DYNAMIC, so until it is assigned the field holds the dynamic
    ''' mode code.
    ''' </summary>
    Dim Flag_Wgt_Mode As Integer
    Dim iLastErrorCode As Integer
    Dim iLastWgtCode As Integer
    Dim iLastWheelCode As Integer

    ''' <summary>
    ''' There are only two mode values, 0 and 11. A test against WGT_MODE_STATIC is False for any
    ''' other number, including the unassigned default.
    ''' </summary>
    Const WGT_MODE_DYNAMIC As Integer = 0
    Const WGT_MODE_STATIC As Integer = 11

    ''' <summary>
    ''' The four error codes are the odd numbers 93, 95, 97 and 99. They are typed Integer, like
    ''' iLastErrorCode above.
    ''' </summary>
    Const ERR_ST_Illegal_EndTruck As Integer = 93
    Const ERR_ST_BigWgtBeforeEndTruck As Integer = 95
    Const ERR_ST_CARD_N_READY_GET_EXLE As Integer = 97
    Const ERR_ST_START_WGT_L_THRESHOLD As Integer = 99


    ' ! ! ! GET_FAST_RESULTS for START button (see below)

    Const csFirstClickSrart As String = "First click 'START'"
    Dim bFlag_CarIdGotFocus As Boolean
    Dim bFlag_UserPushedON As Boolean 'MyNewStartClick05
    Dim bFlag_UserPushedOFF As Boolean

    'Main LEDs
    Dim LEDformat3, LEDformat4, PrevLEDformat3, PrevLEDformat4, FileLEDformat3LEDformat4 As String    'MyNewStartClick05
    Dim iFile3_4 As Integer
    ''' <summary>
    ''' Holds one of the ciMainLed codes. Its default 0 is ciMainLed_Wait.
    ''' </summary>
    Dim iFlag_Main_LED As Integer

    ''' <summary>
    ''' The dynamic-mode LED codes start at 1000, so they cannot collide with the plain codes below,
    ''' which all stay under 1000. The end-of-car pair differs by exactly 1000 (110 and 1110).
    ''' </summary>
    Const ciMainLed_DY_Wait As Integer = 1000
    Const ciMainLed_DY_AfterPushON As Integer = 1010       'MyNewStartClick05
    Const ciMainLed_DY_Axle_Accepted As Integer = 1020
    Const ciMainLed_DY_End_Car_Led_StartScroll As Integer = 1110

    ''' <summary>
    ''' The codes are mostly spaced in tens, with extra values 1, 2, 3, 5 and 55, and 75 is declared
    ''' before 70. Each value is distinct, so any new code must avoid the existing ones.
    ''' </summary>
    Const ciMainLed_Wait As Integer = 0
    Const ciMainLed_Right_Wgt_Too_Low As Integer = 1
    Const ciMainLed_Left_Wgt_Too_Low As Integer = 2
    Const ciMainLed_Weight_Too_Low As Integer = 3
    Const ciMainLed_Press_Axle_ON As Integer = 5     'MyNewStartClick05
    Const ciMainLed_BigWgtAfterTruck As Integer = 10
    Const ciMainLed_LongInput5BigWgt As Integer = 20
    Const ciMainLed_ShowLeftRightWgt As Integer = 30
    Const ciMainLed_Show_No_Data As Integer = 40
    Const ciMainLed_Off_Rejected_push_on As Integer = 50

    Const ciMainLed_AfterLongInput5 As Integer = 55

    Const ciMainLed_Check_Wgt_Stability As Integer = 60
    ''' <summary>
    ''' 75 is also the value of ciTruckSt_Axle_Accepted_WgtBig, so this one number names an accepted
    ''' heavy axle in both the LED set and the static truck set.
    ''' </summary>
    Const ciMainLed_Axle_Accepted_WgtBig As Integer = 75
    Const ciMainLed_Axle_Rejected_Unstable As Integer = 70
    Const ciMainLed_FinWgtTooLowAxle_Rejected As Integer = 80
    Const ciMainLed_OFF_Rejected_Remove_Car As Integer = 90
    Const ciMainLed_Push_OFF As Integer = 100
    Const ciMainLed_End_Car_Led_StartScroll As Integer = 110


    ''' <summary>
    ''' These three texts begin with two spaces, while most messages below begin with one. The
    ''' leading blanks are part of what is displayed.
    ''' </summary>
    Const DY_AWAITING_CAR_3DOTS As String = "  Awaiting Car..."
    Const DY_AWAITING_AXLE_3DOTS As String = "  Awaiting Axle..."
    Const DY_PUSH_ON As String = "  Press START to run."

    Const DY_SCALE_IS_NOT_EMPTY As String = " Scale(s) not empty"
    ''' <summary>
    ''' The text spans three lines through vbCrLf and ends in 'or ', so it reads as the start of a
    ''' sentence that another text completes.
    ''' </summary>
    Const DY_CLICK_SCROLL_LED As String = "  Click Scroll " & vbCrLf & "Controller's" & vbCrLf & "Display or "

    Const LEFT_WGT_IS_TOO_HIGH As String = " Left wgt too high!"
    Const RIGHT_WGT_IS_TOO_HIGHT As String = " Right wgt too high!"
    Const LEFT_WGT_IS_TOO_LOW As String = " Left wgt too low!"
    Const RIGHT_WGT_IS_TOO_LOW As String = " Right wgt too low!"
    Const REDUCE_LEFT_WGT As String = " Reduce left weight!"
    Const REDUCE_RIGHT_WGT As String = " Reduce right weight!"     'MyNewStartClick05
    Const REDUCE_BOTH_WGTS As String = " Reduce both weights!"
    ''' <summary>
    ''' '%d' is plain text to .NET: String.Format leaves it unchanged. The axle number therefore has
    ''' to be put in by an explicit replacement of '%d' in each of the four texts that contain it.
    ''' </summary>
    Const AXLE_ACCEPTED0607 As String = " Axle #%d accepted."
    Const REMOVE_AXLE As String = " Remove axle!"     'MyNewStartClick05
    Const AWAITING_NEXT_AXLE1516 As String = " Awaiting axle #%d"     'MyNewStartClick05
    Const OR_PUSH_OFF As String = " or press STOP."
    Const PUSH_ON_AXLE_N As String = " Press ACCEPT (#%d)"

    Const ERROR_LEFT_WGT As String = " Error: Left weight"     'MyNewStartClick05
    Const ERROR_RIGHT_WGT As String = " Error: Right weight"
    Const IS_TOO_LOW As String = " is too low!"
    Const ERROR_BOTH_WGTS As String = " Error: Both weights"
    Const ARE_TOO_LOW As String = " are too low!"
    ''' <summary>
    ''' This text and the next one split a single sentence into two strings: ' STOP rejected! Press'
    ''' followed by ' ACCEPT or remove car!'.
    ''' </summary>
    Const STOP_TRUCK_REJECTED As String = " STOP rejected! Press"
    Const TRUCK_OUT_AND_RETRY As String = " ACCEPT or remove car!"
    Const WAIT_3DOTS As String = " Wait..."
    Const CHECKING_STABILITY As String = " Checking Stability"
    Const AXLE_XXX_REJECTED As String = " Axle #%d rejected!"
    Const LEFT_WGT_TOO_LOW As String = " Left Wgt: Too low."
    Const RIGHT_WGT_TOO_LOW As String = " Right Wgt: Too low."
    Const BOTH_WGTS_TOO_LOW As String = " Both Wgts: Too low."
    Const WEIGHT_TOO_LOW As String = " Weight: Too low."
    Const LEFT_WGT_UNSTABLE As String = " Left Wgt: unstabe."
    Const RIGHT_WGT_UNSTABLE As String = " Right Wgt: unstabe."
    Const BOTH_WGT_UNSTABLE As String = " Both Wgt: unstabe."
    Const WEIGHT_UNSTABLE As String = " Weight: unstabe."
    Const OFF_REJECTED As String = " STOP rejected!"
    Const REMOVE_CAR As String = " Remove car."
    ''' <summary>
    ''' Unlike its neighbours, this text has no leading space.
    ''' </summary>
    Const PUSH_OFF As String = "Press STOP!"
    Const NO_DATA As String = " No data"
    Dim StartTimeFirstClickStart As Integer
    ''' <summary>
    ''' Both names are Single because the one As clause applies to the whole list.
    ''' </summary>
    Dim fWgt1Fast, fWgt2Fast As Single

    '----------------------- Main Scrol LED's controls -----------------------------------


    ' ! ! !! ! GET_FAST_AXLE_WEIGHT ! !

    ' Form
    Friend Const csStop As String = "STOP"
    ''' <summary>
    ''' START is the dynamic-mode caption and ACCEPT the static-mode one. The same words, along with
    ''' STOP, appear inside several message texts above, so the captions and those messages have to
    ''' change together.
    ''' </summary>
    Friend Const csStartDynamic As String = "START"
    Friend Const csStartStatic As String = "ACCEPT"
    Friend Const csStatic As String = "(Static)"
    Friend Const csDynamic As String = "(Dynamic)"
    ''' <summary>
    ''' This field is Public, unlike the private mode text on the next line. Both start as Nothing.
    ''' </summary>
    Public sDynamicOrStatic As String

    Dim sFlag_DynamicOrStatic_Mode As String

    '  Flag_Do_Zero  ' For start click on Zero: ON means START click, OFF means STOP click

    'My MainLoop ON branch
    Dim LbLErrorMessageStartTime As Integer
    ''' <summary>
    ''' These are label prefixes. The total-weight texts end in '= ', and the speed texts begin with
    ''' two spaces so they can follow a number on the same line.
    ''' </summary>
    Const csTotal_axle_weight As String = "Total axle weight = "
    Const csAxle_speed As String = "  Axle speed = "
    Const csTotal_truck_weight As String = "Total Car weight = "
    Const csTruck_speed As String = "  Car speed = "

    ''' <summary>
    ''' Holds a ciTruckSt code for static weighing, and its default 0 is ciTruckStNotReadyStatic.
    ''' The values 0 and 3 are shared with the dynamic ciTruckStatus set below, so a number only has
    ''' meaning beside the field it came from.
    ''' </summary>
    Dim iFlag_Truck_StatusInStaic As Integer
    Const ciTruckStBoardInXXXMode As Integer = 10
    Const ciTruckStBoardInGenMode As Integer = 20
    Const ciTruckStBoardInWiMMode As Integer = 30
    Const ciTruckStUserClckdAccept1stStatic As Integer = 40
    Const ciTruckStAcceptErrWgtLThreshold As Integer = 50
    Const ciTruckStLastBrdAxleMoreLastApplAxle As Integer = 60
    Const ciTruckStLastBrdAxleTheSameLastApplAxle As Integer = 70
    Const ciTruckSt_Axle_Accepted_WgtBig As Integer = 75
    Const ciTruckStNewAxleIdentified As Integer = 80
    Const ciTruckStStopStatic As Integer = 90
    Const ciTruckStStatusCheck As Integer = 100
    Const ciTruckStStatusCorrect As Integer = 110
    Const ciTruckStStatusShowFinalResult As Integer = 120

    Const ciTruckStNotReadyStatic As Integer = 0
    Const ciTruckStatusWgtReadyStatic As Integer = 3


    Dim Flag_Do_Zero As Integer

    ''' <summary>
    ''' Holds a ciTruckStatus code. The default 0 equals ciTruckStatusNotReady.
    ''' </summary>
    Dim iFlag_Truck_Status As Integer

    Const ciTruckStatusNotReady As Integer = 0
    Const ciTruckStatusSrartWgtReady As Integer = 3 'OFF means the first click on START does GET_FAST_RESULT=ON; ON means START does STOP
    Const ciTruckStatusBoardInWimMode As Integer = 7

    ''' <summary>
    ''' StartZero1 and StartZero2 are 111 and 112, outside the one- and two-digit range of the other
    ''' codes in this set. They cannot be mistaken for 11 or 15.
    ''' </summary>
    Const ciTruckStatusStarts As Integer = 11  'MyNewStartClick05
    Const ciTruckStatusStartZero1 As Integer = 111
    Const ciTruckStatusStartZero2 As Integer = 112
    Const ciTruckStatusReady As Integer = 15

    Const ciTruckStatusCheck As Integer = 33
    Const ciTruckStatusCorrect As Integer = 44
    Const ciTruckStatusShowFinalResult As Integer = 55

    Dim Flag_Galtatix As Boolean

    Dim iLoopCounter As Long

    Dim ReportAxlesSplitted() As String
    Dim Flag_Data_lost0, Flag_Data_lost As Boolean

    Dim Flag_Do_Stop_TruckDynamic, Flag_Do_Stop_TruckStatic As Boolean

    Dim Flag_Read_Truck_Report_from_Board As Boolean ' Flag to read truck report from the board. ON: do it            

    Dim Flag_Stop_MouseMove As Boolean
    Dim Flag_LED As Boolean

    'Forms
    Dim Frm_TruckSummary As FrmTruckSummary
    Dim Frm_Simulator As FrmSimulator

    ' --- The new multy port variables ---------------

    Const CHANNEL_SIZE As Integer = 2
    '---------------------------------------------------------
    ' New Labels for Gr_AxlesLines
    '---------------------------------------------------------
    Friend NewAxleCounter, NewWheelCounter, LastWheelStatic As Integer

    Dim sSorDmode As String

    Dim fLeftWgt, fRightWgt, fLeftSpeed, fRightSpeed As Single
    Dim iLeftError, iRightError As Integer
    Dim totalShift As Integer
    Dim iFlagWgt1_is_Great_Threshold1, iFlagWgt2_is_Great_Threshold2 As Integer
    Dim Flag_CTRL_S, Flag_CTRL_L, Flag_CTRL_R, Flag_CTRL_GRI As Boolean
    Dim iCTRL_S_counter, iCTRL_S_Limit As Integer
    Dim iZeroAverDelay As Integer
    ''' <summary>
    ''' An Integer constant of 303, declared beside the iZeroAverDelay counter and typed to match
    ''' it.
    ''' </summary>
    Const ZeroTimeLimit_N As Integer = 303

    Dim LastZeroFrom() As String ' last manual or calibration Zeroes        
    ''' <summary>
    ''' Both marker texts have the same shape: a letter, vbCr, an underscore, vbCr. They differ only
    ''' in C versus M.
    ''' </summary>
    Const csLastZeroFromCalib As String = "C" & vbCr & "_" & vbCr
    Const csLastZeroFromManual As String = "M" & vbCr & "_" & vbCr
    ''' <summary>
    ''' Ends with vbCr, like the markers above.
    ''' </summary>
    Const csNo_Axles As String = "No Axles" & vbCr

    ' Home/Engineer's forms arrays of controls from A2D_MultyWgt_Ana 
    Friend GrScaleLR() As System.Windows.Forms.GroupBox
    Friend GrCurrWgtLR() As System.Windows.Forms.GroupBox
    Friend GrSetZeroWgtToLR() As System.Windows.Forms.GroupBox
    Friend DLedCurWgtLR() As NineRays.Win.Widgets.DigitalLED
    Friend btnZeroManualLR(), btnZeroCalibLR() As System.Windows.Forms.Button
    Friend picZeroFromLR() As System.Windows.Forms.PictureBox
    Const csLastZeroFrom As String = "Zeroing"
    Const csManualZero As String = "Zero"
    Const csCalibrationZero As String = "Calibration"


    '************  Add Truck_summary COMPONENTE
    Const csHUNTINGManagement As String = "Hunting Management"

    Const csHUNTING As String = "HUNTING"

    '------------------------------------------------
    Const csTruckIdDefault As String = "None"

    ''' <summary>
    ''' The minimum truck id length is 1, so an empty id falls below it. The default 'None' has four
    ''' characters and meets it.
    ''' </summary>
    Const ciTruckIdMinLength As Integer = 1

    ''' <summary>
    ''' Holds the same words as the end of DY_CLICK_SCROLL_LED, broken over lines the same way, but
    ''' without 'Click' and the trailing 'or '.
    ''' </summary>
    Const csLed2 As String = "Scroll " & vbCrLf & "Controller's" & vbCrLf & "Display"

    '---------------------------------------------------------
    ' New Labels for Gr_AxlesLines
    '---------------------------------------------------------
    Friend GrAxleLineLR() As System.Windows.Forms.GroupBox
    Friend LbLAxleSerNumLR() As System.Windows.Forms.Label
    Friend LbLAxleErrorLR() As System.Windows.Forms.Label
    Friend LbLAxleLeft2() As System.Windows.Forms.Label
    Friend LbLAxleRight() As System.Windows.Forms.Label
    Friend LbLAxleHelpLR() As System.Windows.Forms.Label
    ''' <summary>
    ''' Both names are String arrays, because the () on each name makes it an array.
    ''' </summary>
    Friend toolTipAxleHelpLR1(), toolTipAxleHelpLR2() As String
    ''' <summary>
    ''' Despite the f prefix, these two arrays hold String values. Weights and speeds stored here
    ''' are text and need converting before any arithmetic.
    ''' </summary>
    Friend fAxleWeightLplusR() As String
    Friend fAxleSpeedLAverR() As String

    ''' <summary>
    ''' The filter length is 2. The lines below give channel 1 and channel 2 each their own buffer,
    ''' running sum and index.
    ''' </summary>
    Const ApplWgtFilterSize As Integer = 2

    Dim ApplWgtFilter1(), ApplWgtFilter2() As Single
    Dim ApplWgtFilterSum1, ApplWgtFilterSum2 As Single
    Dim ApplWgtFilterIndex1, ApplWgtFilterIndex2 As Integer

    '************************************  Card Calibration Data ****************************************
    ' --------------------------------------Set Maximum Zero change after calibration ----------------------------------------- 
    Const ciA330_MaxZeroShift As Integer = 330
    Dim fMaxZeroShiftCh() As Single

    Const ciA315_SpeedFormat As Integer = 315
    Const cD315_SpeedFormat As String = "0"

    Const ciA23_Filter1 As Integer = 23
    Dim iFilterForCh() As Integer
    Const cD_Filter1 As String = "50"

    Const ciA42_WIM_THRESHOLD_N As Integer = 42
    Dim fWimThresholdForCh() As Single
    Const cD_Threshold As String = "50"

    Dim giCurChan As Integer ' 0.. Ch_number-1: the current Board selected Channel 
    Const gcCommon_Card_version As String = "LCIC-4CH-V"
    ''' <summary>
    ''' Both bounds are Integer and are 0 until assigned.
    ''' </summary>
    Dim i_RS485_address_Min, i_RS485_address_Max As Integer

    ''' <summary>
    ''' An Integer timer value. A separate Double field, Card_Timer_value_ms, is declared further
    ''' down, and the declarations do not link the two.
    ''' </summary>
    Dim giCard_Timer_value_ms As Integer

    Dim Flag_Version_APPL As Boolean
    ''' <summary>
    ''' The array's size is kept separately in iVersion_APPL_size, and the declarations do not tie
    ''' the two together.
    ''' </summary>
    Dim iVersion_APPL() As Integer
    Dim iVersion_APPL_size As Integer
    Const csSerial_Number_txt As String = "Serial_Number.txt"


    Dim Flag_Allow_Find_Board_Using_AppL As Boolean

    Dim Flag_Only_For_Garlevik_Use As Boolean
    Dim Flag_Apllication_Send_to_board_Hello As Boolean
    Dim iFlag_Apll_Sends2Board_HelloStart As Integer
    Dim iCard_version_EX As Integer
    Dim ApplicationFolder As String

    Public Const cSerialNumberPassWord As String = "4803923"
    Public Const cR1065_SerialNumberPassWord As String = "R1065" & vbCr
    Public Const cW1065_SerialNumberPassWord As String = "W1065" & vbCr

    ''' <summary>
    ''' Five strings with the consecutive numbers 1066 to 1070, each ending in vbCr like the other R
    ''' and W strings in this class.
    ''' </summary>
    Public Const cR1066_SerialNumber1_3 As String = "R1066" & vbCr, cR1067_SerialNumber1_3 As String = "R1067" & vbCr,
        cR1068_SerialNumber1_3 As String = "R1068" & vbCr, cR1069_SerialNumber1_3 As String = "R1069" & vbCr,
            cR1070_SerialNumber1_3 As String = "R1070" & vbCr

    ''' <summary>
    ''' This array is Long, while its R and W partners below are String arrays.
    ''' </summary>
    Public iCalib_SerialNumber() As Long
    Public iCalib_SerialNumberR() As String
    Public iCalib_SerialNumberW() As String
    Dim LbLSerialNumberD_Text As String 'For Hunting
    Dim txtSerialNumber_Text As String  'For Calibration form

    'I have to add in A2D.ini 
    Dim Stability As Double
    Const Show_frequency As Integer = 10
    ''' <summary>
    ''' The maximum, minimum and current A2D values are Long, wider than the Integer fields around
    ''' them.
    ''' </summary>
    Dim Max_A2D As Long
    Dim Min_A2D As Long
    Dim Cur_A2D As Long
    Dim Stability_Flag As Boolean
    Dim iError_counter As Integer
    Dim sErrorString As String
    Dim sCommand_n_Result As String
    Dim iCommand_n_Result As Integer

    ''' <summary>
    ''' A Public DateTime. Until it is assigned, it holds DateTime.MinValue.
    ''' </summary>
    Public L_StartDate As DateTime

    'To save all parameters after 1.4 sek. Before 06.10.2006 all LED manitors suddenly became black.
    Dim iProgressBAR_Save_Delay As Integer
    Dim dPBval As Single
    Dim Save_all_parameters_Flag, Save_all_parameters_Flag2 As Boolean

    ''' <summary>
    ''' A Color variable despite its c prefix. Until it is assigned it is Color.Empty, not a real
    ''' color.
    ''' </summary>
    Dim cDefaultValueBackColor As Drawing.Color

    ' 304 Board reset by SW2-SW4: 0: can't reset board by SW2-SW4. SW2-SW4: 1, <=5: reseting board is controlled by dip switches.
    Public Const cR_304_BoardResetByInp4_N As String = "R304" & vbCr
    Public Const cD_304_BoardResetByInp4_N As String = "5"
    Public Const cW_304_BoardResetByInp4_N As String = "W304" & vbCr
    ''' <summary>
    ''' Four Singles: the current, previous, maximum and minimum values of the same setting.
    ''' </summary>
    Dim fBoardResetByInp4, fBoardResetByInp4_Before, fBoardResetByInp4_Max, fBoardResetByInp4_Min As Single


    Public Const cR_365_Speed_Unit_N As String = "R365" & vbCr
    Public Const cD_365_Speed_Unit_N As String = "0"
    Public Const cW_365_Speed_Unit_N As String = "W365" & vbCr

    ''' <summary>
    ''' Friend, so other forms in the assembly can read it. The code starts at 0, which matches the
    ''' default text '0' above.
    ''' </summary>
    Friend iSpeed_Unit_code As Integer
    Friend sSpeed_Unit_xxxh As String


    Public Const cDSimWeight As String = "100"

    ''' <summary>
    ''' An Integer constant paired with the text default '100'. The default is a string and must be
    ''' converted before it can be used as a millisecond count.
    ''' </summary>
    Public Const ciSimLeftLeftTimeMs As Integer = 811
    Public Const cDSimLeftLeftTimeMs As String = "100"

    ''' <summary>
    ''' A second left/right weight pair, separate from fLeftWgt and fRightWgt. Writing one pair
    ''' leaves the other unchanged.
    ''' </summary>
    Dim fLeft_Weight, fRight_Weight As Single

    ''' <summary>
    ''' Six Integer times, one for each combination of left/right with left/mid/right, all starting
    ''' at 0.
    ''' </summary>
    Dim iLeftLeftTimeMs As Integer
    Dim iLeftMidTimeMs As Integer
    Dim iLeftRightTimeMs As Integer
    Dim iRightLeftTimeMs As Integer
    Dim iRightMidTimeMs As Integer
    Dim iRightRightTimeMs As Integer

    '   !!!!!              SP's 
    Const cR111_SP1 As String = "R111" & vbCr        'The first scale is Left
    Const cD_111_SP1 As String = "0"
    Const cR112_SP2 As String = "R112" & vbCr
    Const cD_112_SP2 As String = "0"
    Const cR113_SP3 As String = "R113" & vbCr
    Const cD_113_SP3 As String = "0"
    Const cR114_SP4 As String = "R114" & vbCr
    Const cD_114_SP4 As String = "0"

    Const cR101_SP1_VAL As String = "R101" & vbCr
    Const cD_101_SP1_VAL As String = "0"
    Const cR102_SP2_VAL As String = "R102" & vbCr
    Const cD_102_SP2_VAL As String = "0"
    Const cR103_SP3_VAL As String = "R103" & vbCr
    Const cD_103_SP3_VAL As String = "0"
    Const cR104_SP4_VAL As String = "R104" & vbCr
    Const cD_104_SP4_VAL As String = "0"

    Dim Flag_SP() As Boolean
    Dim fSP_Value() As Single

    Dim sA2DFile As String
    Dim iA2DFile As Integer

    Dim fWgt_Before_zero, fWgt_After_zero As Single

    ''' <summary>
    ''' The default 0 matches neither ciFlag_Scan_Inputs (1) nor ciFlag_Scan_Outputs (2).
    ''' </summary>
    Dim Flag_Scan_IOWA2DAOT As Integer

    Const ciFlag_Scan_Inputs As Integer = 1
    Const ciFlag_Scan_Outputs As Integer = 2

    Public Const cR_329AllowChangeAZeroLimits As String = "R329" & vbCr
    ''' <summary>
    ''' The default text is '170' for 329 and '0' for 312. Each setting sits beside an Integer field
    ''' with the same number in its name.
    ''' </summary>
    Public Const cD_329AllowChangeAZeroLimits As String = "170"
    Dim i329AllowChangeAZeroLimits As Integer

    Dim i312AllowChangeAZeroLimits As Integer
    Public Const cR_312AllowChangeAZeroLimits As String = "R312" & vbCr
    Public Const cD_312AllowChangeAZeroLimits As String = "0"

    ''' <summary>
    ''' Channel 1 limits use 1048 and 1049, and channel 2 limits use 2048 and 2049, so the leading
    ''' digit is the channel. Both channels default to '-10' for the lower limit and '15' for the
    ''' upper.
    ''' </summary>
    Public Const cR_1WIM_AUTOZERO_WGT_LO_N As String = "R1048" & vbCr
    Public Const cD_1WIM_AUTOZERO_WGT_LO_N As String = "-10"
    ' 1000 AutoZeroMax 1.txt = 2441.551758 
    ' 1001 AutoZeroMin 1.txt = -2347.457764 
    Dim fAutoZeroMax1, fAutoZeroMin1 As Single
    Public Const cR_1WIM_AUTOZERO_WGT_UP_N As String = "R1049" & vbCr
    Public Const cD_1WIM_AUTOZERO_WGT_UP_N As String = "15"

    Public Const cR_2WIM_AUTOZERO_WGT_LO_N As String = "R2048" & vbCr
    Public Const cD_2WIM_AUTOZERO_WGT_LO_N As String = "-10"
    ' 3000 AutoZeroMax 2.txt = 2155.633301 
    ' 3001 AutoZeroMin 2.txt = -4004.146729 
    Dim fAutoZeroMax2, fAutoZeroMin2 As Single
    Public Const cR_2WIM_AUTOZERO_WGT_UP_N As String = "R2049" & vbCr
    Public Const cD_2WIM_AUTOZERO_WGT_UP_N As String = "15"

    Dim fZiro_TimeLimit As Single
    Dim New_Ziro_Flag As Boolean

    ''' <summary>
    ''' A Single despite the _Text suffix.
    ''' </summary>
    Dim stctxtMinWgtIN_Text As Single
    Public MenuItem64() As MenuItem

    Dim DTStartTime As DateTime
    Dim dtlStartTime As Long

    Dim CurrRS485Address As Integer
    Dim RS485address_Flag As Boolean
    Public Const cR115BaudRate As String = "R115" & vbCr
    Public Const cW115BaudRate As String = "W115" & vbCr
    ''' <summary>
    ''' The default '115200', a standard serial baud rate, is held as a string.
    ''' </summary>
    Public Const cD115BaudRate As String = "115200"

    Dim New_Baudrate_counter As Integer
    Dim boolCbxEffectiveRateFocus2 As Boolean


    Dim MainLoopStart_time_ms, MainLoopEnd_time_ms As Integer

    '************************ Begin Spike Filter 1 *****************************

    'Added filtering code to smooth out the original values that were read from port
    Dim youngest_index_spk As Byte
    Dim oldest_index_spk As Byte
    Const cFilter_buffer_size_spk As Byte = 3
    Dim StartSpikeFilter_Flag As Boolean
    Dim samples_spk() As Single

    ''' <summary>
    ''' A variable despite the c prefix: it is not Const and holds 0 until assigned.
    ''' </summary>
    Dim cFilter_buffer_size_spk_1 As Byte
    Dim adc_filtered_previous_spk As Single
    Dim adc_filtered_spk As Single

    Dim LastValue As Single
    Dim MaxStartSpike As Single
    Dim MinStartSpike As Single
    Dim DeltaSpike As Single
    Const DeltaSpikeFactor As Single = 20
    Dim SpikeCounter As Integer

    Dim StartSpikeSum As Single

    '************************ End Spike Filter 1 *****************************

    Dim Board_isBuzy_by_another_Application As Boolean
    Dim PrevLbLNext_Text As String
    ''' <summary>
    ''' 'Suspend' is also written literally inside csClick_Stop_to_run_other_appl, and 'Resume'
    ''' inside the next message. Renaming either caption means editing those texts as well.
    ''' </summary>
    Const csSuspend As String = "Suspend"

    Dim cExErrorTimeOutCounter As Integer
    Const csBoard_isBuzy_by_another_Application As String = "Probably the controller is busy by another application."

    Const csClick_Stop_to_run_other_appl As String = "Click 'Suspend' to run another application using the LCIC-4CH controller."
    ''' <summary>
    ''' The two lines are joined with vbCr only, not with vbCrLf as in the scroll texts above.
    ''' </summary>
    Const csClick_Cont_to_reconnect_this_appl As String = "Click 'Resume' to reconnect this application to the controller." & vbCr &
                                                "Be sure that the controller is not busy by another application!"
    Dim Port_Stop_Flag As Boolean
    Dim Port_Cont_Flag As Boolean

    Dim sArrErrMessageStack() As String
    Dim DecSym As String

    Dim iErrMessageStackSize As Integer

    Dim TimeoutCounter As Integer

    Dim Setpoint_is_defined_Flag() As Boolean
    Dim LastSavedFile As String

    Dim Last_RAW_File_data As String
    Dim LastSavedFile_2 As String
    Dim LastErrorMsg As String
    Const cSetpointMsg As String = "This output is defined as a general setpoint, so it can't be changed manually."
    ''' <summary>
    ''' Each output's Left, Top, Right and Bottom values sit in four separate parallel arrays.
    ''' </summary>
    Dim OutputMode() As Byte
    Dim OutputLeft(), OutputTop(), OutputRight(), OutputBottom() As Integer '{1..4}
    Dim Outputcounter As Long
    Dim OutputX, OutputY, OutputXold, OutputYold As Integer
    '------------ Massege Stack Variables and constants 

    Dim s_orgWgtIN As String
    Dim s_orgWgtOUT As String
    Dim fResponse As Double

    '*************  New Board's WEIGHTs addition 01-02-2011
    Dim LWM_Config_txt As String
    Dim fCard_version As Single

    ''' <summary>
    ''' Both literals carry the # Double suffix and are narrowed to Single. 150000 and 160000 are
    ''' exact in Single, and the applied-load limit is 10000 below the full load-cell value.
    ''' </summary>
    Const cMaxLoadApplied As Single = 150000.0#, cMaxFullLoadCell As Single = 160000.0#

    Const MaxNumberOf_Outputs As Integer = 8
    Const MaxNumberOf_Inputs As Integer = 8

    ''' <summary>
    ''' The decimator bounds are 1 and 1000.
    ''' </summary>
    Const ciDecimatorMin As Integer = 1
    Const ciDecimatorMax As Integer = 1000

    ''' <summary>
    ''' Two-line toggle captions built with vbCrLf. They differ only in the first word.
    ''' </summary>
    Const cHide_I_O As String = "Hide" & vbCrLf & "I / O"
    Const cShow_I_O As String = "Show" & vbCrLf & "I / O"

    Public Const cAppName As String = "LCIC-4CH-CAR-HUNTER"
    Public Const cAppVersionOnly As String = "V1.06"
    ''' <summary>
    ''' Both constants evaluate to the same text: the version followed by ', Controller-Version '.
    ''' The trailing space leaves room for text appended after it.
    ''' </summary>
    Private Const cAppVersion_M2 As String = cAppVersionOnly & ", Controller-Version "
    Public Const cAppVersion As String = cAppVersionOnly & ", Controller-Version "

    Dim Card_Not_Calibrated_flag2 As Boolean        'Form_Activated
    Dim DefaultFolderMonitorData As String
    Dim Resolution_Factor As Single
    Dim Resolution_Format As String

    Dim Speed_Format As String

    Dim ProgressBar_0_flag As Boolean
    Dim txt_IN_Invalid_flag As Boolean
    Dim txt_IN_ErrMsg As String
    Dim txt_Out_Invalid_flag As Boolean
    Dim txt_Out_ErrMsg As String
    Dim txt_AutoStop_Invalid_flag As Boolean
    Dim txt_AutoStop_ErrMsg As String
    Dim txt_Diff_Invalid_flag As Boolean
    Dim txt_Diff_ErrMsg As String
    Dim Card_was_Reset_flag As Boolean
    Dim Card_was_Reset_Start As Integer
    Dim PrevErrorMessage As String
    Dim MaxLoadApplied_is_too_big_Flag As Boolean
    Dim High_Speed_Mode_Flag As Boolean
    Dim Card_Timer_value_ms As Double
    Dim Actual_High_Mode_Rate_Readings_per_sec2 As Integer
    Dim Inp_BackColor_On As System.Drawing.Color
    Dim Inp_ForeColor_On As System.Drawing.Color
    Dim Inp_BackColor_Off As System.Drawing.Color
    Dim Inp_ForeColor_Off As System.Drawing.Color
    ''' <summary>
    ''' Current and previous status strings come in pairs for inputs and outputs, and all start as
    ''' Nothing. VB's = operator treats Nothing as equal to an empty string, but Is Nothing does
    ''' not.
    ''' </summary>
    Dim Cur__Input_Status_String As String
    Dim Prev_Input_Status_String As String
    Dim Cur__Output_Status_String As String
    Dim Prev_Output_Status_String As String
    ''' <summary>
    ''' An array of the same control type as the single output control declared near the top. It is
    ''' Nothing until filled.
    ''' </summary>
    Dim swtOutput() As LanroBex.LanroBex

    Dim LBL_In_Arr() As System.Windows.Forms.Label

    Dim Light_In_Arr() As NineRays.Win.Widgets.Light

    Dim SentString As String
    Dim SentStringOut() As String
    Dim AnalogOutput_Flag2 As Boolean
    ''' <summary>
    ''' An Integer array despite the Flag in its name.
    ''' </summary>
    Dim Output_button_Clicked_Flag2() As Integer
    Dim A_O_Counter As Integer
    Dim Max_voltage As Single

    Dim OutputNumber As Integer
    Dim Overflow_Flag As Boolean
    Dim Overflow_Zero_Flag As Boolean
    Dim Overflow_Effectle_Weight_Flag As Boolean
    Const csOverflow As String = "Overflow"
    Const csUnderflow As String = "Underflow"
    Dim Timer_counter As Integer

    Dim me_H_without_I_O As Single
    Dim me_H_with_I_O As Single
    Dim End_Reading_Flag As Boolean
    Dim NewResolution_Index As Integer
    Dim fCurMaximumLoad As Single 'Current maximum weight in kg to be calculated by system, considering 160000(max full load cell) by 106 divide.
    Dim fCurResolution As Single 'Current resolution weight in kg
    Dim f10CurResolution As Single 'Current "tree in" resolution
    Dim fDeltaFactorResolution As Single
    Const cDeltaFactor As Single = 10
    Dim Continuation_ms As Integer
    Dim sCard_version As String


    Dim Activated_form_Flag As Boolean
    Dim Flag_Ready As Boolean

    Dim Detected_Driver As String

    Dim m_IsLCICFound As Boolean
    ' LCIC working port number
    Public m_LCICPort As Integer
    ''' <summary>
    ''' Public despite the c prefix: it is a variable and starts at 0, as does RealMaxNumberOfPorts.
    ''' </summary>
    Public cMaxNumberOfPorts As Integer
    Public RealMaxNumberOfPorts As Integer
    Dim NumDevs As Integer

    Public Serial_Number() As String
    Dim PortType As String
    Dim CommunicationStatus As Boolean
    Dim LCIC_WIM_CurrentResponse As String
    Dim Start_Flag As Boolean
    Dim Flag_Start_Button As Boolean
    Dim Flag_Start_By_IN_Thresh As Boolean

    Dim Stop_Flag As Boolean
    Dim AutoStop_Time As Integer
    Dim LastPath As String
    Dim AutoFileName As String
    Dim LCICFile_is_Open As Boolean
    Dim iFnum As Integer
    Dim FileName As String
    Dim PreviewFileName As String

    Public Inputs_Caption_in_File As String
    Public New_Inputs_Caption_in_File As String
    Public toolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Two String history arrays, declared beside three Long index fields.
    ''' </summary>
    Dim ArrWGT_ForHistoryFile2() As String
    Dim ArrTimeForHistoryFile() As String
    Dim CurIndex As Long
    Dim CurTotalIndex As Long
    Dim LastIndex As Long

    Dim m_strMinWgtIN As String
    Dim m_strMinWgtOUT As String

    Dim iMax As Integer
    Dim rd() As String
    Dim iRd() As String

    Dim StartDateTime As DateTime
    Dim EndDateTime As DateTime
    Dim A2D_WGT_Flag As Boolean
    Dim NumberOf_Wgt As Integer
    Dim fIN_Threshold As Single
    Dim fOUT_Threshold As Single
    Dim fAuto_Stop_After As Single
    Dim fDifferential_Limit As Single
    Dim sUnit As String

    Private components As System.ComponentModel.IContainer


    'Flags for ShowDetails4Garlevik value
    Dim iFlag_Show_Details4Garlevik As Integer
    ''' <summary>
    ''' Codes 0 to 3 for the details field above. 0 means no details, and the field's default
    ''' Integer value is 0, so a new form starts at that code.
    ''' </summary>
    Const ciShowDetails4Garlevik_NoDetails As Integer = 0
    Const ciShowDetails4Garlevik_Stability As Integer = 1
    Const ciShowDetails4Garlevik_SerialNumber As Integer = 2
    Const ciShowDetails4Garlevik_Loop As Integer = 3

    '************  Add Truck_summary COMPONENTE
    Dim StartTimeWgtOnLED As Integer
    ''' <summary>
    ''' Three wheel counters in one Integer declaration, all starting at 0.
    ''' </summary>
    Dim CurrWheel, NextWheel, PrevWheel As Integer
    Dim LastAxleNumber, PrevLastAxleNumber As Integer
    Dim GrAxlesLineBase_Top As Integer
    ''' <summary>
    ''' A VB Collection, Nothing until it is created with New. Its indexes start at 1, not 0.
    ''' </summary>
    Dim ScrollColl As Collection
    Dim LastVisibleTop, LastInvisibleTop, LastScrollvalue, PrevScrollvalue, StartFirstTop As Integer
    Dim VScrollBarAxlesAllCounter, iMain_LED_Counter As Integer
    Dim WeightCounter As Integer
    Dim WeightCounterSize As Integer
    Dim ic As Integer
    Dim PrevTime_ms, CurTime_ms As Integer
    ''' <summary>
    ''' A Boolean Const fixes the choice at compile time. An If on it takes the True branch until
    ''' the constant itself is edited.
    ''' </summary>
    Friend Const Flag_Do_mainLoop_with_timer As Boolean = True ' OFF means do main loop from WEIGHT_PROD without any timer
    ''' <summary>
    ''' Start time and time limit come in Integer pairs, one pair for the last axle and one for the
    ''' last stop.
    ''' </summary>
    Dim StartTimeOfLastAxle As Integer
    Dim TimeLimitAfterLastAxle As Integer
    Dim StartTimeOfLastStop As Integer
    Dim TimeLimitAfterLastStop As Integer

End Class
