Imports System.IO
Imports System.Linq
Imports Xunit
Imports VELNERIO
Imports V = VELNERIO.GlobalConsts
Imports L = LORRALOR.GlobalConsts

''' <summary>
''' Jobs: the calibration wizard started as My.Application starts it (OnCreateMainForm,
''' then the main window's first Activated), on the port remembered in "..\LastPortConfig.txt",
''' with the controller stand-in behind COM3 in a run folder of its own. The user's clicks on the
''' splash, the channel dialog, the warning's OK and the message boxes come from a timer. The rules
''' the wizard rests on (Rule_...) run on a wizard window that has not started.
''' </summary>
<Collection("PortDialog")>
Public Class VelnerioJobTests
    Inherits WizardRun

    <Fact>
    Public Sub Job1_start_welcome_port_channels_warning_and_step_1()
        Start_Program("--type", "3", "--version", "3.450")
        ' A V3.4 board has channels 1 and 2 only.
        Assert.Equal({"True 15-Mar-2024 Time: 10:30", "True 15-Mar-2024 Time: 10:30", "False --- ---", "False --- ---"}, mChannels.Take(4).ToArray())
        Assert.Contains("Controller-Version LCIC-4CH-V3.450", m.Text)
        Assert.Equal({"Ch1", "March 15, 2024", "10:30", "1", "2 mV/V", "2000 kg", "1000 kg", "1 kg"},
                     {m.LbLCalibrationNameD.Text, m.LbLDate.Text, m.LbLTime.Text, m.LbLCounterD.Text, m.LbLLoadCellmV_V_S1_D.Text,
                      m.LbLLoadCellsCapacity_S1_D.Text, m.LbLMaximumLoad_S1_D.Text, m.LbLResolution_S1_D_unit.Text})
        ' The zero is shown with seven digits; the gain label shows the reciprocal of the gain as
        ' a whole number: 1 / 0.01 = 100.
        Assert.Equal({"0100000", "100"}, {m.LbLZeroA2D_LC.Text, m.LbLGainStep1Val.Text})
        Assert.Equal("Click 'Next' to start a new calibration", m.LbLNext.Text)
        ' With zero 100000 and gain 0.01, 105000 counts read as (105000 - 100000) x 0.01 = 50.
        mLink.SetLoad(105000)
        Assert.True(Until(Function() Weight() = "50"))
        ' The main loop asks the board's channel ("0") every third pass and shows it.
        Until(Function() False, 1000)
        Assert.Equal("Current reading (Channel#1)", m.GrCurrentReading.Text)
        ' The port dialog has been disposed and the splash is hidden once the wizard is up.
        Assert.True(L.F_SEL_PRT.IsDisposed)
        Assert.Null(L.F_SEL_RS485Address)   ' a USB port: no address scan
        Assert.False(V.zast2.Visible)
    End Sub

    ''' <summary>The port picked in the port dialog, the dialog is gone once the wizard is at step 1.</summary>
    <Fact>
    Public Sub Job1_the_port_dialog_is_gone_at_step_1()
        mAskPort = True
        Start_Program()
        Assert.False(L.F_SEL_PRT.Visible)
    End Sub

    ''' <summary>Goes to step 3: Next at step 1 and at step 2.</summary>
    Private Sub To_Step_3()
        m.btnNext.PerformClick()
        m.btnNext.PerformClick()
        Assert.Equal(3, m.CurStep)
    End Sub

    <Fact>
    Public Sub Job2_step_2_edits_each_parameter_as_the_code_checks_it()
        Start_Program()
        m.btnNext.PerformClick()
        Assert.Equal({"2", "Step 2 of 5: Parameters"}, {CStr(m.CurStep), m.GrSteps.Text})
        ' The characters ':' and '?' are dropped as the name is typed.
        m.txtCalib_Name.Text = "Tank:3?"
        Assert.Equal("Tank3", m.txtCalib_Name.Text)
        ' 2500 is more than the load cell capacity of 2000 from step 1, so the capacity box turns
        ' yellow and Next stays at step 2.
        m.txtMaximumLoad.Text = "2500"
        Assert.Equal(Messages.csMaxAppliedCapacity, m.LbLNext.Text)
        Assert.Equal(Color.Yellow, m.txtLoadCellsCapacity.BackColor)
        m.btnNext.PerformClick()
        Assert.Equal(2, m.CurStep)
        m.txtMaximumLoad.Text = "2"
        Assert.Matches("^Maximum Applied Capacity[ .]* must be at least 3\.$", m.LbLNext.Text)
        ' A capacity that is not a number gives the shared invalid-data message, and Next is
        ' refused again.
        m.txtLoadCellsCapacity.Text = "x"
        Assert.Equal(LORRALOR.CommonMessages.csInvalid_Data, m.LbLNext.Text)
        m.btnNext.PerformClick()
        Assert.Equal(2, m.CurStep)
        ' The capacity is set first, so that 2500 is valid when the maximum is typed.
        m.txtLoadCellsCapacity.Text = "3000"
        m.txtMaximumLoad.Text = "2500"
        Assert.Equal("Check the parameters and click 'Next'", m.LbLNext.Text)
        ' The resolutions offered follow the maximum load: load / 50000 to load / 1000 in 1-2-5 steps.
        Assert.Equal({"0.05", "0.1", "0.2", "0.5", "1", "2", "5"}, m.CbxResolution.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
        ' Typing "l" completes to "lb", and the maximum's unit label follows it.
        m.Cbx_Unit.Text = "l"
        Assert.Equal({"lb", "lb"}, {m.Cbx_Unit.Text, m.LbLMaxUnit.Text})
        ' GotFocus is raised as a real click would raise it; the value 7, which the box does not
        ' take, is then replaced by the 2 the box held when focus came.
        GetType(Control).GetMethod("OnGotFocus", F).Invoke(m.CbxLoadCellmV_V, {EventArgs.Empty})
        m.CbxLoadCellmV_V.Text = "7"
        Assert.Equal("2", m.CbxLoadCellmV_V.Text)
        m.CbxLoadCellmV_V.Text = "3"
        ' A coarser resolution scales the gain: 0.01 at step 1 becomes 0.005 at step 2.
        m.CbxResolution.Text = "2"
        Assert.Equal(0.005, CDbl(m.Gain_Final), 6)
        m.btnNext.PerformClick()
        Assert.Equal(3, m.CurStep)
        ' The step 2 values are kept in the *_new fields that the later steps use.
        Assert.Equal({"Tank3", "3", "lb", "3000", "2500", "2"}, {CStr(Field("sCur_Calib_Name_New")), CStr(m.fcbxCurLoadCellmV_V_new),
                     m.sCur_Unit_new, CStr(Field("fCurLoadCellsCapacity_new")), CStr(m.fCurMaximumLoad_new), CStr(m.fCurResolution_new)})
    End Sub

    <Fact>
    Public Sub Job3_step_3_takes_a_new_zero_from_the_load_or_keeps_the_old_one()
        Start_Program()
        To_Step_3()
        ' Next stays disabled until a new zero has been taken; Skip keeps the old zero, 100000.
        Assert.False(m.btnNext.Enabled)
        m.btnSkip.PerformClick()
        Assert.Equal({4, 100000}, {CInt(m.CurStep), m.Zero_A2D_Final})
        m.btnBack.PerformClick()
        Assert.Equal(3, m.CurStep)
        ' Once the display shows the new counts, Zero averages them and enables Next.
        mLink.SetLoad(100480)
        Assert.True(Until(Function() m.DLED_A2D.Text.Trim() = "100480"))
        m.btnZero.PerformClick()
        Assert.True(Until(Function() m.btnNext.Enabled))
        Assert.Equal("0100480", m.LbLZeroZeroA2D.Text)
        m.btnNext.PerformClick()
        Assert.Equal({4, 100480}, {CInt(m.CurStep), m.Zero_A2D_Final})
    End Sub

    <Fact>
    Public Sub Job4_step_4_captures_a_known_weight_and_the_gain_follows_or_keeps_the_old_one()
        Start_Program()
        To_Step_3()
        m.btnSkip.PerformClick()
        ' Ready waits for a known weight.
        Assert.False(m.btnReady.Enabled)
        m.txtSpecifyWeight.Text = "900"
        Assert.True(m.btnReady.Enabled)
        mLink.SetLoad(220000)
        Assert.True(Until(Function() m.DLED_A2D.Text.Trim() = "220000"))
        m.btnReady.PerformClick()
        Assert.True(Until(Function() m.btnNext.Enabled))
        ' 900 kg over 120000 counts at resolution 1: gain 900 / 120000 = 0.0075.
        Assert.Equal(0.0075, CDbl(m.Gain_Final))
        m.btnNext.PerformClick()
        ' At step 5, 1 / 0.0075 = 133.3 shows as 133, and the zero is the old one, because step 3
        ' was skipped.
        Assert.Equal({"5", "133", "0100000"}, {CStr(m.CurStep), m.LbLGain_NC.Text, m.LbLZeroA2D.Text})
        ' The live weight uses the new gain: (220000 - 100000) x 0.0075 = 900.
        Assert.True(Until(Function() m.LbLWeight.Text = "900"))
        Assert.Empty(mBoxes)
        ' Going back and skipping step 4 restores the old gain 0.01; the resolution is unchanged
        ' at 1, so it is not scaled.
        m.btnBack.PerformClick()
        m.btnSkip.PerformClick()
        Assert.True(Until(Function() m.CurStep = 5))
        Assert.Equal(0.01, CDbl(m.Gain_Final), 8)
        Assert.Equal("100", m.LbLGain_NC.Text)
    End Sub

    <Fact>
    Public Sub Job5_step_5_saves_zero_gain_and_parameters_to_the_board_and_the_library()
        Start_Program()
        m.btnNext.PerformClick()
        m.txtCalib_Name.Text = "Tank3"
        m.btnNext.PerformClick()
        ' Zero 100500 and a load of 200500 leave 100000 counts for 800 kg, so the gain is 800 /
        ' 100000 = 0.008.
        mLink.SetLoad(100500)
        Assert.True(Until(Function() m.DLED_A2D.Text.Trim() = "100500"))
        m.btnZero.PerformClick()
        Assert.True(Until(Function() m.btnNext.Enabled))
        m.btnNext.PerformClick()
        m.txtSpecifyWeight.Text = "800"
        mLink.SetLoad(200500)
        Assert.True(Until(Function() m.DLED_A2D.Text.Trim() = "200500"))
        m.btnReady.PerformClick()
        Assert.True(Until(Function() m.btnNext.Enabled))
        m.btnNext.PerformClick()
        Assert.Equal(5, m.CurStep)
        ' The answers are used in turn: Yes to the calibration question, No to the question of
        ' whether to exit.
        mAnswers.Enqueue("Yes") : mAnswers.Enqueue("No")
        m.btnNext.PerformClick()
        Assert.True(Until(Function() m.LbLNext.Text = Messages.csAfterCalibration, 30000))
        ' The loop is stopped, so no further pass runs while the results are checked.
        m.TimerMainLoop.Enabled = False
        Assert.Equal({Messages.cAreUsureUwant2Calibrate, Messages.sSuccessInCalibration & vbCrLf & Messages.sDoYouWantToExit}, mBoxes.ToArray())
        ' The name is stored 3 characters a word: "Tan" = &amp;H54616E, "k3" = &amp;H6B33.
        Assert.Equal({"100500", "0.008", "2", "5529966", "27443"}, Board(1006, 1007, 1009, 1024, 1025))
        Assert.DoesNotContain("ex=", File.ReadAllText("LogFile.txt"))
        ' The date register holds month x 10000 + day x 100 + the last two digits of the year, the
        ' first value of its reply.
        Assert.Equal(Now.Month * 10000 + Now.Day * 100 + Now.Year Mod 100, CInt(Board(1008)(0)))
        Dim sLibrary As String = L.Full_Library_Dir_name & "\Tank3.Lbr"
        ' The resolution 1 is stored as its index, 12 (11 = 0.5, 13 = 2), and the gain with ten
        ' decimals.
        Assert.Equal({"Calib_Name, Tank3", "Calib_LoadCellmV_V, 2", "Full Load Cell(s) Capacity, 2000", "Maximum Applied Capacity, 1000",
                      "Resolution, 12", "ZeroA2D, 100500", "Gain, 0.0080000000", "Unit, 1"}, File.ReadAllLines(sLibrary).Take(8).ToArray())
    End Sub

    <Fact>
    Public Sub Job6_back_and_next_between_steps_and_exit_with_confirmation()
        Start_Program()
        m.btnNext.PerformClick()
        m.btnBack.PerformClick()
        Assert.Equal({"1", "Step 1 of 5: Current board calibration"}, {CStr(m.CurStep), m.GrSteps.Text})
        To_Step_3()
        m.btnBack.PerformClick()
        Assert.Equal({"2", "Step 2 of 5: Parameters"}, {CStr(m.CurStep), m.GrSteps.Text})
        ' A changed parameter makes the exit question include the text about changes.
        m.txtMaximumLoad.Text = "900"
        ' After No the window stays open and the main loop keeps running.
        mAnswers.Enqueue("No")
        m.btnCancel.PerformClick()
        Assert.Equal(Messages.cAreUsureUwant2ExitFromAPP_Yes_changes & vbCr & vbCr & Messages.cAreUsureUwant2ExitFromAPP_no_changes, mBoxes(0))
        Assert.True(m.Visible)
        ' Until with a condition that is never true returns False after its second, so the Or then
        ' tests whether the loop is still enabled.
        Assert.True(Until(Function() False, 1000) Or m.TimerMainLoop.Enabled)
        ' Yes: the main loop's next pass shuts down (End_Application), the one after ends the program.
        mAnswers.Enqueue("Yes")
        m.btnCancel.PerformClick()
        ' The flag reaching 22 marks the pass that shut down, and the loop is stopped before the
        ' pass that would end the process.
        Assert.True(Until(Function() CInt(Field("iFlag_End_Appl_With_Output7_OFF")) = 22))
        m.TimerMainLoop.Enabled = False
        Assert.Equal(2, mBoxes.Count)
        Assert.Contains("End_Application", File.ReadAllText(Path.Combine(mRun, "ErrorLogFile.txt")))
    End Sub

    <Fact>
    Public Sub Job7_Ctrl_E_offers_the_channels_again_and_Ctrl_3_switches_to_channel_3()
        Start_Program()
        ' With zero 100000 and gain 0.01, the loads read 0, 70 and 30 on channels 1, 2 and 3.
        mLink.SetLoad(100000, 107000, 103000)
        ' OK answers the message box; the channel dialog then picks channel 2.
        mAnswers.Enqueue("OK")
        mUserChannel = 2
        Key(Keys.Control Or Keys.E)
        Assert.True(Until(Function() V.giCurChan = 2 AndAlso m.CurStep = 1 AndAlso m.TimerMainLoop.Enabled, 60000))
        Assert.Equal("Current channel is 1. Click 'Ok' to select another channel.", mBoxes(0))
        ' Eight entries are two listings of four channels, one at the start and one for Ctrl+E.
        Assert.Equal(8, mChannels.Count)
        Assert.Equal("Ch2", m.LbLCalibrationNameD.Text)
        Assert.True(Until(Function() Weight() = "70" AndAlso m.GrCurrentReading.Text = "Current reading (Channel#2)"))
        ' Ctrl+3 switches without the channel dialog, so the count stays at 8.
        Key(Keys.Control Or Keys.D3)
        Assert.True(Until(Function() V.giCurChan = 3 AndAlso m.CurStep = 1 AndAlso m.TimerMainLoop.Enabled, 60000))
        Assert.True(Until(Function() Weight() = "30"))
        Assert.Equal(8, mChannels.Count)
    End Sub

    <Fact>
    Public Sub Rule_resolution_format_and_the_resolutions_a_maximum_load_offers()
        Bare()
        ' The number of decimals follows the resolution: 0.0005 gives four, 0.01 two, 0.5 one, and
        ' 1 or more none.
        Assert.Equal({"0.0000", "0.000", "0.00", "0.0", "0", "0"}, {m.Get_Resolution_Format(0.0005F), m.Get_Resolution_Format(0.002F),
                     m.Get_Resolution_Format(0.01F), m.Get_Resolution_Format(0.5F), m.Get_Resolution_Format(1), m.Get_Resolution_Format(20)})
        ' A weight is shown rounded to the step of its resolution index (4 = 0.002, 10 = 0.2, 11 = 0.5, 13 = 2).
        Assert.Equal({"12.346", "12.4", "12.5", "12"}, New Byte() {4, 10, 11, 13}.Select(Function(i) CStr(Invoke("Get_WeightInReosolutionFormat", 12.3456F, i))).ToArray())
        ' A maximum of 1000 offers 1000 / 50000 = 0.02 up to 1000 / 1000 = 1; the 0.5 already
        ' picked is among them, so it is kept.
        m.txtMaximumLoad.Text = "1000"
        m.CbxResolution.Text = "0.5"
        Invoke("Do_AutoResolution")
        Assert.Equal({"0.02", "0.05", "0.1", "0.2", "0.5", "1"}, m.CbxResolution.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
        Assert.Equal("0.5", m.CbxResolution.Text)
    End Sub

    <Fact>
    Public Sub Rule_the_new_zero_is_the_average_of_a_second_of_readings_inside_7000000()
        Bare()
        m.CurStep = 3
        ' The fields are set as Zero would set them: a running sum, a count and a start tick.
        SetField("Zero_A2D_Flag", True) : SetField("Zero_A2D_Aver", 0L) : SetField("Zero_A2D_index", 0) : SetField("Zero_A2D_Start", V.GetTickCount())
        ' The first two readings come within the second, so the wait message stays.
        Invoke("Do_New_zero", 100000)
        Invoke("Do_New_zero", 100004)
        Assert.Equal(Messages.sWait_1_sec, m.LbLZeroZeroA2D.Text)
        ' The start is moved back by 1001 ms, so the next reading closes the second: (100000 +
        ' 100004 + 100005) / 3 = 100003.
        SetField("Zero_A2D_Start", V.GetTickCount() - 1001)
        Invoke("Do_New_zero", 100005)
        Assert.Equal({"0100003", "True", "100003"}, {m.LbLZeroZeroA2D.Text, CStr(m.btnNext.Enabled), CStr(Field("iZeroA2D_new"))})
        ' A reading beyond plus or minus 7000000 sets the overflow flag, and the message tells
        ' which way to move; no message box comes up.
        Invoke("Do_New_zero", 7000001)
        Assert.Equal({Messages.cTo_Activate_Zero_decrease, "True"}, {m.LbLClickZero.Text, CStr(Field("Overflow_Zero_Flag"))})
        Invoke("Do_New_zero", -7000001)
        Assert.Equal(Messages.cTo_Activate_Zero_increase, m.LbLClickZero.Text)
        Assert.Empty(mBoxes)
    End Sub

    <Fact>
    Public Sub Rule_the_gain_is_the_known_weight_over_its_counts_and_resolution()
        Bare()
        m.txtMaximumLoad.Text = "1000" : m.txtLoadCellsCapacity.Text = "2000" : m.CbxResolution.Text = "0.5"
        ' The new resolution is 0.5 and the old one 1, so a kept gain must be scaled by 1 / 0.5.
        m.fCurResolution_new = 0.5F : SetField("fCurResolution_old", 1.0F) : SetField("dGain_old", 0.01)
        m.Zero_A2D_Final = 100000 : m.txtSpecifyWeight.Text = "500"
        SetField("A2D_WGT_AVER", 200000)
        ' 500 kg over 100000 counts at resolution 0.5: 500 / (0.5 x 100000) = 0.01.
        Assert.True(Invoke("Test_A2D_Max_Load_Next", 100000))
        Assert.Equal({0.01, 500}, {CDbl(m.Gain_Final), CDbl(m.LbLWeight.Text)})
        ' Skip keeps the old gain for the new resolution: 0.01 x 1 / 0.5.
        SetField("Weight_SkipTrue_NextFalse_Flag", True)
        Assert.True(Invoke("Test_A2D_Max_Load_Next", 100000))
        Assert.Equal(0.02, CDbl(m.Gain_Final), 8)
        SetField("Weight_SkipTrue_NextFalse_Flag", False)
        ' Still inside the zero band (zero +- 83886 counts): refused.
        SetField("A2D_WGT_AVER", 150000)
        Assert.False(Invoke("Test_A2D_Max_Load_Next", 100000))
        ' At or below zero: refused.
        SetField("A2D_WGT_AVER", 90000)
        Assert.False(Invoke("Test_A2D_Max_Load_Next", 100000))
        Assert.False(m.btnNext.Enabled)
        ' The maximum load would need more counts than the A/D gives (7549747): refused.
        m.txtMaximumLoad.Text = "100000" : m.txtSpecifyWeight.Text = "5" : SetField("A2D_WGT_AVER", 200000)
        Assert.False(Invoke("Test_A2D_Max_Load_Next", 100000))
        ' The first three refusals each brought up a box, and the message of the first one gives
        ' the band around zero 100000 as 100000 - 83886 = 16114 to 100000 + 83886 = 183886.
        Assert.Equal(3, mBoxes.Count)
        Assert.StartsWith(Messages.cError_Still_Zero & Messages.csZero_A2D_range & " [16114, 183886]", mBoxes(0))
        Assert.Equal(Messages.cError_Still_Zero, mBoxes(1))
        ' The largest weight the counts can reach: (7549747 - 100000) x 0.0001 x 0.5 = 372.49 kg.
        Assert.Matches("^" & Messages.cA2D_out_of_range.Replace("/", ".") & "372\.48\d* kg$", mBoxes(2))
    End Sub

    <Theory>
    <InlineData("1000", 15, -10, "", 1)>
    <InlineData("20", 15, -10, "OK", 3)>
    <InlineData("20", 10, -13, "Cancel", 2)>
    Public Sub Rule_auto_zero_limits_may_span_60_percent_of_the_maximum_load(ByVal sMax As String, ByVal fUp As Single, ByVal fLo As Single, ByVal sAnswer As String, ByVal iStatus As Integer)
        Bare()
        ' 60% of 1000 is 600, which the limits 15 and -10 stay within, so no box comes up; 60% of
        ' 20 is 12, which each of the other pairs goes past, so a box asks, and OK or Cancel
        ' decides the status.
        m.txtMaximumLoad.Text = sMax
        SetField("fWIM_AUTOZERO_WGT_UP", fUp) : SetField("fWIM_AUTOZERO_WGT_LO", fLo)
        If sAnswer <> "" Then mAnswers.Enqueue(sAnswer)
        ' The expected status is the integer from the data cast to the MAP_Zero enum.
        Assert.Equal(CType(iStatus, frm_LCIC_4CH_CALIB.MAP_Zero), m.GetZeroMiniMaxStatus2())
        Assert.Equal(If(sAnswer = "", 0, 1), mBoxes.Count)
    End Sub

    <Theory>
    <InlineData("2000", "1000", True, "")>
    <InlineData("2000", "2000", True, "")>
    <InlineData("1000", "2000", False, "The maximum applied capacity must not exceed the full load cell(s) capacity.")>
    <InlineData("200000", "1000", False, "The value must not exceed 160000 kg")>
    <InlineData("abc", "1000", False, "abc is not a number." & vbCr)>
    <InlineData("2000", "x", False, "x is not a number." & vbCr)>
    <InlineData("2000", "2", False, "Maximum Applied Capacity must be at least 3.")>
    Public Sub Rule_the_parameter_checks_of_step_2(ByVal sCapacity As String, ByVal sMax As String, ByVal bValid As Boolean, ByVal sError As String)
        Bare()
        ' The unit and the label text are set because the messages are built from them, as in
        ' "160000 kg" and "Maximum Applied Capacity must be at least 3.".
        m.Cbx_Unit.Text = "kg" : m.LbLMaximumLoad.Text = "Maximum Applied Capacity"
        m.txtLoadCellsCapacity.Text = sCapacity : m.txtMaximumLoad.Text = sMax
        m.LbLNext.Text = ""
        ' A maximum equal to the capacity passes. The capacity may be at most 160000 kg and the
        ' maximum at least 3; a text that is not a number is named in the message, which ends with
        ' a CR.
        Assert.Equal(bValid, Invoke("Validation_test"))
        Assert.Equal(sError, m.LbLNext.Text)
        ' A box turns yellow exactly when the check fails.
        Assert.Equal(Not bValid, m.txtMaximumLoad.BackColor = Color.Yellow Or m.txtLoadCellsCapacity.BackColor = Color.Yellow)
    End Sub

End Class
