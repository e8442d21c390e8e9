Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit
Imports TORLATO
Imports L = LORRALOR.GlobalConsts

''' <summary>
''' Jobs: the settings editor started as My.Application starts it (OnCreateMainForm, then
''' the main window's first Activated), on the port remembered in "..\LastPortConfig.txt", with the
''' controller stand-in behind COM3 in a run folder of its own. The user's clicks on the splash and
''' the channel dialog come from a timer; the main loop runs from its own timer. Where the
''' program asks first, the test does what the answer Yes does; only the exit test's second run,
''' which ends the process, meets the question and answers it.
''' </summary>
<Collection("PortDialog")>
Public Class TorlatoJobTests
    Implements IDisposable

    Private ReadOnly mOldDir As String = Environment.CurrentDirectory
    Private ReadOnly mRun As String = Path.Combine(Path.GetTempPath(), "torlato" & Guid.NewGuid().ToString("N"), "bin")
    ''' <summary>
    ''' 150 s rather than 60 s, because a start may wait 60 s for the main loop and the defaults
    ''' test waits up to 90 s.
    ''' </summary>
    Private ReadOnly mWatchdog As New Threading.Timer(Sub(o) Environment.Exit(3), Nothing, 150000, Threading.Timeout.Infinite)
    ''' <summary>
    ''' Shared by every Start_Program call in a test. A test may set it before the start, as the bus
    ''' test does, and Dispose releases it.
    ''' </summary>
    Private mLink As ControllerLink
    ''' <summary>
    ''' The timer acting for the user at the splash and the channel dialog. Each start replaces it,
    ''' and Close_Program disposes it.
    ''' </summary>
    Private mUser As Timer

    Public Sub New()
        Directory.CreateDirectory(mRun)
        Environment.CurrentDirectory = mRun
        ' L is an alias for LORRALOR.GlobalConsts, the module the settings editor shares with the
        ' port dialog.
        L.Appldir = mRun
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mWatchdog.Dispose()
        ' The program's port is closed and its windows disposed before the link behind that port
        ' goes away.
        Close_Program()
        If mLink IsNot Nothing Then mLink.Dispose()
        Environment.CurrentDirectory = mOldDir
        Directory.Delete(Path.GetDirectoryName(mRun), True)
    End Sub

    ''' <summary>
    ''' The program's start against a card of the type given: the objects of OnCreateMainForm, then
    ''' Show, whose Activated runs the start; the user clicks the splash and channel chan.
    ''' </summary>
    Friend Function Start_Program(ByVal iType As Integer, Optional ByVal chan As Integer = 1) As FrmTORLATOS
        ' Only created when the test has not already supplied a link, so a bus link set beforehand
        ' is kept.
        If mLink Is Nothing Then
            mLink = New ControllerLink(3, "--type", CStr(iType))
            ' Load values for the two channels. With these, channel 1 first shows 50; Job7 changes
            ' the second value and sees channel 2 change.
            mLink.SetLoad(105000, 103000)
        End If
        ' A remembered port, so the start opens it without showing the port dialog.
        PortDialogTests.SaveConfig(mLink.PortName, 115200)
        File.WriteAllText("..\UseSerialPortOnly.txt", "UseSerialPortOnly")
        ' Module fields shared across tests are put back to the values each start expects. This
        ' repeats the reset the port tests do in their constructor.
        L.MasterForm_Flag = False : L.iBaudRateCur = 115200 : L.sShortPortName_defined_Flag = False : L.iFirstRS485Address = 999 : L.Caption_defined_Flag = False
        L.F_SEL_RS485Address = Nothing : L.Flag_UserStoppedAddressScanning = False
        ' MyApplication's constructor is not public, hence CreateInstance with nonPublic True.
        ' OnCreateMainForm is then called by reflection to make the forms, without starting the
        ' application's own message loop.
        Dim app As Object = Activator.CreateInstance(GetType(FrmTORLATOS).Assembly.GetType("TORLATO.My.MyApplication"), True)
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        ' Started before Show. The start runs from the first Activated and waits for the splash
        ' and the channel pick, which only this timer supplies.
        User_Picks_Channel(chan)
        Master_M_Form.Show()
        ' A main-loop count above zero means the start has finished and the loop has run at least
        ' once. The test fails if that takes more than 60 s.
        Assert.True(Until(Function() CInt(Field("iMainLoopCounter")) > 0, 60000))
        Return Master_M_Form
    End Function

    ''' <summary>Clicks the splash once it waits, and the channel's button once the dialog is up.</summary>
    Private Sub User_Picks_Channel(ByVal chan As Integer)
        If mUser IsNot Nothing Then mUser.Dispose()
        mUser = New Timer With {.Interval = 100}
        AddHandler mUser.Tick, Sub()
                                   ' Setting Flag_GoTo_Cont is how the test gives the user's click
                                   ' on the splash. The timer keeps running after the start, so a
                                   ' later splash is clicked too.
                                   If L.zast.Visible Then L.zast.Flag_GoTo_Cont = True
                                   ' The dialog is found among the open forms, because it is not
                                   ' held in any field the test can reach.
                                   Dim dlg As FrmSelectChannel = Application.OpenForms.OfType(Of FrmSelectChannel)().FirstOrDefault(Function(f) f.Visible)
                                   ' A channel without a button gives Nothing here, and the tick
                                   ' then clicks nothing.
                                   If dlg IsNot Nothing AndAlso dlg.btnChannels(chan) IsNot Nothing Then dlg.btnChannels(chan).PerformClick()
                               End Sub
        mUser.Start()
    End Sub

    Private Sub Close_Program()
        If mUser IsNot Nothing Then mUser.Dispose()
        ' Set before the windows are disposed, so closing the main window does not end the test
        ' process.
        L.MasterForm_Flag = True
        If L.m_CommPort IsNot Nothing Then L.m_CommPort.Close()
        Dispose_Windows()
    End Sub

    ''' <summary>The program's windows, shown or not: their timers must not tick into later tests.</summary>
    Friend Shared Sub Dispose_Windows()
        ' The module-held windows come first, including ones that were never shown and so are not
        ' in OpenForms. A form listed twice is disposed twice, which a Form allows.
        Dim forms As New List(Of Form) From {Frm_StaticMode, L.zast, L.F_SEL_PRT, F_SEL_RS485Address, Master_M_Form}
        ' AddRange copies OpenForms into the list. Disposing a form removes it from OpenForms, so
        ' iterating the live collection would break.
        forms.AddRange(Application.OpenForms.Cast(Of Form)())
        For Each f As Form In forms
            If f IsNot Nothing Then f.Dispose()
        Next
        L.iBaudRateCur = 115200
        ' Disposed, not closed: the windows' own FormClosed would have let go of them.
        SetpointForm = Nothing : frm_CorrFactorTable = Nothing : SPActive_Flag = False
    End Sub

    ''' <summary>Lets the program run (its timers tick) until cond holds or ms pass.</summary>
    Friend Shared Function Until(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 10000) As Boolean
        ' L.Delay(50) pumps messages, so the program's timers and queued clicks run while the test
        ' waits. Until(Function() False, ms) is used as a plain wait of ms milliseconds.
        Dim limit As Date = Now.AddMilliseconds(ms)
        While Not cond() AndAlso Now < limit
            L.Delay(50)
        End While
        Return cond()
    End Function

    Friend Shared Function Field(ByVal sName As String) As Object
        ' Public and private instance fields alike are looked up by name on the current main
        ' window. A misspelt name makes GetField return Nothing and the call throw.
        Return GetType(FrmTORLATOS).GetField(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Master_M_Form)
    End Function

    Friend Shared Sub SetField(ByVal sName As String, ByVal value As Object)
        GetType(FrmTORLATOS).GetField(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(Master_M_Form, value)
    End Sub

    Friend Shared Function Invoke(ByVal sName As String, ParamArray args() As Object) As Object
        Return GetType(FrmTORLATOS).GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Master_M_Form, args)
    End Function

    Friend Shared Sub Click(ByVal c As Control)
        ' Raises Click through the protected OnClick. This works on any control, including check
        ' boxes, which have no PerformClick and toggle through this path.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Friend Shared Sub Key(ByVal k As Keys)
        ' Goes through the form's OnKeyDown, so a shortcut reaches the form's KeyDown handling
        ' whichever control has focus.
        Invoke("OnKeyDown", New KeyEventArgs(k))
    End Sub

    ''' <summary>Answers the program's next question (a message box) with the button named, and returns its text.</summary>
    Friend Shared Function Answer(ByVal sButton As String, ByVal ask As Action) As String
        Dim sAsked As String = ""
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The box is found by its type name among the visible open forms.
                               ' Its text comes from the private msgbox_text field.
                               Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible And f.GetType().Name = "MessageBoxForm")
                               If box Is Nothing Then Exit Sub
                               sAsked = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                               ' Single throws unless exactly one button has that caption. The
                               ' timer keeps running for the whole of ask, so every box that comes
                               ' up is answered the same way, and the last box's text is returned.
                               box.Controls.OfType(Of Button)().Single(Function(b) b.Text = sButton).PerformClick()
                           End Sub
        t.Start()
        ' ask runs on this thread, and message boxes are modal, so the timer's ticks fire inside
        ' ask until the last box has closed.
        ask()
        t.Dispose()
        Return sAsked
    End Function

    ''' <summary>One value of the controller, read as the program reads it.</summary>
    Friend Shared Function Board(ByVal iReg As Integer) As String
        Dim s As String = ""
        ' Sends "R" with the register number and a CR through the program's own read routine. The
        ' result is formatted "0.###" into LBLWork, whose text is returned.
        Master_M_Form.Read_LCIC_WIM("R" & iReg & vbCr, Master_M_Form.LBLWork, "0.###", s, "-1")
        Return Master_M_Form.LBLWork.Text
    End Function

    <Fact>
    Public Sub Job1_a_WIM_card_starts_with_its_layout_and_the_board_values()
        ' In these tests type 3 is the WIM card and type 1 the Fill card.
        Dim m As FrmTORLATOS = Start_Program(3)
        Assert.Contains("Controller-Version LCIC-4CH-V3.128", m.Text)
        Assert.True(m.GrWim_Parameters.Visible And Not m.FraFillingDefinition.Visible)
        Assert.Equal({"20", "0.500", "30.00", "10.00", "1.00", "100", "30", "-10", "15", "1000"},
                     {m.txtThreshold.Text, m.txtScaleWidth.Text, m.txtMaxSpeed.Text, m.txtExpectedSpeed.Text, m.txtSpeedCorrectionFactor.Text,
                      m.txtFilter1.Text, m.txtWim_Timeout.Text, m.txtZeroMin.Text, m.txtZeroMax.Text, m.txtMaxTimeBTW_LR.Text})
        Assert.True(m.RB_Starts_by_PC.Checked)
        Assert.Equal("Channel#1", m.LbLChannel.Text)
        Assert.False(m.btnSaveToBoard.Enabled)
        Assert.True(L.F_SEL_PRT.IsDisposed)
        Assert.Null(F_SEL_RS485Address)   ' a USB port: no address scan
    End Sub

    <Fact>
    Public Sub Job1_a_Fill_card_starts_with_the_filling_layout()
        Dim m As FrmTORLATOS = Start_Program(1)
        Assert.Contains("Controller-Version LCIC-4CH-V1.250", m.Text)
        Assert.True(m.FraFillingDefinition.Visible And Not m.GrWim_Parameters.Visible)
        ' The card's filling values, within its maximum load: none is marked, Save waits for an edit.
        Assert.Equal({"1000", "500", "800", "10", "20", "15"}, {m.txtSetpoint1.Text, m.txtSetpoint2.Text, m.txtSetpoint3.Text, m.txtBufferSize.Text, m.txtTareHiLimit.Text, m.txtTareLoLimit.Text})
        Assert.Equal(Color.White, m.txtFill_Timeout_sec.BackColor)
        Assert.False(m.btnSaveToBoard.Enabled)
        Assert.True(m._OptFillingBy_1.Checked)
    End Sub

    <Fact>
    Public Sub Job3_a_setpoint_index_typed_out_of_1_to_3_goes_back_to_setpoint_1()
        Dim m As FrmTORLATOS = Start_Program(1)
        ' An index outside 1 to 3 is put back to 1 at once, and setpoint 1's box is shown.
        m.cbxSetPointIndex.Text = "5"
        Assert.Equal("1", m.cbxSetPointIndex.Text)
        Assert.True(m.txtSetpoint1.Visible)
    End Sub

    ''' <summary>The card type in the "V" reply picks the layout (WIM and Fill: Job1).</summary>
    <Theory, InlineData(2, "GrCowParam"), InlineData(4, "btnLiW_Information"), InlineData(6, "ChkOpticSensorInUse"), InlineData(7, "txtRangeSize")>
    Public Sub The_card_type_picks_the_layout(ByVal iType As Integer, ByVal sShown As String)
        Dim m As FrmTORLATOS = Start_Program(iType)
        ' Find searches child controls too. Indexing (0) throws when no control has the name,
        ' which fails the test.
        Assert.True(m.Controls.Find(sShown, True)(0).Visible)
        Assert.False(m.GrWim_Parameters.Visible Or m.FraFillingDefinition.Visible)
        Assert.Equal(iType = 7, m.txtRangeSize.Visible)
    End Sub

    <Fact>
    Public Sub Job2_live_weight_overflow_and_output_LEDs()
        Dim m As FrmTORLATOS = Start_Program(3)
        Assert.True(Until(Function() m.DLED_WGT.Text.Trim() = "50"))
        mLink.SetLoad(112300)
        Assert.True(Until(Function() m.DLED_WGT.Text.Trim() = "123"))
        ' Far beyond the card's range: the number box hides and the "Overflow" label takes its
        ' place, and the negative value gives "Underflow".
        mLink.SetLoad(8400000)
        Assert.True(Until(Function() m.LbLWeight.Visible))
        Assert.Equal("Overflow", m.LbLWeight.Text)
        Assert.False(m.DLED_WGT.Visible)
        mLink.SetLoad(-8400000)
        Assert.True(Until(Function() m.LbLWeight.Text = "Underflow"))
        mLink.SetLoad(100000)
        Assert.True(Until(Function() m.DLED_WGT.Visible And Not m.LbLWeight.Visible))
        Dim s As String = ""
        ' Sends the high-speed command straight to the controller. Output 2's LED is red while on
        ' and green again after "B".
        TORLATO.GlobalConsts.Do_High_Speed_LCIC_WIM_Command("b", s)   ' output 2 on
        Assert.True(Until(Function() OUTSTR(2).LanroBexOutput.Checked))
        Assert.Equal(Color.Red, OUTSTR(2).LanroBexOutput.ActiveLedColor)
        Assert.False(OUTSTR(1).LanroBexOutput.Checked)
        TORLATO.GlobalConsts.Do_High_Speed_LCIC_WIM_Command("B", s)
        Assert.True(Until(Function() Not OUTSTR(2).LanroBexOutput.Checked))
        Assert.Equal(Color.Green, OUTSTR(2).LanroBexOutput.ActiveLedColor)
    End Sub

    <Fact>
    Public Sub Job7_Ctrl_2_loads_channel_2_after_the_splash_click()
        Dim m As FrmTORLATOS = Start_Program(3)
        ' Only the second value changes, so the 70 on channel 2 shows the new channel was really
        ' loaded.
        mLink.SetLoad(105000, 107000)
        Key(Keys.Control Or Keys.D2)
        ' Up to 60 s, because changing channel runs the start steps again and the picking timer
        ' has to click the splash once more.
        Assert.True(Until(Function() m.LbLChannel.Text = "Channel#2", 60000))
        Assert.True(Until(Function() m.DLED_WGT.Text.Trim() = "70"))
        Assert.Equal(2, m.giCurChan)
    End Sub

    <Fact>
    Public Sub Job7_Ctrl_I_shows_Suspend_which_frees_the_port_until_Resume()
        Dim m As FrmTORLATOS = Start_Program(3)
        Assert.False(m.btnSuspendResume.Visible)
        Key(Keys.Control Or Keys.I)
        Assert.True(m.btnSuspendResume.Visible)
        m.btnSuspendResume.PerformClick()
        Assert.Equal("Resume", m.btnSuspendResume.Text)
        ' Plain waits with timers running. The load changed during the suspension must not reach
        ' the display, and txtThreshold stays disabled.
        Until(Function() False, 1000)
        mLink.SetLoad(110000)
        Until(Function() False, 1500)
        Assert.Equal("50", m.DLED_WGT.Text.Trim())
        Assert.False(m.txtThreshold.Enabled)
        m.btnSuspendResume.PerformClick()
        ' After Resume the port is read again, so the changed load shows as 100.
        Assert.True(Until(Function() m.DLED_WGT.Text.Trim() = "100"))
        Assert.True(m.txtThreshold.Enabled)
    End Sub

    <Fact>
    Public Sub Job3_edits_are_checked_and_marked_and_options_follow_the_board()
        Dim m As FrmTORLATOS = Start_Program(3)
        m.txtThreshold.Text = "25"
        ' A changed, valid value turns light grey and enables Save.
        Assert.Equal(Color.LightGray, m.txtThreshold.BackColor)
        Assert.True(m.btnSaveToBoard.Enabled)
        m.txtScaleWidth.Text = "abc"
        ' Invalid text turns yellow on red with an error message, and the other inputs and Save
        ' are disabled until it is corrected.
        Assert.Equal({Color.Yellow, Color.Red}, {m.txtScaleWidth.BackColor, m.txtScaleWidth.ForeColor})
        Assert.Equal("Invalid data", m.lblErrMessage.Text)
        Assert.False(m.txtThreshold.Enabled Or m.btnSaveToBoard.Enabled)
        m.txtScaleWidth.Text = "0.500"
        Assert.Equal({Color.White, Color.Black}, {m.txtScaleWidth.BackColor, m.txtScaleWidth.ForeColor})
        Assert.True(m.txtThreshold.Enabled)
        m.txtFilter1.Text = "1001"
        Assert.Equal("Value out of range [2, 1000 ]", m.lblErrMessage.Text)
        m.txtFilter1.Text = "100"
        ' Setting the threshold back to its board value clears its mark. With no edit left, Save
        ' is disabled.
        m.txtThreshold.Text = "20"
        Assert.Equal(Color.White, m.txtThreshold.BackColor)
        Assert.False(m.btnSaveToBoard.Enabled)
        ' A second click on the same option unmarks it, because its state then matches the board's
        ' again.
        Click(m.ChkGetResultsimmediately)
        Assert.Equal(Color.LightGray, m.ChkGetResultsimmediately.BackColor)
        Click(m.ChkGetResultsimmediately)
        Assert.NotEqual(Color.LightGray, m.ChkGetResultsimmediately.BackColor)
        Click(m.RB_Starts_Ends_by_input1_on_off)
        Assert.True(m.btnSaveToBoard.Enabled)
    End Sub

    <Fact>
    Public Sub Job4_saved_values_are_read_back_from_the_controller()
        Dim m As FrmTORLATOS = Start_Program(3)
        m.txtThreshold.Text = "25"
        m.txtMaxZeroShift.Text = "60"
        Click(m.ChkWithPC)
        ' Save sets Save_Board_Flag and writes in the background. The flag clears when it is done,
        ' and the values are then read back from the board and from the form's fields.
        Click(m.btnSaveToBoard)
        Assert.True(CBool(Field("Save_Board_Flag")))
        Assert.True(Until(Function() Not CBool(Field("Save_Board_Flag")), 60000))
        Assert.Equal({"25", "60", "1"}, {Board(1042), Board(1330), Board(939)})
        Assert.Equal({"25", "60"}, {m.txtThreshold.Text, m.txtMaxZeroShift.Text})
        Assert.Equal({25.0F, 60.0F}, {CSng(Field("f_Threshold")), CSng(Field("fMaxZeroShift"))})
        Assert.True(m.ChkWithPC.Checked)
        Assert.Equal(Color.White, m.txtThreshold.BackColor)
        Assert.False(m.btnSaveToBoard.Enabled)
    End Sub

    <Fact>
    Public Sub Job4_a_Fill_card_checks_the_tare_limits_and_undoes_and_redoes_edits()
        Dim m As FrmTORLATOS = Start_Program(1)
        ' Lo above Hi (30 against 20) is refused at Save: the flag never sets and the message
        ' names the clash.
        m.txtTareLoLimit.Text = "30"
        Click(m.btnSaveToBoard)
        Assert.False(CBool(Field("Save_Board_Flag")))
        Assert.Equal("Tare Hi Limit < Tare Lo Limit", m.lblErrMessage.Text)
        m.txtTareLoLimit.Text = "15"
        m.txtLibName.Text = "Recipe"
        m.txtFilter1.Text = "50"
        m.txtZeroMax.Text = "12"
        ' One UnDo reverts both the filter and the zero-maximum edits and turns the button into
        ' ReDo. The next press puts them back.
        Assert.True(m.btnUnReDo.Enabled)
        m.btnUnReDo.PerformClick()
        Assert.Equal({"100", "15", "ReDo"}, {m.txtFilter1.Text, m.txtZeroMax.Text, m.btnUnReDo.Text})
        m.btnUnReDo.PerformClick()
        Assert.Equal({"50", "12", "UnDo"}, {m.txtFilter1.Text, m.txtZeroMax.Text, m.btnUnReDo.Text})
        m.txtSetpoint1.Text = "750"
        Click(m.btnSaveToBoard)
        ' The saved setpoint and the redone edits both reach the board, which shows ReDo kept them
        ' as pending edits.
        Assert.True(Until(Function() Not CBool(Field("Save_Board_Flag")), 60000))
        Assert.Equal({"750", "50", "12"}, {Board(1101), Board(1023), Board(1049)})
        Assert.Equal({"750", "50"}, {m.txtSetpoint1.Text, m.txtFilter1.Text})
    End Sub

    <Fact>
    Public Sub Job5_defaults_are_written_and_shown()
        Dim m As FrmTORLATOS = Start_Program(3)
        Dim s As String = ""
        ' The W command carries the register number and the value, each ended by a CR, and goes
        ' through the program's own write routine.
        m.Write_LCIC_WIM("W1316" & vbCr & "2" & vbCr, m.LBLWork, "0", s)
        ' The user's Yes to the question of Ctrl+D or the menu.
        Invoke("SetToDefaultParameters2")
        ' Waits up to 90 s until the defaults show and the form is enabled again, which means the
        ' whole default write has finished.
        Assert.True(Until(Function() m.txtThreshold.Text = "100" And m.Enabled, 90000))
        Assert.Equal({"0.850", "45.00", "22.50", "1.00"}, {m.txtScaleWidth.Text, m.txtMaxSpeed.Text, m.txtExpectedSpeed.Text, m.txtSpeedCorrectionFactor.Text})
        Assert.True(m.RB_Starts_Ends_by_input1_on_input2_on.Checked And m.ChkGetResultsimmediately.Checked And m.ChkWithPC.Checked)
        Assert.Equal({"100", "1", "7"}, {Board(1042), Board(939), Board(940)})
        Assert.True(m.MenuBR115200.Checked)
    End Sub

    <Fact>
    Public Sub Job6_the_baud_rate_menu_sets_the_controller_SCI_rate()
        Dim m As FrmTORLATOS = Start_Program(3)
        SetField("Flag_Default_baudrate", True)   ' the user's Yes
        m.MenuBR57600.PerformClick()
        ' Done when 57600 is ticked and disabled and the progress bar is hidden. The controller
        ' then reports 57600 itself.
        Assert.True(Until(Function() m.MenuBR57600.Checked And Not m.MenuBR57600.Enabled And Not m.ProgressBar1.Visible, 60000))
        Assert.Equal("57600", Board(115))
        Assert.False(m.MenuBR115200.Checked)
    End Sub

    <Fact>
    Public Sub Job6_the_sampling_rate_menu_sets_the_controller_divisor()
        Dim m As FrmTORLATOS = Start_Program(3)
        Assert.True(m.MenuSR500.Checked)
        ' What Check_menu_SamplingRate does after the user's Yes to 1000 in the USB menu.
        SetField("iNewSamplingRate", 1000)
        SetField("SamplingRateSENDER", m.MenuSR1000)
        SetField("New_SampRate_Flag", True)
        ' The main loop acts on these fields. The change is complete when 1000 is ticked and the
        ' progress bar is gone.
        Assert.True(Until(Function() m.MenuSR1000.Checked And Not m.ProgressBar1.Visible, 60000))
        Assert.False(m.MenuSR1000.Enabled Or m.MenuSR500.Checked)
        Assert.Equal("52", Board(20))
    End Sub

    <Fact>
    Public Sub Job7_the_scan_finds_the_cards_and_the_right_click_menu_switches_between_them()
        ' Set before Start_Program, so the start uses this three-card bus instead of making a
        ' plain link.
        mLink = New ControllerLink(3, "--bus", "3,5,7")
        Dim m As FrmTORLATOS
        ' The address-window timer only needs to live through the start. The Using disposes it
        ' afterwards.
        Using user As Timer = ControllerLink.Address_Window_User()
            m = Start_Program(3)
        End Using
        Assert.Equal({"3", "5", "7"}, F_SEL_RS485Address.LstbxRS485AddressAuto.Items.Cast(Of String)().ToArray())
        Assert.Equal({"RS485->3", "RS485->5", "RS485->7"}, m.ContextMenuSelectAddress.MenuItems.Cast(Of MenuItem)().Select(Function(i) i.Text).ToArray())
        Assert.True(m.MenuItem64(2).Checked And Not m.MenuItem64(2).Enabled)
        Assert.True(Until(Function() m.DLED_WGT.Text.Trim() = "3"))   ' card a weighs a kg
        ' Picking card 7 ticks it, enables card 3's item again and names address 7 in the weight
        ' group's caption.
        m.MenuItem64(6).PerformClick()
        Assert.True(m.MenuItem64(6).Checked And m.MenuItem64(2).Enabled)
        Assert.EndsWith("7)", m.GrCurWeight.Text)
        Assert.True(Until(Function() m.DLED_WGT.Text.Trim() = "7"))
        m.MenuItem64(2).PerformClick()
        Assert.True(Until(Function() m.DLED_WGT.Text.Trim() = "3"))
        ' Card 5 leaves the bus: picking it names it, and card 3 stays in use.
        File.Delete(mLink.CardFile(5))
        ' StartsWith, because the message goes on past its first line.
        Assert.StartsWith("No response from address 5", Answer("OK", Sub() m.MenuItem64(4).PerformClick()))
        ' After the refusal, the first RS485 address is still 3 and card 3 keeps the tick.
        Assert.Equal(3, L.iFirstRS485Address)
        Assert.True(m.MenuItem64(2).Checked And Not m.MenuItem64(4).Checked)
        Assert.EndsWith("3)", m.GrCurWeight.Text)
    End Sub

    <Fact>
    Public Sub Job8_keys_Enter_Ctrl_R_Ctrl_B_Ctrl_L()
        Dim m As FrmTORLATOS = Start_Program(3)
        m.txtThreshold.Text = "25"
        ' With an edit pending, Enter from another box moves focus to Save.
        m.txtScaleWidth.Focus()
        Key(Keys.Enter)
        Assert.True(m.btnSaveToBoard.Focused)
        Click(m.btnMore)
        Assert.False(m.txtAllowByMZ_ChangeAZLimits.Visible)
        Key(Keys.Control Or Keys.R)
        Assert.True(m.txtAllowByMZ_ChangeAZLimits.Visible And m.txtMinMaxLimitationType.Visible)
        ' Ctrl+R shows the extra limit boxes, and a second Ctrl+R hides them again.
        Key(Keys.Control Or Keys.R)
        Assert.False(m.txtAllowByMZ_ChangeAZLimits.Visible)
        Dim tip As ToolTip = CType(Field("toolTip1"), ToolTip)
        ' With the mouse off the port group, two Ctrl+B leave no tooltip. Over the group, two
        ' presses show the baud rate and a third removes it.
        GetType(Control).GetMethod("OnMouseLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m.GrPortName, {EventArgs.Empty})
        Key(Keys.Control Or Keys.B) : Key(Keys.Control Or Keys.B)
        Assert.Equal("", tip.GetToolTip(m.GrPortName))
        GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m.GrPortName, {New MouseEventArgs(MouseButtons.None, 0, 20, 20, 0)})
        Key(Keys.Control Or Keys.B) : Key(Keys.Control Or Keys.B)
        Assert.Equal("Baudrate =115200", tip.GetToolTip(m.GrPortName))
        Key(Keys.Control Or Keys.B)
        Assert.Equal("", tip.GetToolTip(m.GrPortName))
        Assert.False(m.btnLang.Visible)
        ' Ctrl+L reveals the hidden language button.
        Key(Keys.Control Or Keys.L)
        Assert.True(m.btnLang.Visible)
    End Sub

    ''' <summary>Ending ends the process, so a second test run does it and this one watches.</summary>
    <Theory, InlineData("menu"), InlineData("Esc")>
    Public Sub Job9_Exit_asks_No_keeps_the_program_and_Yes_ends_it(ByVal how As String)
        ' Ending_child runs in a second process with TORLATO_END set to how. Its output must show
        ' both the question and the program surviving No.
        Dim sOut As String = ControllerLink.RunEndingChild("Tests.TorlatoJobTests.Ending_child", "TORLATO_END", how, mRun)
        Assert.Contains("asked: Are you sure you want to exit?", sOut)
        Assert.Contains("kept after No", sOut)
    End Sub

    <Fact>
    Public Sub Ending_child()
        Dim how As String = Environment.GetEnvironmentVariable("TORLATO_END")
        ' In an ordinary run the variable is unset, so this test returns at once.
        If String.IsNullOrEmpty(how) Then Exit Sub
        Dim m As FrmTORLATOS = Start_Program(3)
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() mLink.Dispose()   ' else its socat keeps the output open
        ' how picks the exit path: the Exit menu item, or the Escape key through the form.
        Dim ask As Action = Sub() If how = "menu" Then m.MenuExit.PerformClick() Else Key(Keys.Escape)
        Console.WriteLine("asked: " & Answer("No", ask))
        ' Printed only if the window is still shown and not disposed after No.
        If m.Visible And Not m.IsDisposed Then Console.WriteLine("kept after No")
        ' Yes ends the process, so nothing after this line runs. The ProcessExit handler above
        ' then releases the link.
        Answer("Yes", ask)
    End Sub

End Class
