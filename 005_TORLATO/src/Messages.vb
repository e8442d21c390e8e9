' Holds the settings program's user-interface wording as public string fields with English
' defaults, and replaces those defaults with text read from language files.
' Read_Messages_Text_InRef fills dialog and warning texts from the messages file.
' Read_Controls_Text_InRef fills control captions from the controls file and writes most of them
' straight onto Master_M_Form as it goes. Do_Names_for_FrmSetPoints later copies stored captions
' onto SetpointForm, so it shows file text only after the controls reader has run. Both readers
' share the missing-file and faulty-file lists, the sApplication_ContrMsgTips_txt name of the file
' being read, and an open-retry loop that repeats while the file is busy.
Option Strict Off
Option Explicit On
Imports System.Diagnostics.Debug
Imports NineRays.WinForms 'for common using of "Widgets"
Module Messages
#Region "File names"
    ''' <summary>
    ''' Fixed file names. The readers below open the sApplication_* fields instead, so editing these
    ''' constants does not change which files this module reads.
    ''' </summary>
    Public Const csApplication_Messages_txt As String = "Settings_Messages.txt"
    Public Const csApplication_Tooltips_txt As String = "Settings_Tooltips.txt"
    Public Const csApplication_ContrMsgTips_txt As String = "Settings_Tooltips.txt"
    Public Const csApplication_Controls_txt As String = "Settings_Controls.txt"

#End Region

#Region " FORM :  MNU_ABOUT "
    ''' <summary>
    ''' Texts for the weight correction factors table. The controls reader overwrites all of them
    ''' except WCFT_LbLPleaseWait_Txt, which it copies from csRS485Please_Wait0 without reading a
    ''' file line.
    ''' </summary>
    Public WCFT_Me_Txt As String = "Weight Correction Factors Table"
    Public WCFT_LbLTableSize_Txt As String = "Table Size:"
    Public WCFT_ErrMsgCFnotActive As String = "Correction Factor not active"
    Public WCFT_ErrMsgValue_Int As String = "Value should be an integer."
    Public WCFT_ErrMsgSpeedCloser As String = "The same speed may not appear twice"
    Public WCFT_LbLPleaseWait_Txt As String = "Please wait..."
    Public WCFT_txtCorrFactor_Txt As String = "Correction Factor"
    Public WCFT_txtSpeed_kmh As String = "Speed (km/h)"
    Public WCFT_txtSpeed_mph As String = "Speed (mph)"

    ''' <summary>
    ''' Setpoint-form captions. The controls reader stores these, and only Do_Names_for_FrmSetPoints
    ''' puts them on controls. GrOutput_Txt carries an XXXXX marker inside its default text.
    ''' </summary>
    Public GrOutput_Txt As String = "Output XXXXX"
    Public LbLSetpoint_Txt As String = "Setpoint:"
    ''' <summary>
    ''' Read from the messages file. Both texts carry XXXXX and YYYYY markers inside the default
    ''' wording.
    ''' </summary>
    Public EstimatedSpeedMoreMaxSpeed As String = "XXXXX can’t be more than YYYYY"
    Public MaxSpeedLessEstimatedSpeed As String = "XXXXX can’t be less than YYYYY"

    ''' <summary>
    ''' Read from the messages file, just after the baud and sampling rate warnings have been
    ''' composed.
    ''' </summary>
    Public sThresholdIscorrupt_Txt1 As String = "Threshold value is corrupt."
    Public sThresholdIscorrupt_Txt2 As String = "Please specify your required Threshold value."
    ''' <summary>
    ''' Setpoint-form captions that are read from the controls file but applied only in
    ''' Do_Names_for_FrmSetPoints.
    ''' </summary>
    Public CbxOutputMode_Txt As String = "Manual"
    Public LbLOutputMode_Txt As String = "Mode:"
    Public LbLmodeIndicationTxt As String = "WiM-mode Indication:"
    Public ChkEnableGenSPinModeTxt As String = "Enable General Setpoints in WiM-mode"

    ''' <summary>
    ''' Advanced zero and limit-position captions. The controls reader applies them to GrManualZero,
    ''' LbLMaxZeroShift, GrMinMaxLimitationType and the three radio buttons.
    ''' </summary>
    Public GrAutoZeroAdvanced_txt As String = "Manual/Auto Zero - Advanced"
    Public LbLMaxZeroShift_txt As String = "Max Zero Shift"
    ''' <summary>
    ''' The controls reader writes btnMoreMore onto btnMore, but it only stores btnMoreLess.
    ''' </summary>
    Public btnMoreMore As String = "More"
    Public btnMoreLess As String = "Less"
    Public GrMinMaxLimitationType_txt As String = "Min/Max Limits Position"
    Public RB_Fixed_txt As String = "Fixed"
    Public RB_Floating_txt As String = "Full Floating"
    Public RB_SemiFloating_txt As String = "Semi Floating"


    ''' <summary>
    ''' Invalid-setpoint message pieces, read in this order from the messages file. sInvalidSP_0 and
    ''' sInvalidSP_2 carry an XXXXX marker.
    ''' </summary>
    Public sInvalidSP_0 As String = "‘Output XXXXX’ cannot be at the same time both ‘Setpoint’ and ‘WiM-mode Indication’!"
    Public sInvalidSP_OR As String = "or"
    Public sInvalidSP_PC As String = "Possible corrections:"
    Public sInvalidSP_1 As String = "1. Set ‘WiM-mode Indication’ to 0 or to an output # that its ‘Mode’ is ‘Manual’."
    Public sInvalidSP_2 As String = "2. Define the ‘Mode’ of ‘Output XXXXX’ as ‘Manual’."
    Public sInvalidSP_3 As String = "3. Uncheck ‘Enable General Setpoints in WiM-mode’."

    Public XXXinfoMsg2 As String = "There are more parameters which are unique to the XXXXX"
    Public XXXinfoMsg3 As String = "In order to access these parameters, please run the YYYYY program."

    ''' <summary>
    ''' These five lines are the first texts the messages reader takes from its file.
    ''' </summary>
    Public DefaultParamMsg1 As String = "This operation sets all parameters to their default values,"
    Public DefaultParamMsg2 As String = "overriding their current values."
    Public DefaultParamMsg2a As String = "(Only the SETTINGS parameters will be defaulted."
    Public DefaultParamMsg2b As String = "The CALIBRATION parameters won’t be affected.)"
    Public DefaultParamMsg3 As String = "Do you want to proceed?"
#End Region
#Region " MODULE : Messages, File Name : Settings_Messages.txt "
    ''' <summary>
    ''' Checked at the end of Read_Messages_Text_InRef. If it is above zero there, the file name and
    ''' this count are appended to sLang_Faulty_files.
    ''' </summary>
    Public cApplication_Messages_FailCounter As Integer = 0
    Public sApplication_Messages_txt As String = "Settings_Messages.txt"

#End Region
#Region " MODULE : Messages, File Name : Settings_Tooltips.txt "
    ''' <summary>
    ''' The tooltips name and cApplication_Tooltips_FailCounter are not used by either reader in
    ''' this module.
    ''' </summary>
    Public sApplication_Tooltips_txt As String = "Settings_Tooltips.txt"
    Public cApplication_Tooltips_FailCounter As Integer = 0
    ''' <summary>
    ''' Checked at the end of Read_Controls_Text_InRef in the same way the messages counter is
    ''' checked.
    ''' </summary>
    Public cApplication_Controls_FailCounter As Integer = 0
#End Region

#Region " MODULE : Messages, File Name : Settings_Controls.txt "
    Public sApplication_Controls_txt As String = "Settings_Controls.txt"
    ''' <summary>
    ''' Holds the name of the file currently being read. Each reader overwrites it with its own file
    ''' name before opening, and this value is what goes to the busy check and into the faulty-files
    ''' report.
    ''' </summary>
    Public sApplication_ContrMsgTips_txt As String = "Settings_Controls.txt"

