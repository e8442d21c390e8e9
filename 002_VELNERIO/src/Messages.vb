Option Strict Off
Option Explicit On

''' <summary>
''' Texts of the calibration wizard's prompts and message boxes. XXXXX (and YYYYY) mark the
''' places the code fills in.
''' </summary>
Public Module Messages

#Region "Step prompts"
    ''' <summary>
    ''' Each _NO_PW text beside a prompt is its locked-board counterpart, telling why the step can't
    ''' be done.
    ''' </summary>
    Public sClickZero As String = "Empty the scale and click 'Zero'."
    Public csLbLClickZero_Text_NO_PW As String = "The board is locked: a new zero can't be taken."
    Public cClick_Skip_Zero As String = "Click 'Skip' to keep the old zero"
    Public sWait_1_sec As String = "Wait 1 sec..."
    ''' <summary>
    ''' The increase and decrease texts name the two sides of the zero range the A/D reading can
    ''' fall outside.
    ''' </summary>
    Public cTo_Activate_Zero_increase As String = "The A/D reading is below the zero range: increase the load on the scale."
    Public cTo_Activate_Zero_decrease As String = "The A/D reading is above the zero range: decrease the load on the scale."
    Public sLbL_Put_a_Known_Weight As String = "Enter a known weight, put it on the scale and click 'Ready':"
    Public sLbL_Specify_Weight_NO_PW As String = "The board is locked: the weight can't be captured."
    Public cClick_Skip_Weight As String = "Click 'Skip' to keep the old gain"
    Public cClick_Skip_or_Next_Weight As String = "Click 'Next' to use the new gain or 'Skip' to keep the old one"
    Public cNo_Calibaration_Changes As String = "Nothing has changed: there is no new calibration to save"
    Public csAfterCalibration As String = "The new calibration is on the board. Check the weight on the scale."
    Public PlsSpecAllParam As String = "Enter the load cell's real mV/V and zero balance."
    ''' <summary>
    ''' sClick and ToConfirm are sentence fragments without surrounding spaces; whoever joins them
    ''' with a button name adds the spaces.
    ''' </summary>
    Public sClick As String = "Click"
    Public ToConfirm As String = "to confirm the"
    Public csLastFastDigitalCalibration As String = "Last calibration (Fast Digital Calibration)"
    ''' <summary>
    ''' Describes the gain as counts per unit of weight, that is its reciprocal.
    ''' </summary>
    Public csTip_Gain_for_Step_1 As String = "Counts per unit of weight (1 / gain)"
#End Region

#Region "Parameter checks"
    Public csMaxAppliedCapacity As String = "The maximum applied capacity must not exceed the full load cell(s) capacity."
    ''' <summary>
    ''' csMaxAppliedCapacity2 and 3 end with a space, so a value or unit can follow them directly.
    ''' </summary>
    Public csMaxAppliedCapacity2 As String = "The weight is heavier than the "
    Public csMaxAppliedCapacity3 As String = "The weight is only "
    ''' <summary>
    ''' The 30% appears only in this text; the check behind it is not in this module.
    ''' </summary>
    Public csMaxAppliedCapacity4 As String = "A weight of at least 30% gives a more accurate calibration."
    ''' <summary>
    ''' Ends with ": " so the forbidden characters can be appended; Is_FileName_Valid strips \ | / :
    ''' &lt; &gt; * ? , " and line breaks from a name.
    ''' </summary>
    Public sInvalidFileNameMassage As String = "A calibration name can't hold these characters: "
    ''' <summary>
    ''' MAP_AZ_param1 to 8 are one message in lines without trailing spaces, so they must be joined
    ''' with line breaks or spaces; the 60% limit is stated only here.
    ''' </summary>
    Public MAP_AZ_param1 As String = "The auto-zero limits of this channel are wider than 60% of the"
    Public MAP_AZ_param2 As String = "maximum applied capacity."
    Public MAP_AZ_param3 As String = "With these limits the board could take a real load for zero."
    Public MAP_AZ_param4 As String = "Either the limits are changed to their default values,"
    Public MAP_AZ_param5 As String = "or the maximum applied capacity is entered again"
    Public MAP_AZ_param6 As String = "(it must be larger than the auto-zero limits)."
    Public MAP_AZ_param7 As String = "Click 'OK' to use the default auto-zero limits."
    Public MAP_AZ_param8 As String = "Click 'Cancel' to enter the maximum applied capacity again."
#End Region

#Region "Zero and weight checks"
    ''' <summary>
    ''' Starts with a space and an opening parenthesis, so it follows other text and the range and
    ''' closing parenthesis come after it.
    ''' </summary>
    Public csZero_A2D_range As String = " (The zero range is"
    Public cError_Still_Zero As String = "The scale still reads zero: put the known weight on the scale and click 'Ready' again."
    Public cError_Still_Zero_Title As String = "No weight on the scale"
    ''' <summary>
    ''' Ends with "Zero range" and no punctuation, so the range is appended right after it.
    ''' </summary>
    Public cNegative_Weight As String = "The reading is below zero: check the load cell's wiring and the weight. Zero range"
    Public cNegative_Weight_Title As String = "Negative weight"
    ''' <summary>
    ''' Ends with a space before the largest weight that is appended.
    ''' </summary>
    Public cA2D_out_of_range As String = "With this gain the A/D range ends before the maximum load. The largest weight it can show is "
    Public cTitle_A2D_out_of_range As String = "A/D out of range"
    Public cA2D_WGT_out_of_range As String = "The A/D reading is out of range. Check the load cell and its wiring."
    ''' <summary>
    ''' The five cWarning_Suspected_Weight pieces alternate with values: capacity, the share the
    ''' scale reads, that weight, and the known weight, in that order.
    ''' </summary>
    Public cWarning_Suspected_Weight1 As String = "Full load cell(s) capacity: "
    Public cWarning_Suspected_Weight2 As String = ". The scale reads "
    Public cWarning_Suspected_Weight3 As String = " of it, that is "
    Public cWarning_Suspected_Weight4 As String = ", while the known weight is "
    Public cWarning_Suspected_Weight5 As String = ". Check the weight and the parameters."
#End Region

#Region "Save"
    Public cAreUsureUwant2Calibrate As String = "Are you sure you want to save the new calibration to the board?"
    Public sCongratulations As String = "Congratulations"
    Public sSuccessInCalibration As String = "The calibration was saved to the board."
    Public sClickOK_toContinue As String = "Click 'OK' to continue."
    Public sDoYouWantToExit As String = "Do you want to exit?"
    Public cAreUsureUwant2ExitFromAPP_Yes_changes As String = "The new calibration has not been saved to the board."
    Public cAreUsureUwant2ExitFromAPP_no_changes As String = "Are you sure you want to exit?"
    ''' <summary>
    ''' XXXXX marks where the code puts the reason the channel counts as not calibrated.
    ''' </summary>
    Public s_Board_not_calibrated As String = "This channel is not calibrated: XXXXX"
