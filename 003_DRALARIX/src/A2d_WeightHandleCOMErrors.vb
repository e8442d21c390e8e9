' Code for the A2d_Weight form's startup, shutdown, configuration and calibration. Startup opens
' the serial link, builds helper forms, lays out the scale and axle groups and starts the main
' weighing loop. The config helpers keep a comma-separated settings file: SaveConfigDefault writes
' a layout that LoadConfigFile_LWM2 reads back field by field. The calibration readers query the
' board through Read_LCIC_WIM, check each answer against a range and fall back to defaults. Any
' bad answer sets the shared Card_Not_Calibrated_flag2, and a channel mismatch or a missing
' calibration ends the application. A2D_WGT_Flag is set when startup runs and cleared when the
' form closes.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Activator
Imports System.Math
Imports System.Messaging
Imports System.EventArgs
Imports System.IO
Imports DRALARIX.GlobalConsts

Partial Public Class A2d_Weight

    Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' Runs the whole startup sequence. The serial port is opened first. Each later setup stage has
    ''' its own Try, so a failure in one stage stops in the debugger and the following stages still
    ''' run. Only exceptions that escape those inner blocks, such as a failure to open the port,
    ''' reach the outer handler that logs and calls CommunicationTest.
    ''' </summary>
    Private Sub do_A2D_WGT_with_Options()
        Const csModul As String = "do_A2D_WGT_with_Options"
        Dim fWeight As Single
        Dim iFlagError As Integer

        Try
            ' The port is closed and then opened with 8 data bits, no parity, one stop bit and a
            ' 4096 buffer, at the rate held in iBaudRateCur.
            m_CommPort.Close()
            ' The closing handler clears this flag again, so it is True only while the form is
            ' running.
            A2D_WGT_Flag = True
            m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)

            Dim strError As String
            Dim iEventId As Integer
            Dim iFlagInit As Integer = 1
            strError = ""
            Try
                ' The summary form is created, shown and then hidden at once, so it exists but
                ' stays out of view until it is requested.
                Frm_TruckSummary = New FrmTruckSummary
                Frm_TruckSummary.Show()
                Frm_TruckSummary.Hide()

                Frm_Simulator = New FrmSimulator
                Read_Simulator_Parameters()
                Frm_Simulator.Hide()

                iEventId = 0 'First event should be START
                iError_counter = 0
                Print_Log_A2D_Wgt("Start Application: ")
                Print_SerNumber_to_ErrorLogFile("Controller Ser. Number:  " & LbLSerialNumberD.Text)
                Call Read_VersionNumber()
                Start_Me_text = Me.Text
                LbLStability.Visible = False
                LbLSerialNumberD.Visible = False
                GrLoopTime.Visible = False
                iFlag_Show_Details4Garlevik = 0
                Application.DoEvents()

                ' Get and Set  Board_in_Gen_Mode
                Dim bFlag1 As Boolean
                Dim bFlagGenMode As Object = Is_theBoard_in_Gen_Mode()
                GrTruckID.Text = "Car ID"
                btnShowTruckSummary.Text = "Show Car Summary"

                CreateLeftAndRightScales()

                txtTruckID.Text = csTruckIdDefault

                bFlag1 = DLedCurWgtLR(1).Enabled

            Catch ex As System.Exception
                ' Breaks into the debugger, then lets startup continue with the zero-marker
                ' stages.
                System.Diagnostics.Debugger.Break()

            End Try
            Try
                ' Places scale 1's zero-origin picture over the calibration button if the last
                ' zero came from calibration, and over the manual-zero button otherwise.
                LastZeroFrom(1) = getZeroFrom(1)
                If LastZeroFrom(1) = csLastZeroFromCalib Then
                    picZeroFromLR(1).Left = getLeftArrayForPict(btnZeroCalibLR(1))
                Else
                    picZeroFromLR(1).Left = getLeftArrayForPict(btnZeroManualLR(1))
                End If
            Catch ex As Exception
                System.Diagnostics.Debugger.Break()
            End Try

            Try
                ' Same placement for scale 2. A failure here also skips the idle status and
                ' InitWgtAfterFilters, because they share this Try block.
                LastZeroFrom(2) = getZeroFrom(2)
                If LastZeroFrom(2) = csLastZeroFromCalib Then
                    picZeroFromLR(2).Left = getLeftArrayForPict(btnZeroCalibLR(2))
                Else
                    picZeroFromLR(2).Left = getLeftArrayForPict(btnZeroManualLR(2))
                End If

                LbLStatus.Text = csIDLE
                LbLStatus.BackColor = Color.LightYellow
                Call InitWgtAfterFilters()

            Catch ex As Exception
                System.Diagnostics.Debugger.Break()
            End Try


            Try
                LblWelcome.Visible = False
                ProgressBar_0.Visible = False

                ' Layout chain: the axle group sits directly below the hunting group and takes the
                ' width and left edge of Gr_In_Out. The hunting group is then stretched to end at
                ' the axle group's right edge. For example, with axle Left 10, Width 600 and
                ' hunting Left 20, the hunting width becomes 590.
                GrAxlesAll.Top = GrHuntingControl.Top + GrHuntingControl.Height
                Me.Height = me_H_with_I_O
                GrAxlesAll.Width = Gr_In_Out.Width
                GrAxlesAll.Left = Gr_In_Out.Left
                GrAxlesAll.Height = 320
                GrPortName.Top = GrHuntingControl.Top
                GrPortName.Left = GrAxlesAll.Left
                GrPortName.Visible = True
                GrHuntingControl.Width = GrAxlesAll.Width + GrAxlesAll.Left - GrHuntingControl.Left
                GrHuntingControl.Text = csHUNTINGManagement

                GrScaleLR(1).Left = GrAxlesAll.Left
                GrScaleLR(2).Left = GrAxlesAll.Width + GrAxlesAll.Left - GrScaleLR(2).Width
                GrHuntingControl.Visible = True
                SetButtonAsEnabled(btnStop, False)
                btnLED.Text = csLed2
                btnLED.Font = New Font("Microsoft Sans Serif", 7.8, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
                Call Init_ToolTip()
                Flag_Do_Zero = 0
                Call StartTruck()
                ' txtTruckID is enabled after Do_controls_Enabled(False), so it stays enabled
                ' whatever that call changed.
                Call Do_controls_Enabled(False)
                txtTruckID.Enabled = True
                ' Start mark, in tick-count milliseconds, for later elapsed-time checks on the LED
                ' weight.
                StartTimeWgtOnLED = GetTickCount()
                Activated_form_Flag = True

            Catch ex As System.Exception
                System.Diagnostics.Debugger.Break()

            End Try
            Flag_CTRL_GRI = False
            Try

                ' The constant condition always selects this branch. It makes one direct pass of
                ' Do_A1mainLoop, then enables TimerMainLoop, and startup returns without blocking.
                If 3 = 3 Then
                    Do_A1mainLoop()
                    TimerMainLoop.Enabled = True
                Else
                    ' Wait for DATA for next axle !!!  The Main Loop 
                    Do While A2D_WGT_Flag = True
                        Call Do_A1mainLoop()
                        Application.DoEvents()
                    Loop

                    ' Close Communication after leaving the loop 
                    m_CommPort.Close()
                End If


            Catch ex As System.Exception
                iFlagError = 3
            End Try

        Catch ex As System.Exception
            ' Reached when opening the port fails or an exception escapes the inner blocks. The
            ' message is logged and the exception is passed to CommunicationTest with code 7.
            iFlagError = 4
            Print_Log_A2D_Wgt("After Loop2" & " ex.msg = " & ex.Message)
            Call CommunicationTest(7, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the error label and sets the tooltip timings and texts. The filter tooltips copy
    ''' iFilterForCh at call time, so a later filter change is not shown until this runs again.
    ''' Failures are only logged.
    ''' </summary>
    Private Sub Init_ToolTip()
        Const csModul As String = "Init_ToolTip"
        Dim StrToolTip As String
        LbLErrorMessage.Text = ""
        ' Set the display duration in milliseconds of the tooltip.
        toolTip1.AutoPopDelay = 5000
        ' Set the initial delay in milliseconds after the mouse pointer stops before tooltip.
        toolTip1.InitialDelay = 100
        ' Set the delay in milliseconds for subsequent tooltip display as mouse hovers from one object to next
        toolTip1.ReshowDelay = 50
        ' Controls whether tooltip shows even when its parent Form is inactive.
        toolTip1.ShowAlways = True
        Try
            toolTip1.SetToolTip(btnStart, "Click to start Car Hunting")
            toolTip1.SetToolTip(btnStop, "Click to stop Car Hunting")
            toolTip1.SetToolTip(picZeroFromLR(1), "Your last zeroing operation")
            toolTip1.SetToolTip(picZeroFromLR(2), "Your last zeroing operation")
            toolTip1.SetToolTip(DLedCurWgtLR(1), "Filter = " & iFilterForCh(1))
            toolTip1.SetToolTip(DLedCurWgtLR(2), "Filter = " & iFilterForCh(2))

        Catch ex As Exception
            Print_Log_A2D_Wgt("Init_ToolTip() ex " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closing is cancelled unless WarningBeforeExit returns True. On confirmation the running flag
    ''' is cleared before End_Application runs.
    ''' </summary>
    Private Sub A2d_Weight_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Const csModule As String = "A2d_weight_Closing~A2d_Weight"

        If WarningBeforeExit() = False Then
            e.Cancel = True
        Else
            A2D_WGT_Flag = False ' Do this in any case; 

            End_Application()
        End If


    End Sub
    ''' <summary>
    ''' Counts occurrences of str inside src, overlaps included. It returns 0 for an empty src, an
    ''' empty str or any exception, because a VB Function that ends without Return yields the
    ''' default 0.
    ''' </summary>
    Private Function GetNumberOfstrings(ByVal src As String, ByVal str As String) As Integer
        Const csModul As String = "GetNumberOfstrings~A2d_Weight"
        Dim total As Integer = 0
        Dim position As Integer = 0
        Dim strsr_Length As Integer
        Dim str_Length As Integer
        Dim demi As String

        Try
            ' In VB, comparing a String to Nothing with = is also True for "", so an empty src
            ' already returns here.
            If src = Nothing Then
                Return 0
            End If
            strsr_Length = src.Length
            str_Length = str.Length

            If strsr_Length = 0 Then
                Return 0
            End If

            If str_Length = 0 Then
                Return 0
            End If

            position = 0
            Dim i As Integer
            i = 0
            While (i >= 0)
                ' IndexOf(String, Int32) compares using the current culture. Restarting one
                ' character past each hit counts overlaps: src "aaaa" with str "aa" finds 0, 1 and
                ' 2, so the total is 3.
                i = src.IndexOf(str, position)
                If (i = -1) Then
                    Exit While
                End If

                total += 1
                position = i + 1
            End While

            Return total

        Catch ex As System.Exception


        End Try


    End Function

    ''' <summary>
    ''' Loads the thresholds, the auto-stop value, the differential limit and the unit from
    ''' LWM_Config_txt. If the file is missing or cannot be read, defaults are written and the
    ''' method jumps back to Start to read them.
    ''' </summary>
    Private Sub LoadConfigFile_LWM2()
        Const csModul As String = "LoadConfigFile_LWM2~A2d_Weight"
        Dim filenameConfigLWM As String
        Dim Parameter_Name As String
        Dim intOutFile As Integer
        Dim strLine As String
        Dim strPath As String
        Dim Dummy As String
Start:
        Try

            If File.Exists(LWM_Config_txt) Then

                ' FreeFile supplies an unused file number for the VB file functions.
                intOutFile = FreeFile()
                FileOpen(intOutFile, LWM_Config_txt, OpenMode.Input)

                ' The first line is a header (SaveConfigDefault writes the file path there) and is
                ' discarded.
                strLine = LineInput(intOutFile)

                strPath = Directory.GetCurrentDirectory()
                If File.Exists(strPath) Then

                Else

                End If
                ' Input reads one comma-delimited field at a time. Each setting is therefore a
                ' name field, discarded in Parameter_Name, followed by its value. For "IN
                ' Threshold, 0", that means "IN Threshold" and then 0.
                Input(intOutFile, Parameter_Name)
                Input(intOutFile, fIN_Threshold)

                Input(intOutFile, Parameter_Name)
                Input(intOutFile, fOUT_Threshold)

                Input(intOutFile, Parameter_Name)
                Input(intOutFile, fAuto_Stop_After)

                Input(intOutFile, Parameter_Name)
                Input(intOutFile, fDifferential_Limit)

                Input(intOutFile, Parameter_Name)
                Input(intOutFile, sUnit)
                ' Consumes the trailing "IMS" line that SaveConfigDefault writes last.
                Input(intOutFile, Parameter_Name)

                FileClose(intOutFile)
                lblUnitNameWGT.Text = sUnit

            Else
                ' Writes a default file, then goes back to Start, where File.Exists now succeeds.
                Call SaveConfigDefault()
                GoTo Start
            End If

        Catch ex As Exception
            ' On any read error the handle is closed, the file is overwritten with defaults and
            ' reading restarts from Start.
            MessageBox.Show(Err.Description.ToString, "Error during reading Config file: " & LWM_Config_txt, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            FileClose(intOutFile)
            Call SaveConfigDefault()
            GoTo Start
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites LWM_Config_txt with default values in exactly the order LoadConfigFile_LWM2 reads
    ''' them: a header, five name/value lines and a final marker. FileOpen sits outside the Try, so
    ''' an open failure goes to the caller instead of this method's message.
    ''' </summary>
    Private Sub SaveConfigDefault()
        Const csModul As String = "SaveConfigDefault~A2d_Weight"

        Dim intOutFile As Integer
        intOutFile = FreeFile()
        FileOpen(intOutFile, LWM_Config_txt, OpenMode.Output)
        Try

            ' Header line holding the config path; the reader skips it with LineInput.
            PrintLine(intOutFile, LWM_Config_txt)
            PrintLine(intOutFile, "IN Threshold, 0")
            PrintLine(intOutFile, "OUT Threshold, 0")
            PrintLine(intOutFile, "Auto Stop After, 5 ")
            PrintLine(intOutFile, "Differential Limit, 0")
            ' The default unit is whatever text Cbx_Unit shows at the moment of the call.
            PrintLine(intOutFile, "Unit, " & Cbx_Unit.Text)
            PrintLine(intOutFile, "IMS")

            FileClose(intOutFile)

        Catch ex As System.Exception
            MessageBox.Show("Error in SaveConfigDefault  " & ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Reads the unit index and the display-resolution index of channels 1 and 2 from the board. It
    ''' then ends the application if the two channels disagree on either value.
    ''' </summary>
    Private Sub Read_Unit_and_Resolution_for_2Channels()
        Const csModul As String = "Read_Unit_and_Resolution_for_2Channels~A2d_Weight"
        Dim FieldResponse As String
        Dim strMes, strMes1 As String
        Dim i As Integer

        For i = 1 To 2
            Try     ' Read Unit
                Call Read_LCIC_WIM(GlobalConsts.sR2_Unit_CH(i), LBLWork, "0", FieldResponse, "1")

                If IsNumeric2(FieldResponse) Then
                    Try
                        fResponse = Convert.ToDouble(FieldResponse)
                        ' A unit index is stored only when 0 <= value < the number of unit items.
                        ' With 5 items, "4" is stored and "5" is not. A rejected value leaves
                        ' i2_Unit_indexCH(i) unchanged; only FieldResponse is reset to "0".
                        If 0.0# <= fResponse And fResponse < Cbx_Unit.Items.Count Then
                            i2_Unit_indexCH(i) = CInt(fResponse)
                        Else
                            FieldResponse = CStr(0)
                        End If
                    Catch ex2 As System.Exception
                        Card_Not_Calibrated_flag2 = True
                        FieldResponse = CStr(0)
                    End Try

                Else
                    MessageBox.Show("Unknown unit :( ", "Error ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Card_Not_Calibrated_flag2 = True
                End If

                Call Read_LCIC_WIM(GlobalConsts.sR5_Resolution_CH(i), LBLWork, "0", FieldResponse, "11")

                If IsNumeric2(FieldResponse) Then
                    Try
                        fResponse = Convert.ToDouble(FieldResponse)
                        ' Resolution indexes from 0 to 17 are stored. Otherwise only fResponse
                        ' becomes 11, and i5_Resolution_indexCH(i) keeps its earlier value.
                        If 0 <= fResponse And fResponse <= 17 Then
                            GlobalConsts.i5_Resolution_indexCH(i) = CInt(fResponse)
                        Else
                            fResponse = 11.0
                        End If
                    Catch ex2 As System.Exception
                        fResponse = 11.0
                        Card_Not_Calibrated_flag2 = True
                    End Try
                Else
                    fResponse = 11.0
                    Card_Not_Calibrated_flag2 = True
                End If

            Catch ex As System.Exception
                ' A failure on one channel breaks into the debugger, and the loop goes on to the
                ' next channel.
                Debugger.Break()
            End Try
        Next

        strMes = ""
        ' Both checks add to one message, so units 1 and 2 together with resolutions 11 and 12
        ' produce two lines before the closing instructions.
        If GlobalConsts.i2_Unit_indexCH(1) <> GlobalConsts.i2_Unit_indexCH(2) Then
            strMes = "The channels have different weighing units." & vbCrLf
        End If

        If GlobalConsts.i5_Resolution_indexCH(1) <> GlobalConsts.i5_Resolution_indexCH(2) Then
            strMes &= "The channels have different display resolutions." & vbCrLf
        End If


        If strMes <> "" Then
            strMes &= "After you click OK, this application will terminate." & vbCrLf
            strMes &= vbCrLf
            strMes &= "Please run the LCIC-4CH-CALIBRATION utility " & vbCrLf
            strMes &= "and make sure that both channels have " & vbCrLf
            strMes &= "the same ‘Unit’ and the same ‘Display Resolutions’," & vbCrLf
            strMes &= "then run the LCIC-4CH-CAR-HUNTER application again." & vbCrLf
            strMes &= vbCrLf

            MessageBox.Show(strMes, "Attention!!!", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Shown only when a mismatch was found; the application ends after OK.
            Do_End_Application()
        End If

    End Sub

    ''' <summary>
    ''' Reads the current channel's calibration: unit, resolution, maximum load, zero limit, gain
    ''' and zero delay. Each answer is range-checked and replaced by a default when bad, and
    ''' Card_Not_Calibrated_flag2 is set for most bad answers. The derived resolution values feed
    ''' the spike and delta thresholds.
    ''' </summary>
    Private Sub Read_Calib_Parameters_Monitor()
        Const csModul As String = "Read_Calib_Parameters_Monitor~A2d_Weight"
        Dim FieldResponse As String
        Dim strResolution, strMes As String

        Dim fResponseF As Double

        ' Reads the unit index. A value outside 0 to Items.Count-1, or one that fails conversion,
        ' is replaced by "0", so the combo box shows its first unit.
        Call Read_LCIC_WIM("R1002" & vbCr, LBLWork, "0", FieldResponse, "1")
        If IsNumeric2(FieldResponse) Then
            Try
                fResponse = Convert.ToDouble(FieldResponse)
                If 0.0# <= fResponse And fResponse < Cbx_Unit.Items.Count Then
                Else
                    FieldResponse = CStr(0)
                End If
            Catch ex2 As System.Exception
                Card_Not_Calibrated_flag2 = True
                FieldResponse = CStr(0)
            End Try
            Cbx_Unit.Text = CStr(Cbx_Unit.Items(CInt(FieldResponse)))
            lblUnitNameWGT.Text = Cbx_Unit.Text

        Else
            MessageBox.Show("Unknown unit :( ", "Error ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Card_Not_Calibrated_flag2 = True
        End If

        Call Init_Resolution()
        Call Read_LCIC_WIM(sR5_Resolution_CH(giCurChan), LBLWork, "00", FieldResponse, "11")
        ' Uses the text Read_LCIC_WIM left in LBLWork, not FieldResponse.
        Resolution_Format = Get_Resolution_Format(CInt(LBLWork.Text))
        Call Read_LCIC_WIM(sR4_MaximumLoad_CH(giCurChan), LBLWork, "0.0", FieldResponse, "10000")
        If IsNumeric2(FieldResponse) Then
            Try     ' Max Load
                fResponse = Convert.ToDouble(FieldResponse)
                ' Accepted loads range from 1 to 150000. Anything else, or a conversion error,
                ' puts cMaxLoadApplied in LBLWork and sets MaxLoadApplied_is_too_big_Flag.
                If 1.0# <= fResponse And fResponse <= 150000 Then     ' 1 <= Calibration Max. Weight ( Load) <= 150000
                    LBLWork.Text = CStr(fResponse)
                    MaxLoadApplied_is_too_big_Flag = False
                    fMaximumLoad(giCurChan) = Convert.ToSingle(FieldResponse)
                Else    ' out of range // Warning 
                    LBLWork.Text = CStr(cMaxLoadApplied)
                    LbLErrorMessage.Text = "Calibration Warning: Illegal Max. Load Applied. Apply calibration utility. "
                    MaxLoadApplied_is_too_big_Flag = True
                End If
            Catch ex2 As System.Exception
                LBLWork.Text = CStr(cMaxLoadApplied)
                LbLErrorMessage.Text = "Calibration Warning: Illegal Max. Load Applied. Apply calibration utility. "
                MaxLoadApplied_is_too_big_Flag = True
                Card_Not_Calibrated_flag2 = True
            End Try
            ' Taken from LBLWork, so it holds either the accepted load or cMaxLoadApplied.
            fCurMaximumLoad = CSng(LBLWork.Text)
        Else
            ' Max Load is Unknown
            LbLErrorMessage.Text = "Calibration Error: "
            ' A non-numeric answer does not update fCurMaximumLoad; it keeps its previous value.
            MaxLoadApplied_is_too_big_Flag = True
            LBLWork.Text = CStr(cMaxLoadApplied)
            Card_Not_Calibrated_flag2 = True
        End If


        ' Asked with cD_MaxZeroShift as the last argument. Answers from 0 to 9999 are kept and
        ' anything else becomes 500, which ends up in fZiro_TimeLimit.
        Call Read_LCIC_WIM("R303" & vbCr, LBLWork, "00", FieldResponse, cD_MaxZeroShift)
        If IsNumeric2(FieldResponse) Then
            Try
                fResponse = Convert.ToDouble(FieldResponse)
                If 0.0# <= fResponse And fResponse <= 9999 Then
                Else    ' out of range // Warning
                    fResponse = 500
                End If

            Catch ex2 As System.Exception
                fResponse = 500
                Card_Not_Calibrated_flag2 = True
            End Try
        Else
            fResponse = 500
            Card_Not_Calibrated_flag2 = True
        End If
        fZiro_TimeLimit = CSng(fResponse)
        ' Resolution Default Index  0 <= input <= 17
        Call Read_LCIC_WIM(sR5_Resolution_CH(giCurChan), LBLWork, "00", FieldResponse, "11")
        ' The resolution is read again here and validated to 0 to 17. Bad answers fall back to
        ' index 11 and set the calibration flag.
        If IsNumeric2(FieldResponse) Then
            Try
                fResponse = Convert.ToDouble(FieldResponse)
                If 0.0# <= fResponse And fResponse <= 17 Then
                Else    ' out of range // Warning
                    fResponse = 11        ' Default  Resolution Index
                End If
            Catch ex2 As System.Exception
                fResponse = 11        ' Default  Resolution Index
                Card_Not_Calibrated_flag2 = True
            End Try
        Else
            fResponse = 11        ' Default  Resolution Index
            Card_Not_Calibrated_flag2 = True
        End If

        ' Every resolution value is derived from this one string. If ResolutionCalib gave "0.5",
        ' then fCurResolution is 0.5 and DeltaSpike is 20 × 0.5 = 10. f10CurResolution and
        ' fDeltaFactorResolution both equal cDeltaFactor × 0.5.
        strResolution = ResolutionCalib(CInt(fResponse))

        fCurResolution = CSng(strResolution)
        f10CurResolution = cDeltaFactor * fCurResolution
        fDeltaFactorResolution = cDeltaFactor * fCurResolution
        Resolution_Factor = Get_Resolution_Factor(strResolution)
        NewResolution_Index = Get_Resolution_Index(fCurResolution)
        DeltaSpike = 20.0# * CDbl(strResolution)
        toolTip1.SetToolTip(DLED_Weight, "Resolution " & strResolution)
        toolTip1.SetToolTip(GrCurrentReading, "Resolution " & strResolution)
        ' Checking the Gain 
        Call Read_LCIC_WIM(sR7_Gain_CH(giCurChan), LBLWork, "0.00000000", FieldResponse, "0.01234")
        If IsNumeric2(FieldResponse) Then
            Try
                fResponseF = Convert.ToDouble(FieldResponse)
                ' The gain is only checked, never stored. It must be above 0 and at most 1,
                ' otherwise the card counts as uncalibrated.
                If 0.0# < fResponseF And fResponseF <= 1.0# Then
                Else    ' out of range // Warning callibrate again
                    Card_Not_Calibrated_flag2 = True
                End If

            Catch ex2 As System.Exception
                Card_Not_Calibrated_flag2 = True
            End Try
        Else
            Card_Not_Calibrated_flag2 = True
        End If
        ' Get parameters for Zeroing
        Call Read_LCIC_WIM("R" & CStr(ZeroTimeLimit_N) & vbCr, txtZeroMax, "0", FieldResponse, CStr(500))
        ' A numeric answer is rounded by CInt, so "12.5" gives 12 (round half to even). A
        ' non-numeric answer gives 500.
        If IsNumeric2(FieldResponse) Then
            iZeroAverDelay = CInt(FieldResponse)
        Else
            iZeroAverDelay = 500
        End If

        Call Read_Filters_Parameters()

        ' This method sets Card_Not_Calibrated_flag2 but never clears it, so a flag raised by an
        ' earlier call such as Read_Unit_and_Resolution_for_2Channels also ends the program here.
        If Card_Not_Calibrated_flag2 Then
            strMes = "Attention:" & vbCrLf & _
                    "No calibration was found! " & vbCrLf & _
                    "Please apply the LCIC-4CH-CALIBRATION utility. " & vbCrLf & _
                    "Program is terminating."
            MessageBox.Show(strMes, "No calibration found", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call End_Application()
        End If

    End Sub

    ''' <summary>
    ''' Formats a weight for a resolution index by chaining helpers. GetFinalResolution gives the
    ''' step, and GetDecimals gives the decimal count. GetNewFormat turns both into format parts,
    ''' and GetFinalStrain builds the returned string from the weight and those parts.
    ''' </summary>
    Private Function Get_WeightInReosolutionFormat(ByVal Strain As Single, ByVal ResolutionIndex As Byte) As String
        Const csModul As String = "Get_WeightInReosolutionFormat~A2d_Weight"

        Dim FinalStrain As String
        Dim NewFormat_CalibStrain As String
        Dim NewFormat_LinePitch As String
        Dim NewFormat_StartOffset As String
        Dim FinalResolution As String
        Dim NewFormat_Decimals As Byte
        Dim indexDecimals As String

        Call GetFinalResolution(ResolutionIndex, FinalResolution)

        ' The decimal count is held as a string and converted back to Byte for GetNewFormat.
        indexDecimals = CStr(GetDecimals(ResolutionIndex))

        Call GetNewFormat(CByte(indexDecimals), FinalResolution, NewFormat_Decimals, NewFormat_CalibStrain, NewFormat_StartOffset, NewFormat_LinePitch)
        ' return FinalStrain calibration strain  
        Call GetFinalStrain(Strain, indexDecimals, NewFormat_Decimals, NewFormat_CalibStrain, NewFormat_LinePitch, NewFormat_StartOffset, FinalStrain)
        Get_WeightInReosolutionFormat = FinalStrain


    End Function

    ''' <summary>
    ''' Maps a resolution index to a decimal count in groups of three. Indexes 0–2 give 4, 3–5 give
    ''' 3, 6–8 give 2, 9–11 give 1 and 12–14 give 0. So index 11 yields 1.
    ''' </summary>
    Private Function GetDecimals(ByVal indexResol As Byte) As Byte

        Const csModul As String = "GetDecimals~ClassModule1"

        Select Case indexResol
            Case 0, 1, 2 : GetDecimals = 4
            ' Indexes 134 to 139 share the 3-decimal result of indexes 3 to 5.
            Case 3, 4, 5, 134 To 139 : GetDecimals = 3
            Case 6, 7, 8 : GetDecimals = 2
            Case 9, 10, 11 : GetDecimals = 1
            Case 12, 13, 14 : GetDecimals = 0
            ' From index 15 on, the listed values (11 to 14, then ciTruckStatusReady for 27) are
            ' returned as they stand.
            Case 15, 16, 17 : GetDecimals = 11
            Case 18, 19, 20 : GetDecimals = 12
            Case 21, 22, 23 : GetDecimals = 13
            Case 24, 25, 26 : GetDecimals = 14
            Case 27 : GetDecimals = ciTruckStatusReady
            ' Any other index shows a message and returns 4, the same as index 0.
            Case Else
                MsgBox("Bad decimal Resolution Index" & indexResol)
                GetDecimals = 4
                indexResol = 0
        End Select

        
    End Function
End Class