#End Region
#Region " MODULE : Messages, File Name : Settings_Messages.txt "
    Public gsAreUsureUwant2Exit As String = ""

    ''' <summary>
    ''' The defaults from here to the end of the region stay in use whenever the messages or
    ''' controls file is missing, because both readers exit before reading anything in that case.
    ''' </summary>
    Public csAnalog_Output As String = "Analog Output"
    Public sAdvanced As String = "Advanced"
    Public csGeneral_Setpoints As String = "General Setpoints"
    Public csAreUsureUwant2Exit_XXX As String = "Are you sure you want to close 'XXXXX' window?"
    Public sAreUsure2ExitXXchangedData1 As String = "You didn't save the changes that you made,"
    Public sAreUsure2ExitXXchangedData2 As String = "and they are going to be lost."
    Public csAreUsureUwant2Exit As String = "Are you sure you want to exit"

    Public GrParameters_Txt As String = "  Parameters  "
    Public LbLUnit_Timeout_Txt As String = "sec."
    Public LbLWim_Timeout_Txt As String = "Timeout"
    Public GrAutoZero_Txt As String = "Manual/Auto Zero"
    Public chkAutoZeroAct_Txt As String = "Activate"
    Public LbLZeroMax_Txt As String = "Max Zero"
    Public LbLAutoTare_TimeLimit_Txt As String = "Time limit"
    Public LbLZeroMin_Txt As String = "Min Zero"
    Public GrCommunication_Txt As String = "Communication"
    Public LbLRS485addressName_Txt As String = "RS485 address:    [0, 64]  (0=none)"
    Public GrBaudrate_Txt As String = "Baud Rate"
    Public GrPortName_Txt As String = "iCommunication type"
    Public ChkGetResultsimmediately_Txt As String = "Get  results immediately"
    Public btnSaveToBoard_Txt As String = "Save to Controller"
    ''' <summary>
    ''' Stored by the controls reader only; no control caption is set from it in this module.
    ''' </summary>
    Public sRecovery_Timeout As String = "SCI Refresh Rate"
    Public ChkWiMmodeStartByReset_Txt As String = "WiM-mode starts upon controller reset"
    Public Gr_Start_End_Mode_Txt_unchk As String = "Start / End WiM-mode"
    Public Gr_Start_End_Mode_Txt_chk As String = "Start / End a Vehicle (for the 'Auto Total' feature)"
    Public RB_Starts_Ends_by_input1_on_input2_on_Txt As String = "Starts / Ends by controller's input1 (on) /  input2 (on)"
    Public RB_Starts_Ends_by_input1_on_off_Txt As String = "Starts / Ends by controller's input1 (on) / (off)"
    Public RB_Starts_by_PC_Txt1 As String = "Starts  / Ends by PC"
    Public RB_Starts_by_PC_Txt2 As String = "N/A – 'Auto Total' feature disabled"
    Public LbLFilter_Txt As String = "Filter"
    Public btnLiW_Information_Txt As String = "CAW-Info"
    Public GrWim_Parameters_Txt As String = "Physical"
    ''' <summary>
    ''' Stored by the controls reader and not applied to a control here. csBtnCFT_Name2 carries an
    ''' XXXXX marker where the table size goes.
    ''' </summary>
    Public csBtnCFT_Name1 As String = "Weight Correction Factors Table"
    Public csBtnCFT_Name2 As String = "(Current Table Size: XXXXX)"
    Public LbLSpeedCorrectionFactor_Txt As String = "Speed Correction Factor"
    Public LbLUnit_MaxSpeed_Txt As String = "km / h"
    Public LbLMaxSpeed_Txt As String = "Max Speed "
    Public LbLUnit_ScaleWidth_Txt As String = "m"
    Public LbLScaleWidth_Txt As String = "Scale Width"
    Public LbLUnit_threshold_Txt As String = "g"
    Public LbLThreshold_Txt As String = "Threshold"
    Public GrZeroResetTime_Txt As String = "Zero / Reset  (ms)"
    Public LbLAverZeroTime_ms_Txt As String = "Aver. for zero"
    Public LbLInput3_ZT_sec_Txt As String = "IN3 time for zero"
    Public LbLResetInp4Time_Txt As String = "IN4 time for reset"
    Public GrNewWimParam_Txt As String = "Internal"
    Public LbLInput3Mode_Txt As String = "Input#3 Mode"
    Public LbLExpectedSpeed_Txt As String = "Estimated Speed ~"
    Public LbLIntegration_Txt As String = "Integration Correction"
    Public LbLSensitivity_Txt As String = "Sensitivity"
    Public LbLImpactLevel_wim_Txt As String = "Impact Level"
    Public LbLUnitStartUp_ms_Txt As String = "ms"
    Public LbLTime_Limit_ms_Txt As String = "Time Limit"
    Public MenuExit_txt As String = "Exit"
    Public MenuTools_txt As String = "Tools"
    Public MenuShowAnalogOutput2 As String = "Analog Output..."
    Public MenuSelectBaudRate As String = " Baud Rate for SCI port"
    Public MenuSetpoints As String = "General Setpoints..."
    Public MenuSamplingRate As String = "Sampling Rate (approx.)"
    Public MenuSetDefaultParam As String = "Set to Default Parameters"
    ''' <summary>
    ''' Four lines of one rejection notice, read in order from the messages file.
    ''' </summary>
    Public msgbxBoardRunWimModeByReset1 As String = "Please note:"
    Public msgbxBoardRunWimModeByReset2 As String = "Your request is rejected, as in this version the option"
    Public msgbxBoardRunWimModeByReset3 As String = "WiM-mode starts upon controller reset"
    Public msgbxBoardRunWimModeByReset4 As String = "should always be enabled."
    ''' <summary>
    ''' Read from the controls file. zast_LBLClick_Text2 and LbLChannel_Text carry an XXXXX marker
    ''' for the channel.
    ''' </summary>
    Public zast_LBLClick_Text1 As String = "Click here to continue"
    Public zast_LBLClick_Text2 As String = "Selected Channel is XXXXX"
    Public zast_LBLClick_Text3 As String = "Click here to continue"
    Public sFrmSelectChannel As String = "Select Channel"
    Public sSC_Last_Calibration As String = "Last Calibration:"
    Public sSC_SelectedChannel As String = ""
    Public sSC_Channel As String = "CH"
    Public sSC_Time As String = "Time: "
    Public LbLChannel_Text As String = "Channel#XXXXX"
    Public sbtnShowStaticModeParam As String = "Show Static Mode Parameters"
    Public sStaticModeParameters As String = "Static Mode Parameters"
    Public sStability_duration_ms As String = "Stability duration (ms)"
    Public sMinTimeMS_onScale_Text As String = "Min.Time on Scale"
    Public sMaxTimeBTW_LR_Text As String = "Max. Time BTW  L && R"
    Public sStability_timeout_ms As String = "Stability timeout (ms)"
    Public sStability_deviation_limit_perc As String = "Stability deviation limit (%)"
    Public sSaveToBoard As String = "Save to Controller"
    Public msgbxChannelIsAlraedyActive As String = "Channel XXXXX is already active."
    ''' <summary>
    ''' Carries XXXXX and YYYYY markers. It is read from the controls file along with the
    ''' integer-value message below it.
    ''' </summary>
    Public sValueShouldCorrespondTheResolution As String = "Value should correspond the resolution (XXXXX YYYYY)"
    Public sValueShouldBeAnInteger As String = "Value should be an integer"
    Public GrCurWeight_Text As String = "Current Reading (RS485 address = "
    Public LbLWelcome_Text As String = ""
    ''' <summary>
    ''' Read first from the controls file and stored only; no control is set from it here.
    ''' </summary>
    Public sWelcomeToSettings As String = "Welcome to LCIC-4CH-SETTINGS-"
    Public ChkWiMmodeStartByReset_Text As String = ""
    Public GrNewWimParam_Text As String = ""
    Public LbLA2DPoints_Text As String = "Weight"

    Public sActivateThisOp1 As String = "Available only in Manual mode."
    Public sActivateThisOp2 As String = "To enable this operation, uncheck 'XXXXX'"
    Public sActivateThisOp3 As String = "and click 'YYYYY'."
#End Region

    ''' <summary>
    ''' Loads message texts from sApplication_Messages_txt into module fields and other fields, and
    ''' builds the baud-rate and sampling-rate warning strings from the pieces it reads. Only
    ''' opening the file is protected by the Try; the reads run after the retry loop has ended.
    ''' </summary>
    Public Sub Read_Messages_Text_InRef()
        Dim aApp As String
        Dim Second_aApp As String = ""
        Dim iFileNum As Integer
        Dim TextLine As String = ""
        Dim strFunctionName As String = ""
        aApp = ""

        ' A missing file is recorded as its name followed by a line break in sLang_Missing_files,
        ' and the method returns at once. For example, the list gains "Settings_Messages.txt" plus
        ' CrLf, and every message field keeps its default.
        If Not System.IO.File.Exists(sApplication_Messages_txt) Then
            sLang_Missing_files = sLang_Missing_files & sApplication_Messages_txt & vbCrLf
            Exit Sub
        End If
        ' The file number is taken once, before the loop, so every retry reopens the file under
        ' the same number.
        iFileNum = FreeFile()

        ' Appends the digit 2 to iStart_Lang, but only after the existence check has passed.
        iStart_Lang = iStart_Lang & "2"
        ' Repeats the open for as long as Is_file_busy_By_other_Appl reports the failure as a busy
        ' file. Any other failure goes to Do_End_Application.
        While (True)
            Try
                ' Set before opening so the busy check and the faulty-files report name this file
                ' rather than the one read last.
                sApplication_ContrMsgTips_txt = sApplication_Messages_txt
                FileOpen(iFileNum, sApplication_Messages_txt, OpenMode.Input) 'open file
            Catch ex As Exception 'error
                ' The number is closed before retrying so that the next FileOpen can reuse it.
                FileClose(iFileNum) 'close file
                If Is_file_busy_By_other_Appl(ex, sApplication_ContrMsgTips_txt) Then
                    Continue While
                Else
                    Do_End_Application()
                End If
            End Try
            Exit While 'no errors --> quit
        End While
        '-----------------------------------------
        TipStringNumber = 0
        ' TipStringNumber and TipPrevString are cleared before the first read from this file.
        TipPrevString = ""

        ' The file is open for sequential input and every call reads through the same number, so
        ' the file is consumed in the order of these calls. Adding, removing or reordering a call
        ' shifts every text that follows it.
        Read_1Ref_StringVariable(iFileNum, DefaultParamMsg1, "DefaultParamMsg1")
        Read_1Ref_StringVariable(iFileNum, DefaultParamMsg2, "DefaultParamMsg2")
        Read_1Ref_StringVariable(iFileNum, DefaultParamMsg2a, "DefaultParamMsg2a")
        Read_1Ref_StringVariable(iFileNum, DefaultParamMsg2b, "DefaultParamMsg2b")
        Read_1Ref_StringVariable(iFileNum, DefaultParamMsg3, "DefaultParamMsg3")

        Read_1Ref_StringVariable(iFileNum, csAnalog_Output, "csAnalog_Output")
        Read_1Ref_StringVariable(iFileNum, sAdvanced, "sAdvanced")

        Read_1Ref_StringVariable(iFileNum, csGeneral_Setpoints, "csGeneral_Setpoints")

        Read_1Ref_StringVariable(iFileNum, csAreUsureUwant2Exit_XXX, "csAreUsureUwant2Exit_XXX")
        Read_1Ref_StringVariable(iFileNum, sAreUsure2ExitXXchangedData1, "sAreUsure2ExitXXchangedData1")
        Read_1Ref_StringVariable(iFileNum, sAreUsure2ExitXXchangedData2, "sAreUsure2ExitXXchangedData2")
        Read_1Ref_StringVariable(iFileNum, csAreUsureUwant2Exit, "csAreUsureUwant2Exit")
        Read_1Ref_StringVariable(iFileNum, sInvalidSP_0, "sInvalidSP_0")
        Read_1Ref_StringVariable(iFileNum, sInvalidSP_OR, "sInvalidSP_OR")
        Read_1Ref_StringVariable(iFileNum, sInvalidSP_PC, "sInvalidSP_PC")
        Read_1Ref_StringVariable(iFileNum, sInvalidSP_1, "sInvalidSP_1")
        Read_1Ref_StringVariable(iFileNum, sInvalidSP_2, "sInvalidSP_2")
        Read_1Ref_StringVariable(iFileNum, sInvalidSP_3, "sInvalidSP_3")

        Read_1Ref_StringVariable(iFileNum, XXXinfoMsg2, "XXXinfoMsg2")
        Read_1Ref_StringVariable(iFileNum, XXXinfoMsg3, "XXXinfoMsg3")

        Read_1Ref_StringVariable(iFileNum, sActivateThisOp1, "sActivateThisOp1")
        Read_1Ref_StringVariable(iFileNum, sActivateThisOp2, "sActivateThisOp2")
        Read_1Ref_StringVariable(iFileNum, sActivateThisOp3, "sActivateThisOp3")
        ' These four targets are fields declared outside this module. They are filled here so the
        ' two warnings below can be assembled.
        Read_1Ref_StringVariable(iFileNum, sAre_you_sure_you_want_to_change, "sAre_you_sure_you_want_to_change")
        Read_1Ref_StringVariable(iFileNum, sThis_will_cause_a_card_reset, "sThis_will_cause_a_card_reset")
        Read_1Ref_StringVariable(iFileNum, theSCIBaudRate_to, "theSCIBaudRate_to")
        Read_1Ref_StringVariable(iFileNum, theSamplingRate_to, "theSamplingRate_to")
        ' Each warning is split into a left part and a right part. For example, if the file
        ' supplies "Change " and "baud rate?" and the reset line "Card resets", the left part
        ' becomes "Change baud rate?" and the right part becomes CrLf followed by "Card resets".
        sNewBaudRate_WarningLeft = sAre_you_sure_you_want_to_change & theSCIBaudRate_to
        sNewBaudRate_WarningRight = vbCrLf & sThis_will_cause_a_card_reset

        ' This warning reuses the same opening and reset texts, with the sampling-rate piece in
        ' the middle.
        sNewSamplingRate_WarningLeft = sAre_you_sure_you_want_to_change & theSamplingRate_to
        sNewSamplingRate_WarningRight = vbCrLf & sThis_will_cause_a_card_reset

        Read_1Ref_StringVariable(iFileNum, sThresholdIscorrupt_Txt1, "sThresholdIscorrupt_Txt1")
        Read_1Ref_StringVariable(iFileNum, sThresholdIscorrupt_Txt2, "sThresholdIscorrupt_Txt2")
        Read_1Ref_StringVariable(iFileNum, EstimatedSpeedMoreMaxSpeed, "EstimatedSpeedMoreMaxSpeed")
        Read_1Ref_StringVariable(iFileNum, MaxSpeedLessEstimatedSpeed, "MaxSpeedLessEstimatedSpeed")

        Read_1Ref_StringVariable(iFileNum, msgbxBoardRunWimModeByReset1, "msgbxBoardRunWimModeByReset1")
        Read_1Ref_StringVariable(iFileNum, msgbxBoardRunWimModeByReset2, "msgbxBoardRunWimModeByReset2")
        Read_1Ref_StringVariable(iFileNum, msgbxBoardRunWimModeByReset3, "msgbxBoardRunWimModeByReset3")
        Read_1Ref_StringVariable(iFileNum, msgbxBoardRunWimModeByReset4, "msgbxBoardRunWimModeByReset4")

        ' A nonzero counter adds a line to sLang_Faulty_files. For example, a count of 3 appends
        ' CrLf followed by "Settings_Messages.txt(3)", since sApplication_ContrMsgTips_txt still
        ' holds this file's name.
        If cApplication_Messages_FailCounter > 0 Then
            sLang_Faulty_files = sLang_Faulty_files & vbCrLf & sApplication_ContrMsgTips_txt & "(" & CType(cApplication_Messages_FailCounter, String) & ")"
        Else '=0
            If sStart_Lang = "ENGLISH(IMS)" Then
            End If
        End If
        ' Closed only here on the normal path. A failed open is closed inside the Catch block
        ' instead.
        FileClose(iFileNum)

    End Sub
    ''' <summary>
    ''' Loads control captions from sApplication_Controls_txt. It writes most of them onto
    ''' Master_M_Form right after each read, and stores the rest in fields for other forms and
    ''' dialogs. Unlike the messages reader, every read sits inside the Try, so an error partway
    ''' through the file is handled like a failed open.
    ''' </summary>
    Public Sub Read_Controls_Text_InRef()
        If Not System.IO.File.Exists(sApplication_Controls_txt) Then
            sLang_Missing_files = sLang_Missing_files & sApplication_Controls_txt & vbCrLf
            Exit Sub
        End If

        ' Appends the digit 4 to iStart_Lang, and only after the file has been found.
        iStart_Lang = iStart_Lang & "4"
        Dim aApp As String
        Dim Second_aApp As String = ""
        Dim iFileNum As Integer
        Dim TextLine As String = ""
        Dim strFunctionName As String = ""

        aApp = ""
        ' The file number is allocated once and reused by every retry of the loop.
        iFileNum = FreeFile()

        While (True)
            ' On a busy-file retry, the whole body runs again from the first line of the file.
            ' Captions that were already assigned are simply overwritten with the same values.
            Try
                ' Points the shared file name at the controls file, so the busy check and the
                ' faulty report refer to it.
                sApplication_ContrMsgTips_txt = sApplication_Controls_txt
                FileOpen(iFileNum, sApplication_Controls_txt, OpenMode.Input) 'open file

                ' The read calls consume the file in this order, so the order must match the line
                ' order of the controls file.
                Read_1Ref_StringVariable(iFileNum, sWelcomeToSettings, "sWelcomeToSettings")

                Read_1Ref_StringVariable(iFileNum, GrCurWeight_Text, "GrCurWeight_Text")
                Read_1Ref_StringVariable(iFileNum, LbLStability_Text, "LbLStability_Text")
                Read_1Ref_StringVariable(iFileNum, LbLStabilityComments_Text, "LbLStabilityComments_Text")
                ' Captions are applied right after their read. Moving an assignment above its read
                ' would show the previous value, either the default or the value read last.
                Master_M_Form.LbLStabilityComments.Text = LbLStabilityComments_Text

                Read_1Ref_StringVariable(iFileNum, LbLA2DPoints_Text, "LbLA2DPoints_Text")
                Master_M_Form.LbLA2DPoints.Text = LbLA2DPoints_Text
                Read_1Ref_StringVariable(iFileNum, ChkWiMmodeStartByReset_Txt, "ChkWiMmodeStartByReset_Txt")
                Master_M_Form.ChkWiMmodeStartByReset.Text = ChkWiMmodeStartByReset_Txt

                Read_1Ref_StringVariable(iFileNum, GrParameters_Txt, "GrParameters_Txt")
                Master_M_Form.GrParameters.Text = GrParameters_Txt
                ' One unit text labels three fields, so the controls file holds it only once.
                Read_1Ref_StringVariable(iFileNum, LbLUnit_Timeout_Txt, "LbLUnit_Timeout_Txt")
                Master_M_Form.LbLUnit_Timeout.Text = LbLUnit_Timeout_Txt
                Master_M_Form.LbLUnitRecoveryTimeout.Text = LbLUnit_Timeout_Txt
                Master_M_Form.LbLUnit_AutoTare_TimeLimit.Text = LbLUnit_Timeout_Txt
                Read_1Ref_StringVariable(iFileNum, LbLWim_Timeout_Txt, "LbLWim_Timeout_Txt")
                Master_M_Form.LbLWim_Timeout.Text = LbLWim_Timeout_Txt

                Read_1Ref_StringVariable(iFileNum, GrAutoZero_Txt, "GrAutoZero_Txt")
                Master_M_Form.GrAutoZero.Text = GrAutoZero_Txt
                Read_1Ref_StringVariable(iFileNum, chkAutoZeroAct_Txt, "chkAutoZeroAct_Txt")
                Master_M_Form.chkAutoZeroAct.Text = chkAutoZeroAct_Txt
                Read_1Ref_StringVariable(iFileNum, LbLZeroMax_Txt, "LbLZeroMax_Txt")
                Master_M_Form.LbLZeroMax.Text = LbLZeroMax_Txt
                Read_1Ref_StringVariable(iFileNum, LbLAutoTare_TimeLimit_Txt, "LbLAutoTare_TimeLimit_Txt")
                Master_M_Form.LbLAutoTare_TimeLimit.Text = LbLAutoTare_TimeLimit_Txt
                Read_1Ref_StringVariable(iFileNum, LbLZeroMin_Txt, "LbLZeroMin_Txt")
                Master_M_Form.LbLZeroMin.Text = LbLZeroMin_Txt

                Read_1Ref_StringVariable(iFileNum, GrCommunication_Txt, "GrCommunication_Txt")
                Master_M_Form.GrCommunication.Text = GrCommunication_Txt
                Read_1Ref_StringVariable(iFileNum, LbLRS485addressName_Txt, "LbLRS485addressName_Txt")
                Master_M_Form.LbLRS485addressName.Text = LbLRS485addressName_Txt
                Read_1Ref_StringVariable(iFileNum, GrBaudrate_Txt, "GrBaudrate_Txt")
                Master_M_Form.GrBaudrate.Text = GrBaudrate_Txt
                ' Stored only; no control receives it in this module.
                Read_1Ref_StringVariable(iFileNum, sRecovery_Timeout, "sRecovery_Timeout")
                Read_1Ref_StringVariable(iFileNum, GrPortName_Txt, "GrPortName_Txt")
                Master_M_Form.GrPortName.Text = GrPortName_Txt

                Read_1Ref_StringVariable(iFileNum, ChkGetResultsimmediately_Txt, "ChkGetResultsimmediately_Txt")
                Master_M_Form.ChkGetResultsimmediately.Text = ChkGetResultsimmediately_Txt

                Read_1Ref_StringVariable(iFileNum, btnSaveToBoard_Txt, "btnSaveToBoard_Txt")
                Master_M_Form.btnSaveToBoard.Text = btnSaveToBoard_Txt
                ' Cleared here rather than read, so this step does not consume a line of the file.
                Master_M_Form.GrFiltering.Text = ""
                Read_1Ref_StringVariable(iFileNum, LbLFilter_Txt, "LbLFilter_Txt")

                Read_1Ref_StringVariable(iFileNum, ChkWiMmodeStartByReset_Txt, "ChkWiMmodeStartByReset_Txt")


                ' Both group titles and both PC-start texts are stored but not applied to controls
                ' here.
                Read_1Ref_StringVariable(iFileNum, Gr_Start_End_Mode_Txt_unchk, "Gr_Start_End_Mode_Txt_unchk")
                Read_1Ref_StringVariable(iFileNum, Gr_Start_End_Mode_Txt_chk, "Gr_Start_End_Mode_Txt_chk")
                Read_1Ref_StringVariable(iFileNum, RB_Starts_Ends_by_input1_on_input2_on_Txt, "RB_Starts_Ends_by_input1_on_input2_on_Txt")
                Master_M_Form.RB_Starts_Ends_by_input1_on_input2_on.Text = RB_Starts_Ends_by_input1_on_input2_on_Txt
                Read_1Ref_StringVariable(iFileNum, RB_Starts_Ends_by_input1_on_off_Txt, "RB_Starts_Ends_by_input1_on_off_Txt")
                Master_M_Form.RB_Starts_Ends_by_input1_on_off.Text = RB_Starts_Ends_by_input1_on_off_Txt
                Read_1Ref_StringVariable(iFileNum, RB_Starts_by_PC_Txt1, "RB_Starts_by_PC_Txt1")
                Read_1Ref_StringVariable(iFileNum, RB_Starts_by_PC_Txt2, "RB_Starts_by_PC_Txt2")

                Read_1Ref_StringVariable(iFileNum, GrWim_Parameters_Txt, "GrWim_Parameters_Txt")
                Master_M_Form.GrWim_Parameters.Text = GrWim_Parameters_Txt
                Read_1Ref_StringVariable(iFileNum, csBtnCFT_Name1, "csBtnCFT_Name1")
                Read_1Ref_StringVariable(iFileNum, csBtnCFT_Name2, "csBtnCFT_Name2")

                Read_1Ref_StringVariable(iFileNum, LbLSpeedCorrectionFactor_Txt, "LbLSpeedCorrectionFactor_Txt")
                Master_M_Form.LbLSpeedCorrectionFactor.Text = LbLSpeedCorrectionFactor_Txt

                Read_1Ref_StringVariable(iFileNum, LbLUnit_MaxSpeed_Txt, "LbLUnit_MaxSpeed_Txt")
                Master_M_Form.LbLUnit_MaxSpeed.Text = LbLUnit_MaxSpeed_Txt
                Read_1Ref_StringVariable(iFileNum, LbLMaxSpeed_Txt, "LbLMaxSpeed_Txt")
                Master_M_Form.LbLMaxSpeed.Text = LbLMaxSpeed_Txt
                Read_1Ref_StringVariable(iFileNum, LbLUnit_ScaleWidth_Txt, "LbLUnit_ScaleWidth_Txt")
                Master_M_Form.LbLUnit_ScaleWidth.Text = LbLUnit_ScaleWidth_Txt
                Read_1Ref_StringVariable(iFileNum, LbLScaleWidth_Txt, "LbLScaleWidth_Txt")
                Master_M_Form.LbLScaleWidth.Text = LbLScaleWidth_Txt
                Read_1Ref_StringVariable(iFileNum, LbLUnit_threshold_Txt, "LbLUnit_threshold_Txt")
                Master_M_Form.LbLUnit_threshold.Text = LbLUnit_threshold_Txt
                Read_1Ref_StringVariable(iFileNum, LbLThreshold_Txt, "LbLThreshold_Txt")
                Master_M_Form.LbLThreshold.Text = LbLThreshold_Txt
                Read_1Ref_StringVariable(iFileNum, GrZeroResetTime_Txt, "GrZeroResetTime_Txt")
                Master_M_Form.GrZeroResetTime.Text = GrZeroResetTime_Txt
                Read_1Ref_StringVariable(iFileNum, LbLAverZeroTime_ms_Txt, "LbLAverZeroTime_ms_Txt")
                Master_M_Form.LbLAverZeroTime_ms.Text = LbLAverZeroTime_ms_Txt
                Read_1Ref_StringVariable(iFileNum, LbLInput3_ZT_sec_Txt, "LbLInput3_ZT_sec_Txt")
                Master_M_Form.LbLInput3_ZT_sec.Text = LbLInput3_ZT_sec_Txt
                Read_1Ref_StringVariable(iFileNum, LbLResetInp4Time_Txt, "LbLResetInp4Time_Txt")
                Master_M_Form.LbLResetInp4Time.Text = LbLResetInp4Time_Txt
                Read_1Ref_StringVariable(iFileNum, GrNewWimParam_Txt, "GrNewWimParam_Txt")
                Master_M_Form.GrNewWimParam.Text = GrNewWimParam_Txt
                Read_1Ref_StringVariable(iFileNum, LbLInput3Mode_Txt, "LbLInput3Mode_Txt")
                Master_M_Form.LbLInput3Mode.Text = LbLInput3Mode_Txt
                ' Reuses the max-speed unit for the expected-speed unit label, so no file line is
                ' read for it.
                Master_M_Form.LbLUnitExpectedSpeed.Text = LbLUnit_MaxSpeed_Txt
                Read_1Ref_StringVariable(iFileNum, LbLExpectedSpeed_Txt, "LbLExpectedSpeed_Txt")
                Master_M_Form.LbLExpectedSpeed.Text = LbLExpectedSpeed_Txt
                Read_1Ref_StringVariable(iFileNum, LbLIntegration_Txt, "LbLIntegration_Txt")
                Master_M_Form.LbLIntegration.Text = LbLIntegration_Txt
                Read_1Ref_StringVariable(iFileNum, LbLSensitivity_Txt, "LbLSensitivity_Txt")
                Master_M_Form.LbLSensitivity.Text = LbLSensitivity_Txt
                Read_1Ref_StringVariable(iFileNum, LbLImpactLevel_wim_Txt, "LbLImpactLevel_wim_Txt")
                Master_M_Form.LbLImpactLevel_wim.Text = LbLImpactLevel_wim_Txt
                Read_1Ref_StringVariable(iFileNum, LbLUnitStartUp_ms_Txt, "LbLUnitStartUp_ms_Txt")
                Master_M_Form.LbLUnitStartUp_ms.Text = LbLUnitStartUp_ms_Txt
                Read_1Ref_StringVariable(iFileNum, LbLTime_Limit_ms_Txt, "LbLTime_Limit_ms_Txt")
                Master_M_Form.LbLTime_Limit_ms.Text = LbLTime_Limit_ms_Txt
                '---------------------
                Read_1Ref_StringVariable(iFileNum, WCFT_Me_Txt, "WCFT_Me_Txt")
                Read_1Ref_StringVariable(iFileNum, WCFT_LbLTableSize_Txt, "WCFT_LbLTableSize_Txt")
                Read_1Ref_StringVariable(iFileNum, WCFT_ErrMsgCFnotActive, "WCFT_ErrMsgCFnotActive")
                Read_1Ref_StringVariable(iFileNum, WCFT_ErrMsgValue_Int, "WCFT_ErrMsgValue_Int")
                Read_1Ref_StringVariable(iFileNum, WCFT_ErrMsgSpeedCloser, "WCFT_ErrMsgSpeedCloser")
                ' Copied from csRS485Please_Wait0 rather than read, so the table dialog's wait
                ' text is not a line of this file.
                WCFT_LbLPleaseWait_Txt = csRS485Please_Wait0
                Read_1Ref_StringVariable(iFileNum, WCFT_txtCorrFactor_Txt, "WCFT_txtCorrFactor_Txt")
                Read_1Ref_StringVariable(iFileNum, WCFT_txtSpeed_kmh, "WCFT_txtSpeed_kmh")
                Read_1Ref_StringVariable(iFileNum, WCFT_txtSpeed_mph, "WCFT_txtSpeed_mph")


                Read_1Ref_StringVariable(iFileNum, MenuExit_txt, "MenuExit_txt")
                Master_M_Form.MenuExit.Text = MenuExit_txt
                Read_1Ref_StringVariable(iFileNum, MenuTools_txt, "MenuTools_txt")
                Master_M_Form.MenuTools.Text = MenuTools_txt
                Read_1Ref_StringVariable(iFileNum, MenuSelectBaudRate, "MenuSelectBaudRate")
                Master_M_Form.MenuSelectBaudRate.Text = MenuSelectBaudRate
                Read_1Ref_StringVariable(iFileNum, MenuSetpoints, "MenuSetpoints")
                Master_M_Form.MenuSetpoints.Text = MenuSetpoints
                Read_1Ref_StringVariable(iFileNum, MenuSamplingRate, "MenuSamplingRate")
                Master_M_Form.MenuSamplingRate.Text = MenuSamplingRate
                Read_1Ref_StringVariable(iFileNum, MenuSetDefaultParam, "MenuSetDefaultParam")
                Master_M_Form.MenuSetToDefaultParameters.Text = MenuSetDefaultParam

                ' These targets, and cManual and cSetpoint below, are fields declared outside this
                ' module.
                Read_1Ref_StringVariable(iFileNum, cData_not_changed, "cData_not_changed")
                Read_1Ref_StringVariable(iFileNum, gsOld_Value, "gsOld_Value")
                '------------------
                Read_1Ref_StringVariable(iFileNum, GrOutput_Txt, "GrOutput_Txt")
                Read_1Ref_StringVariable(iFileNum, LbLSetpoint_Txt, "LbLSetpoint_Txt")
                Read_1Ref_StringVariable(iFileNum, cManual, "cManual")
                Read_1Ref_StringVariable(iFileNum, cSetpoint, "cSetpoint")

                Read_1Ref_StringVariable(iFileNum, CbxOutputMode_Txt, "CbxOutputMode_Txt")
                Read_1Ref_StringVariable(iFileNum, LbLOutputMode_Txt, "LbLOutputMode_Txt")
                Read_1Ref_StringVariable(iFileNum, LbLmodeIndicationTxt, "LbLmodeIndicationTxt")
                Read_1Ref_StringVariable(iFileNum, ChkEnableGenSPinModeTxt, "ChkEnableGenSPinModeTxt")

                Read_1Ref_StringVariable(iFileNum, GrAutoZeroAdvanced_txt, "GrAutoZeroAdvanced_txt")
                Read_1Ref_StringVariable(iFileNum, LbLMaxZeroShift_txt, "LbLMaxZeroShift_txt")
                ' Applied only after both reads, so the two captions come from consecutive lines
                ' of the file.
                Master_M_Form.GrManualZero.Text = GrAutoZeroAdvanced_txt
                Master_M_Form.LbLMaxZeroShift.Text = LbLMaxZeroShift_txt
                Read_1Ref_StringVariable(iFileNum, btnMoreMore, "btnMoreMore")
                Read_1Ref_StringVariable(iFileNum, btnMoreLess, "btnMoreLess")

                Read_1Ref_StringVariable(iFileNum, GrMinMaxLimitationType_txt, "GrMinMaxLimitationType_txt")
                Read_1Ref_StringVariable(iFileNum, RB_Fixed_txt, "RB_Fixed_txt")
                Read_1Ref_StringVariable(iFileNum, RB_Floating_txt, "RB_Floating_txt")
                Read_1Ref_StringVariable(iFileNum, RB_SemiFloating_txt, "RB_SemiFloating_txt")
                Master_M_Form.GrMinMaxLimitationType.Text = GrMinMaxLimitationType_txt
                ' The button starts with the btnMoreMore caption. btnMoreLess is kept in its field
                ' and no control is set from it here.
                Master_M_Form.btnMore.Text = btnMoreMore
                Master_M_Form.RB_Fixed.Text = RB_Fixed_txt
                Master_M_Form.RB_Floating.Text = RB_Floating_txt
                Master_M_Form.RB_SemiFloating.Text = RB_SemiFloating_txt

                '----------------------
                Read_1Ref_StringVariable(iFileNum, zast_LBLClick_Text1, "zast_LBLClick_Text1")
                Read_1Ref_StringVariable(iFileNum, zast_LBLClick_Text2, "zast_LBLClick_Text2")
                Read_1Ref_StringVariable(iFileNum, zast_LBLClick_Text3, "zast_LBLClick_Text3")
                '---------------------------------
                Read_1Ref_StringVariable(iFileNum, sFrmSelectChannel, "sFrmSelectChannel")
                Read_1Ref_StringVariable(iFileNum, sSC_Last_Calibration, "sSC_Last_Calibration")
                Read_1Ref_StringVariable(iFileNum, sSC_SelectedChannel, "sSC_SelectedChannel")
                Read_1Ref_StringVariable(iFileNum, sSC_Channel, "sSC_Channel")
                Read_1Ref_StringVariable(iFileNum, sSC_Time, "sSC_Time")
                Read_1Ref_StringVariable(iFileNum, LbLChannel_Text, "LbLChannel_Text")

                '---------------------------------
                Read_1Ref_StringVariable(iFileNum, sbtnShowStaticModeParam, "sbtnShowStaticModeParam")
                Read_1Ref_StringVariable(iFileNum, sStaticModeParameters, "sStaticModeParameters")
                Read_1Ref_StringVariable(iFileNum, sStability_duration_ms, "sStability_duration_ms")
                Read_1Ref_StringVariable(iFileNum, sMinTimeMS_onScale_Text, "sMinTimeMS_onScale_Text")
                Read_1Ref_StringVariable(iFileNum, sMaxTimeBTW_LR_Text, "sMaxTimeBTW_LR_Text")
                Read_1Ref_StringVariable(iFileNum, sStability_timeout_ms, "sStability_timeout_ms")
                Read_1Ref_StringVariable(iFileNum, sStability_deviation_limit_perc, "sStability_deviation_limit_perc")
                Read_1Ref_StringVariable(iFileNum, sSaveToBoard, "sSaveToBoard")
                Read_1Ref_StringVariable(iFileNum, msgbxChannelIsAlraedyActive, "msgbxChannelIsAlraedyActive")
                Read_1Ref_StringVariable(iFileNum, sValueShouldCorrespondTheResolution, "sValueShouldCorrespondTheResolution")
                Read_1Ref_StringVariable(iFileNum, sValueShouldBeAnInteger, "sValueShouldBeAnInteger")

            Catch ex As Exception    'error
                ' Closes the number so a retry can reopen it and read again from the first line. A
                ' failure that is not a busy file goes to Do_End_Application.
                FileClose(iFileNum)  'close file
                If Is_file_busy_By_other_Appl(ex, sApplication_ContrMsgTips_txt) Then
                    Continue While
                Else
                    Do_End_Application()
                End If
            End Try
            Exit While  'no errors --> quit
        End While 'For keep busy situation
        ' Cleared after reading, whereas the messages reader clears it before reading.
        TipStringNumber = 0

        ' Reports this file's name with the fail count, in the same format as the messages file,
        ' for example CrLf followed by "Settings_Controls.txt(2)".
        If cApplication_Controls_FailCounter > 0 Then
            sLang_Faulty_files = sLang_Faulty_files & vbCrLf & sApplication_ContrMsgTips_txt & "(" & CType(cApplication_Controls_FailCounter, String) & ")"
        End If
        ' Closes the file once the loop ends on the normal path.
        FileClose(iFileNum)
    End Sub
    Public Sub Read_Controls_Text_InRef_End()
    End Sub
    ''' <summary>
    ''' Copies the setpoint captions stored by Read_Controls_Text_InRef onto SetpointForm. If it
    ''' runs before that reader, or when the controls file is missing, the form shows the English
    ''' defaults declared above.
    ''' </summary>
    Public Sub Do_Names_for_FrmSetPoints()
        SetpointForm.GrOutput.Text = GrOutput_Txt
        SetpointForm.LbLSetpoint.Text = LbLSetpoint_Txt

        SetpointForm.CbxOutputMode.Text = CbxOutputMode_Txt
        SetpointForm.LbLOutputMode.Text = LbLOutputMode_Txt
        SetpointForm.LbLWiM_modeIndication.Text = LbLmodeIndicationTxt
        SetpointForm.ChkEnableGenSPinMode.Text = ChkEnableGenSPinModeTxt
    End Sub
End Module
