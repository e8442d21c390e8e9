' Keeps tooltip and hint texts as public module-level strings and, in Read_Tooltips_Text_InRef,
' runs them through the tooltip text file. Each string starts with its built-in English text, so
' when the file is absent those texts stay as they are and only the missing-files list grows. When
' the file exists, the routine opens it once on a free file number, retrying while another program
' holds it. It then hands every read string with a key name to Read_1Ref_StringVariable, in a
' fixed order on that one number. Afterwards a nonzero fail count adds the file to the
' faulty-files list, and the file is closed.
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Environment
Imports System.Math

Module TooltipsSettings

    ''' <summary>
    ''' The zero-limit texts declared here come first in the module but are passed to the reader
    ''' last, after every other string.
    ''' </summary>
    Public gTipEnabledMinMaxZeroLimits As String = "Enabled only if 'Activate' is checked."
    Public gTipFixedMinMaxZeroLimits As String = "Min/Max Limits are FIXED around calibration zero."

    Public gTipFloatingMinMaxZeroLimits As String = "Min/Max Limits FLOAT around each new (auto or manual) zero."
    Public gTipSemiFloatingMinMaxZeroLimits As String = "Min/Max Limits FLOAT around each new manual (but not auto) zero."

    ''' <summary>
    ''' The two halves of this text are separate strings. XXXXX, YYYYY and ZZZZZ are literal letters
    ''' inside the text as written, so any number or unit meant to appear there has to be put in by
    ''' the code that shows the string.
    ''' </summary>
    Public gTipSpecifyMaxZeroShift1 As String = "Max. ACCUMULATIVE shift (from calibration zero) allowed by (auto or manual) zero "
    Public gTipSpecifyMaxZeroShift2 As String = "(that is, the accumulative shift may fluctuate between XXXXX ZZZZZ and YYYYY ZZZZZ)."

    Public gTipAfterBrdResetWimModeRuns As String = "After controller reset the controller runs WiM-mode immediately."
    Public gTipAfterBrdResetGenModeRuns As String = "After controller reset the controller stays in general-mode."

    Public gsClickToShowAdvanceParameters As String = "Click to Show Advanced Parameters"
    Public gsClickToHideAdvanceParameters As String = "Click to Hide Advanced Parameters"

    ''' <summary>
    ''' In these strings XXXXX is plain text, not a format slot, so a String.Format call would leave
    ''' it unchanged.
    ''' </summary>
    Public TipWgtCorrFactor1 As String = "View/update the table of ‘Weight Correction Factors’"
    Public TipWgtCorrFactor2a As String = "Current table size: XXXXX line(s)"
    Public TipWgtCorrFactor2b As String = "Currently Correction Factor not active"

    ''' <summary>
    ''' The leading and trailing spaces are part of each value and stay in place when the three
    ''' parts are joined.
    ''' </summary>
    Public TipLbLThreshold1 As String = " Minimum weight for a real object. "
    Public TipLbLThreshold2 As String = " Excluding, for example, a human being passing "
    Public TipLbLThreshold3 As String = " on the scale."

    ''' <summary>
    ''' The Input3 texts are read from the file, but the matching gToolTip4 set on the next lines is
    ''' never passed to the reader here. That set keeps its built-in text even when the file is
    ''' present.
    ''' </summary>
    Public gToolTip3Text0 As String = "Parameter=0: Input3 is disabled (does not reset Axle Counter)"
    Public gToolTipText1a As String = "Parameter=1: Input3 is Enabled (resets Axle Counter"
    Public gToolTipText1b As String = "but sends nothing to PC)"
    Public gToolTipText2a As String = "Parameter=2: Input3 is Enabled (resets Axle Counter) "
    Public gToolTipText2b As String = "and sends to PC 'o'+C/R "
    Public gToolTip4Text0 As String = "Parameter=0: Input3 is disabled (does not reset Axle Counter)"
    Public gToolTip4Text1a As String = "Parameter=1: Input3 is Enabled (resets Axle Counter"
    Public gToolTip4Text1b As String = "but sends nothing to PC)"
    Public gToolTip4Text2a As String = "Parameter=2: Input3 is Enabled (resets Axle Counter) "
    Public gToolTip4Text2b As String = "and sends to PC 'o'+C/R "

    Public FillParamWillBeSaved As String = "Filling parameters will be saved to file"
    Public FillParamWillNotBeSaved As String = "Filling parameters will not be saved to file"
    ''' <summary>
    ''' Like the other strings with XXXXX, this holds the marker letters literally until someone
    ''' substitutes a value.
    ''' </summary>
    Public Tip_LbLUnit As String = "Actual XXXXX"
    Public TipStabilizationTime As String = "Stable duration required"
    Public TipSortStabilizationTimeout As String = "Max. test time"
    Public TipStableDeltaWeight As String = "Max. valid delta weight"

    Public sFileNameCntContain As String = "A file name cannot contain any of the following characters: "

    Public csShow_Recovery_timeout_value As String = "Click to show 'SCI Refresh Rate' parameter"
    Public csShow_Baudrate_value As String = "Click to show 'Baud Rate' parameter"
    Public TipIntegration As String = "Actual Integration = XXXXX"

    ''' <summary>
    ''' Most of these multi-part tips begin and end with spaces that belong to the value. Trimming
    ''' them would run the words of adjacent parts together.
    ''' </summary>
    Public TipExpectedSpeed As String = " A rough (not accurate) estimate of vehicle's expected speed. "
    Public TipIntegration1 As String = " A 'bonus' to be added to the automatically calculated "
    Public TipIntegration2 As String = " integration in order to form the Actual Integration. "
    Public TipSensitivity1 As String = " Increase if the weight reported is too high. "
    Public TipSensitivity2 As String = " Decrease if the weight reported is too low. "
    Public TipImpactLevel_wim1 As String = " Impact time in percents of the total time (100%) "
    Public TipImpactLevel_wim2 As String = " that the object is on the scale "
    Public TipTime_Limit_ms1 As String = " Increase only if dummy axles are reported. "
    Public TipTime_Limit_ms2 As String = " Decrease if the reported speed is too low. "
    Public TipSpeedCorrectionFactor1 As String = "'Speed Correction Factor' = 1.000 gives the theoretical speed."
    Public TipSpeedCorrectionFactor2 As String = " If real speed is different,  "
    Public TipSpeedCorrectionFactor3 As String = " change the 'Speed Correction Factor' accordingly."
    Public TipMaxSpeed1 As String = " Vehicle's maximal expected speed. "
    Public TipMaxSpeed2 As String = " (A faster speed will be considered  "
    Public TipMaxSpeed3 As String = "  as a noise, hence ignored.) "
    Public TipScaleWidth1 As String = " Specify the real width of your scale "
    Public TipScaleWidth2 As String = " in order to get true speed report. "
    Public TipGetResultImmediately1 As String = " May be checked only if a PC (or another remote computer) "
    Public TipGetResultImmediately2 As String = " is both CONNECTED and LISTENING to the controller. "
    Public TipGetResultImmediately3 As String = " Should be uncheck if the controller functions as a 'stand alone' "
    Public TipGetResultImmediately4 As String = " device, that is, with no connection to a computer. "
    Public sTipWIMmodeHowTostart_chk As String = "How to start or end a vehicle"
    Public sTipWIMmodeHowTostart_unchk As String = "How to start (enter) the WIM-mode or end (exit) it"
    Public sTipWIMmodeTimeout1 As String = " After starting the WIM-mode, exit this mode "
    Public sTipWIMmodeTimeout2 As String = " (returning to the general mode) if no object is detected "
    ''' <summary>
    ''' The value 0 mentioned in this text is only wording here. Nothing in this module checks or
    ''' enforces a timeout.
    ''' </summary>
    Public sTipWIMmodeTimeout3 As String = " for the specified time. Specify 0 in order to never exit. "
    Public tip4DLED_WGT As String = "Weight Resolution = XXXXX"

    Public sTTT_Click2showZeroReset As String = "Click to show Zero / Reset parameters."
    Public Tip_WiM_modeIndicationTxt As String = "Which output should light in WiM-mode:"
    Public sNone0 As String = "0: None"

    Public TipChkEnableGenSPinModeTxt As String = "Check if you need the ‘General Setpoints’ feature also during the WiM-mode"

    ''' <summary>
    ''' Each of these four values begins with an apostrophe character inside the quotes. It is part
    ''' of the text, not a Visual Basic comment mark.
    ''' </summary>
    Public sTTT_Click2showFiltering1 As String = "'Use these parameters to configure -"
    Public sTTT_Click2showFiltering2 As String = "'* how to ZERO the weight by input3, or"
    Public sTTT_Click2showFiltering3 As String = "'* how to RESET the controller by input4."
    Public sTTT_Click2showFiltering4 As String = "'Click to close this box."

    ''' <summary>
    ''' Uses the path in sApplication_Tooltips_txt. On a missing file it only records the path.
    ''' Otherwise it opens the file, passes every read string to Read_1Ref_StringVariable, reports a
    ''' nonzero fail count and closes the file.
    ''' </summary>
    Sub Read_Tooltips_Text_InRef()
        Dim jFile As Integer

        ' No file means no reads at all, so each string keeps the value its declaration gave it.
        If Not File.Exists(sApplication_Tooltips_txt) Then
            ' Each missing path is appended followed by CrLf, so several missing files form a list
            ' with one path per line.
            sLang_Missing_files = sLang_Missing_files + sApplication_Tooltips_txt + vbCrLf

        Else

            ' The & operator appends the character "3" as text to iStart_Lang, whatever type that
            ' name has. This only happens on the branch where the file exists.
            iStart_Lang = iStart_Lang & "3"

            ' FreeFile returns a file number not currently in use. The same number is later used
            ' for every read and for the final close.
            jFile = FreeFile()
            ' TipStringNumber and TipPrevString are shared state. They are reset here, before the
            ' first read, so nothing counted or kept during an earlier load carries into this one.
            TipStringNumber = 0

            TipPrevString = ""

            ' The loop ends only by Exit Do after a successful open. A busy file sends control
            ' back to the top for another immediate try, with no delay and no limit on the number
            ' of tries.
            Do
                Try
                    ' The tooltips path is copied into sApplication_ContrMsgTips_txt before the
                    ' open. That way the busy check below and the faulty-files entry at the end
                    ' both name this file.
                    sApplication_ContrMsgTips_txt = sApplication_Tooltips_txt
                    FileOpen(jFile, sApplication_Tooltips_txt, OpenMode.Input, OpenAccess.Default, OpenShare.Default)

                Catch ex As Exception
                    ' The number is closed before the retry or the exit, so the next FileOpen on
                    ' jFile does not hit a number that is still open.
                    FileClose(jFile)
                    ' Is_file_busy_By_other_Appl decides between another attempt and ending
                    ' through Do_End_Application. It receives both the exception and the file
                    ' name.
                    If Is_file_busy_By_other_Appl(ex, sApplication_ContrMsgTips_txt) Then
                        Continue Do
                    Else
                        Do_End_Application()
                    End If

                End Try
                Exit Do
            Loop

            ' Every call passes the same open file number plus a key string. Adding or moving a
            ' string means adding or moving its call in this sequence.
            Call Read_1Ref_StringVariable(jFile, gTipAfterBrdResetWimModeRuns, "gTipAfterBrdResetWimModeRuns")
            Call Read_1Ref_StringVariable(jFile, gTipAfterBrdResetGenModeRuns, "gTipAfterBrdResetGenModeRuns")
            Call Read_1Ref_StringVariable(jFile, gsClickToShowAdvanceParameters, "gsClickToShowAdvanceParameters")
            Call Read_1Ref_StringVariable(jFile, gsClickToHideAdvanceParameters, "gsClickToHideAdvanceParameters")

            Call Read_1Ref_StringVariable(jFile, TipWgtCorrFactor1, "TipWgtCorrFactor1")
            Call Read_1Ref_StringVariable(jFile, TipWgtCorrFactor2a, "TipWgtCorrFactor2a")
            Call Read_1Ref_StringVariable(jFile, TipWgtCorrFactor2b, "TipWgtCorrFactor2b")

            Call Read_1Ref_StringVariable(jFile, TipLbLThreshold1, "TipLbLThreshold1")
            Call Read_1Ref_StringVariable(jFile, TipLbLThreshold2, "TipLbLThreshold2")
            Call Read_1Ref_StringVariable(jFile, TipLbLThreshold3, "TipLbLThreshold3")

            ' The key passed here is the text shown, not the variable's own name.
            Call Read_1Ref_StringVariable(jFile, gToolTip3Text0, "gToolTipText0")
            Call Read_1Ref_StringVariable(jFile, gToolTipText1a, "gToolTipText1a")
            Call Read_1Ref_StringVariable(jFile, gToolTipText1b, "gToolTipText1b")
            Call Read_1Ref_StringVariable(jFile, gToolTipText2a, "gToolTipText2a")
            Call Read_1Ref_StringVariable(jFile, gToolTipText2b, "gToolTipText2b")
            Call Read_1Ref_StringVariable(jFile, FillParamWillBeSaved, "FillParamWillBeSaved")
            Call Read_1Ref_StringVariable(jFile, FillParamWillNotBeSaved, "FillParamWillNotBeSaved")
            Call Read_1Ref_StringVariable(jFile, Tip_LbLUnit, "Tip_LbLUnit")
            Call Read_1Ref_StringVariable(jFile, TipStabilizationTime, "TipStabilizationTime")
            Call Read_1Ref_StringVariable(jFile, TipSortStabilizationTimeout, "TipSortStabilizationTimeout")
            Call Read_1Ref_StringVariable(jFile, TipStableDeltaWeight, "TipStableDeltaWeight")

            Call Read_1Ref_StringVariable(jFile, sFileNameCntContain, "sFileNameCntContain")

            Call Read_1Ref_StringVariable(jFile, csShow_Recovery_timeout_value, "csShow_Recovery_timeout_value")
            Call Read_1Ref_StringVariable(jFile, csShow_Baudrate_value, "csShow_Baudrate_value")
            Call Read_1Ref_StringVariable(jFile, TipIntegration, "TipIntegration")

            Call Read_1Ref_StringVariable(jFile, TipExpectedSpeed, "TipExpectedSpeed")
            Call Read_1Ref_StringVariable(jFile, TipIntegration1, "TipIntegration1")
            Call Read_1Ref_StringVariable(jFile, TipIntegration2, "TipIntegration2")
            Call Read_1Ref_StringVariable(jFile, TipSensitivity1, "TipSensitivity1")
            Call Read_1Ref_StringVariable(jFile, TipSensitivity2, "TipSensitivity2")

            Call Read_1Ref_StringVariable(jFile, TipImpactLevel_wim1, "TipImpactLevel_wim1")
            Call Read_1Ref_StringVariable(jFile, TipImpactLevel_wim2, "TipImpactLevel_wim2")
            Call Read_1Ref_StringVariable(jFile, TipTime_Limit_ms1, "TipTime_Limit_ms1")
            Call Read_1Ref_StringVariable(jFile, TipTime_Limit_ms2, "TipTime_Limit_ms2")
            Call Read_1Ref_StringVariable(jFile, TipSpeedCorrectionFactor1, "TipSpeedCorrectionFactor1")
            Call Read_1Ref_StringVariable(jFile, TipSpeedCorrectionFactor2, "TipSpeedCorrectionFactor2")
            Call Read_1Ref_StringVariable(jFile, TipSpeedCorrectionFactor3, "TipSpeedCorrectionFactor3")
            Call Read_1Ref_StringVariable(jFile, TipMaxSpeed1, "TipMaxSpeed1")
            Call Read_1Ref_StringVariable(jFile, TipMaxSpeed2, "TipMaxSpeed2")
            Call Read_1Ref_StringVariable(jFile, TipMaxSpeed3, "TipMaxSpeed3")
            Call Read_1Ref_StringVariable(jFile, TipScaleWidth1, "TipScaleWidth1")
            Call Read_1Ref_StringVariable(jFile, TipScaleWidth2, "TipScaleWidth2")
            Call Read_1Ref_StringVariable(jFile, TipGetResultImmediately1, "TipGetResultImmediately1")
            Call Read_1Ref_StringVariable(jFile, TipGetResultImmediately2, "TipGetResultImmediately2")
            Call Read_1Ref_StringVariable(jFile, TipGetResultImmediately3, "TipGetResultImmediately3")
            Call Read_1Ref_StringVariable(jFile, TipGetResultImmediately4, "TipGetResultImmediately4")

            Call Read_1Ref_StringVariable(jFile, sTipWIMmodeHowTostart_chk, "sTipWIMmodeHowTostart_chk")
            Call Read_1Ref_StringVariable(jFile, sTipWIMmodeHowTostart_unchk, "sTipWIMmodeHowTostart_unchk")
            Call Read_1Ref_StringVariable(jFile, sTipWIMmodeTimeout1, "sTipWIMmodeTimeout1")
            Call Read_1Ref_StringVariable(jFile, sTipWIMmodeTimeout2, "sTipWIMmodeTimeout2")
            Call Read_1Ref_StringVariable(jFile, sTipWIMmodeTimeout3, "sTipWIMmodeTimeout3")
            Call Read_1Ref_StringVariable(jFile, tip4DLED_WGT, "tip4DLED_WGT")

            Call Read_1Ref_StringVariable(jFile, sTTT_Click2showZeroReset, "sTTT_Click2showZeroReset")
            Call Read_1Ref_StringVariable(jFile, Tip_WiM_modeIndicationTxt, "Tip_WiM_modeIndicationTxt")

            Call Read_1Ref_StringVariable(jFile, sNone0, "sNone0")
            Call Read_1Ref_StringVariable(jFile, TipChkEnableGenSPinModeTxt, "TipChkEnableGenSPinModeTxt")

            Call Read_1Ref_StringVariable(jFile, sTTT_Click2showFiltering1, "sTTT_Click2showFiltering1")
            Call Read_1Ref_StringVariable(jFile, sTTT_Click2showFiltering2, "sTTT_Click2showFiltering2")
            Call Read_1Ref_StringVariable(jFile, sTTT_Click2showFiltering3, "sTTT_Click2showFiltering3")
            Call Read_1Ref_StringVariable(jFile, sTTT_Click2showFiltering4, "sTTT_Click2showFiltering4")

            ' The zero-shift and zero-limit strings are the last ones read.
            Call Read_1Ref_StringVariable(jFile, gTipSpecifyMaxZeroShift1, "gTipSpecifyMaxZeroShift1")
            Call Read_1Ref_StringVariable(jFile, gTipSpecifyMaxZeroShift2, "gTipSpecifyMaxZeroShift2")

            Call Read_1Ref_StringVariable(jFile, gTipEnabledMinMaxZeroLimits, "gTipEnabledMinMaxZeroLimits")
            Call Read_1Ref_StringVariable(jFile, gTipFixedMinMaxZeroLimits, "gTipFixedMinMaxZeroLimits")
            Call Read_1Ref_StringVariable(jFile, gTipFloatingMinMaxZeroLimits, "gTipFloatingMinMaxZeroLimits")
            Call Read_1Ref_StringVariable(jFile, gTipSemiFloatingMinMaxZeroLimits, "gTipSemiFloatingMinMaxZeroLimits")

            ' The message is built only when the counter is above zero. For example, a count of 2
            ' appends CrLf, then the tooltip file path, then "(2)".
            If cApplication_Tooltips_FailCounter > 0 Then
                sLang_Faulty_files = sLang_Faulty_files + vbCrLf + sApplication_ContrMsgTips_txt + "(" + CStr(cApplication_Tooltips_FailCounter) + ")"
            End If

            ' This close is reached only on the branch where the file exists, after all reads are
            ' done.
            FileClose(jFile)
        End If

    End Sub


End Module