#End Region

#Region "Library"
    ''' <summary>
    ''' In LibFileExist1 and 7, XXXXX marks where the library file's name goes; the seven lines make
    ''' up one question.
    ''' </summary>
    Public LibFileExist1 As String = "The library already holds XXXXX."
    Public LibFileExist2 As String = "Saving this calibration to the library replaces it."
    Public LibFileExist3 As String = "Click 'Yes' to replace the library file."
    Public LibFileExist4 As String = "Click 'No' to go back to the parameters, where you can"
    Public LibFileExist5 As String = "give the calibration another name"
    Public LibFileExist6 As String = "or uncheck 'Save to Library'."
    Public LibFileExist7 As String = "Replace XXXXX?"
    Public ErrAccessLibFile0 As String = "The library file can't be opened: "
    Public ErrAccessLibFile1 As String = "It may be open in another program."
    Public ErrAccessLibFile2 As String = "Click 'Yes' to try again after closing it,"
    Public ErrAccessLibFile3 As String = "or 'No' to go back to the parameters."
#End Region

#Region "Fast Digital Calibration"
    ''' <summary>
    ''' FDC_chekText1 to 9 are the lines of one confirmation, listing the two data sheet values Fast
    ''' Digital Calibration needs.
    ''' </summary>
    Public FDC_chekText1 As String = "Fast Digital Calibration"
    Public FDC_chekText2 As String = "calibrates without weights, from the load cell's data sheet:"
    Public FDC_chekText3 As String = "  - the real output in mV/V, and"
    Public FDC_chekText4 As String = "  - the zero balance in % of the output."
    Public FDC_chekText5 As String = "The board computes zero and gain from them and from the"
    Public FDC_chekText6 As String = "reference calibration stored in it."
    Public FDC_chekText7 As String = "The result is less accurate than a calibration with a"
    Public FDC_chekText8 As String = "known weight."
    Public FDC_chekText9 As String = "Do you want to use Fast Digital Calibration?"
    ''' <summary>
    ''' Ends with a space: FDCunchekText2 continues the same sentence.
    ''' </summary>
    Public FDCunchekText1 As String = "Back to the calibration with a known weight: "
    Public FDCunchekText2 As String = "you will take a new zero"
    Public FDCunchekText3 As String = "and capture a known weight on the scale."
    Public FDCunchekText4 As String = "The mV/V and zero balance entered are not used."
    Public FDCunchekText5 As String = "Do you want to leave Fast Digital Calibration?"
    ''' <summary>
    ''' The Check list names the inputs the board needs: the real mV/V, the zero balance, the
    ''' maximum applied capacity, the resolution, and a stored reference calibration.
    ''' </summary>
    Public mbxFastDigCalibErr0 As String = "Fast Digital Calibration is not possible with these values."
    Public mbxFastDigCalibErr1 As String = "Check:"
    Public mbxFastDigCalibErr2 As String = "  - the real mV/V of the load cell,"
    Public mbxFastDigCalibErr3 As String = "  - the zero balance,"
    Public mbxFastDigCalibErr4 As String = "  - the maximum applied capacity and the resolution,"
    Public mbxFastDigCalibErr5 As String = "  - that the board holds a reference calibration."
#End Region

#Region "Non-Linear Scale Adjustment"
    ''' <summary>
    ''' Used as the title of the Non-Linear Scale Adjustment form.
    ''' </summary>
    Public frmNLC_Adjustment As String = "Non-Linear Scale Adjustment"
    Public BoardNotSuportsNLSA As String = "This board's version does not support the Non-Linear Scale Adjustment."
    Public sNLSACalibWasChanged1 As String = "The calibration of this channel was changed in this session."
    Public sNLSACalibWasChanged2 As String = "The Non-Linear Scale Adjustment needs the calibration that is on the board."
    Public sNLSACalibWasChanged3 As String = "Restart the program to adjust the scale."
    Public MsgUsereducedMAC1 As String = "The maximum applied capacity was decreased."
    Public MsgUsereducedMAC2 As String = "Some points of the Non-Linear Scale Adjustment table"
    Public MsgUsereducedMAC3 As String = "are above the new maximum applied capacity."
    Public MsgUsereducedMAC4 As String = "The program has reduced the number of the table's points"
    Public MsgUsereducedMAC5 As String = "to the points under the new maximum applied capacity"
    ''' <summary>
    ''' XXXXX marks where the new number of points goes; like txtTableSizeUser, it leaves out the
    ''' zero point, which the board's table size adds back.
    ''' </summary>
    Public MsgUsereducedMAC6 As String = "(first zero point excluded): XXXXX points."
#End Region

#Region "Board, channel and port"
    Public TheBoardIsInStatus As String = "The board is suspended. Click 'Resume' first."
    ''' <summary>
    ''' vbCr breaks the text into two lines: the requirement and what to do about it.
    ''' </summary>
    Public TheDecimalSymbol As String = "The decimal symbol of this computer must be '.'." & vbCr & _
        "Change it in the regional settings and start the program again."
    Public Card_not_connected As String = "The board does not answer. Check that it is connected and powered."
    Public sUnable2communicate_with_LCIC As String = "Unable to communicate with the LCIC-4CH board."
    Public sE_SquareError As String = "E-square error: the board's memory test failed."
    Public sCriticalError As String = "Critical error"
    ''' <summary>
    ''' sCOMMproblem2 and 3 form one message: the symptom, then the remedy.
    ''' </summary>
    Public sCOMMproblem2 As String = "The board keeps sending data and does not leave its mode."
    Public sCOMMproblem3 As String = "Switch the board off and on, then start the program again."
#End Region

End Module
