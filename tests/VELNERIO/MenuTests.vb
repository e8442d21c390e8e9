Imports System.IO
Imports System.Linq
Imports Xunit
Imports VELNERIO
Imports P = LORRALOR.ParamLockPW
Imports CM = LORRALOR.CommonMessages
Imports V = VELNERIO.GlobalConsts
Imports L = LORRALOR.GlobalConsts

''' <summary>
''' The password, RS-485 address, suspend, language and all-channels jobs of the calibration
''' wizard, started as VelnerioJobTests starts it (OnCreateMainForm, then the first Activated) with
''' the controller stand-in behind COM3. A timer plays the user: the splash, the channel, the
''' warning's OK, the password window (the words of mWords, "|" between the words typed in turn;
''' OK when it is enabled, else Cancel) and the message boxes (their texts go to mBoxes).
''' </summary>
<Collection("PortDialog")>
Public Class VelnerioMenuTests
    Inherits WizardRun

    Private ReadOnly mLang() As String = {CM.sLangDir, CM.sFull_Path_Lang_txt}

    Protected Overrides Sub Clean_Up()
        P.iStartTimeCurrentPassword = 0 : P.iPARAM_LOCK_Status = 0 : P.Flag_PARAM_LOCK_CORRECT_PW = False : P.sCurrentBoardPassWord = ""
        CM.LangDirs = {} : CM.sLangDir = mLang(0) : CM.sFull_Path_Lang_txt = mLang(1) : CM.sStart_Lang = "ENGLISH"
        If L.F_SEL_RS485Address IsNot Nothing Then L.F_SEL_RS485Address.Dispose() : L.F_SEL_RS485Address = Nothing
    End Sub

    <Fact>
    Public Sub Job3_a_locked_board_asks_for_its_password_and_the_right_one_unlocks_until_the_countdown_ends()
        mWords.Enqueue("")   ' the start asks: Cancel
        Start_Program("--password", "secret")
        Assert.Equal({3, 1}, {P.iPARAM_LOCK_Status, mTyped.Count})
        Assert.Equal(V.cNext1_NO_PW, m.LbLNext.Text)
        Assert.False(m.txtCalib_Name.Enabled)
        mWords.Enqueue("secreT|secret")
        Key(Keys.Control Or Keys.P)
        Assert.Equal({" False", "secreT False", "secret True"}, mTyped.ToArray())
        Assert.True(P.Flag_PARAM_LOCK_CORRECT_PW And m.txtCalib_Name.Enabled)
        Assert.Equal(2, P.iPARAM_LOCK_Status)
        Assert.True(Until(Function() m.LbLTimeoutMessage.Text.StartsWith("Parameters stay unlocked for 1")))
        ' Three minutes later: the main loop asks again, and Cancel locks the board.
        P.iStartTimeCurrentPassword = V.GetTickCount() - 180001
        Assert.True(Until(Function() mTyped.Count = 4))
        Assert.Equal(3, P.iPARAM_LOCK_Status)
        Assert.False(P.Flag_PARAM_LOCK_CORRECT_PW Or m.txtCalib_Name.Enabled)
        Assert.Empty(mBoxes)
    End Sub

    ''' <summary>A wizard window that has not started: the countdown alone.</summary>
    <Fact>
    Public Sub Rule_the_password_holds_for_its_timeout_from_the_last_activity()
        m = New frm_LCIC_4CH_CALIB
        User()
        P.sCurrentBoardPassWord = "secret" : P.iPARAM_LOCK_Status = 2 : P.Flag_PARAM_LOCK_CORRECT_PW = True
        P.iStartTimeCurrentPassword = V.GetTickCount() - 179000
        Invoke("TimerPasswordTimeout_Tick", Nothing, EventArgs.Empty)
        Assert.Equal("Parameters stay unlocked for 1 seconds", m.LbLTimeoutMessage.Text)
        m.Password_Timeout_Test()
        Assert.Empty(mTyped)
        ' Any activity starts the countdown again.
        P.Update_PW_Timeout()
        Invoke("TimerPasswordTimeout_Tick", Nothing, EventArgs.Empty)
        Assert.Equal("Parameters stay unlocked for 180 seconds", m.LbLTimeoutMessage.Text)
        P.iStartTimeCurrentPassword = V.GetTickCount() - 180001
        m.Password_Timeout_Test()
        Assert.Equal({" False"}, mTyped.ToArray())
        Assert.Equal({3, 0}, {P.iPARAM_LOCK_Status, P.iStartTimeCurrentPassword})
        ' A board without a password ("_____") has no countdown.
        P.sCurrentBoardPassWord = "_____" : P.iStartTimeCurrentPassword = V.GetTickCount() - 180001
        m.Password_Timeout_Test()
        Assert.Single(mTyped)
    End Sub

    <Fact>
    Public Sub Job4_the_scan_finds_the_cards_and_the_right_click_menu_switches_between_them()
        Using user As Timer = ControllerLink.Address_Window_User()
            Start_Program("--bus", "3,7")
        End Using
        Assert.Equal({"3", "7"}, L.F_SEL_RS485Address.LstbxRS485AddressAuto.Items.Cast(Of String)().ToArray())
        Assert.Equal({"RS485->3", "RS485->7"}, m.ContextMenuSelectAddress.MenuItems.Cast(Of MenuItem)().Select(Function(i) i.Text).ToArray())
        Assert.True(m.MenuItem64(2).Checked And Not m.MenuItem64(2).Enabled)
        Assert.True(Until(Function() Weight() = "3"))   ' card a weighs a kg
        m.MenuItem64(6).PerformClick()
        Assert.Equal(7, L.iFirstRS485Address)
        Assert.True(m.MenuItem64(6).Checked And Not m.MenuItem64(6).Enabled And m.MenuItem64(2).Enabled And Not m.MenuItem64(2).Checked)
        Assert.EndsWith("(RS485 address = 7)", m.GrCurrentReading.Text)
        Assert.True(Until(Function() Weight() = "7"))
        ' Card 3 leaves the bus: picking it names it, and card 7 stays in use.
        File.Delete(mLink.CardFile(3))
        m.MenuItem64(2).PerformClick()
        Assert.Equal({"No response from RS485 address 3." & vbCrLf & "Please select another address."}, mBoxes.ToArray())
        Assert.Equal(7, L.iFirstRS485Address)
        Assert.True(m.MenuItem64(6).Checked And Not m.MenuItem64(2).Checked)
        Assert.True(Until(Function() Weight() = "7"))
    End Sub

    <Fact>
    Public Sub Job5_Suspend_releases_the_port_and_Resume_takes_it_back()
        Start_Program()
        Key(Keys.Control Or Keys.I)
        Assert.True(m.btnSuspendResume.Visible)
        m.btnSuspendResume.PerformClick()
        Assert.Equal("Resume", m.btnSuspendResume.Text)
        Until(Function() False, 1000)
        Assert.Equal("Please initialize and open port before using this method", Assert.Throws(Of ApplicationException)(Sub() L.m_CommPort.ReadCOM(1)).Message)
        ' Another program has the board meanwhile.
        Dim other As New LORRALOR.COMport_DirectUSB()
        other.Open(3, 115200, 8, LORRALOR.COMport_DirectUSB.DataParity.Parity_None, LORRALOR.COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
        other.WriteCOM("V")
        Dim n As Integer = other.ReadCOM(30)
        Assert.Contains("LCIC-4CH", other.InputStreamString.Substring(0, n))
        other.Close()
        mLink.SetLoad(110000)
        Until(Function() False, 1500)
        Assert.Equal("0", Weight())
        ' The port cannot be opened again (here: gone): the program stays suspended and says the board is busy.
        File.Move("COM3", "COM3.away")
        m.btnSuspendResume.PerformClick()
        Assert.True(Until(Function() m.btnSuspendResume.Text = "Resume"))
        Assert.True(CBool(Field("Board_isBuzy_by_another_Application")))
        File.Move("COM3.away", "COM3")
        m.btnSuspendResume.PerformClick()
        Assert.Equal("Suspend", m.btnSuspendResume.Text)
        Assert.True(Until(Function() Weight() = "100"))
    End Sub

    <Fact>
    Public Sub Job6_Ctrl_L_shows_the_language_menu_and_a_choice_is_kept_for_the_next_start()
        Directory.CreateDirectory(Path.Combine(mRun, "Languages", "ENGLISH"))
        Directory.CreateDirectory(Path.Combine(mRun, "Languages", "DEUTSCH"))
        CM.sLangDir = mRun & "\Languages\"
        CM.sFull_Path_Lang_txt = mRun & "\Language.txt"
        Start_Program()
        Assert.False(m.btnLang.Visible)
        Key(Keys.Control Or Keys.L)
        Assert.True(m.btnLang.Visible And m.ClientRectangle.Contains(m.btnLang.Bounds))
        ' The user clicks the button and picks DEUTSCH from the menu it opens, with the arrow keys and Enter.
        Dim shown() As String = {}
        AddHandler m.CMLang.Popup, Sub()
                                       shown = m.CMLang.MenuItems.Cast(Of MenuItem)().Select(Function(i) i.Text).ToArray()
                                       SendKeys.Send(String.Concat(Enumerable.Repeat("{DOWN}", Array.IndexOf(shown, "DEUTSCH") + 1)) & "{ENTER}")
                                   End Sub
        m.btnLang.PerformClick()
        Assert.Equal({"DEUTSCH", "ENGLISH"}, shown.OrderBy(Function(s) s).ToArray())
        Assert.Equal("DEUTSCH", File.ReadAllText(Path.Combine(mRun, "Language.txt")).Trim())
        Dim items() As MenuItem = m.CMLang.MenuItems.Cast(Of MenuItem)().OrderBy(Function(i) i.Text).ToArray()
        Assert.True(items(0).Checked And Not items(1).Checked)
        Assert.Equal({CM.MsgLangChanged}, mBoxes.ToArray())
        ' The language the program started with needs no notice.
        items(1).PerformClick()
        Assert.Equal("ENGLISH", File.ReadAllText(Path.Combine(mRun, "Language.txt")).Trim())
        Assert.Single(mBoxes)
        Key(Keys.Control Or Keys.L)
        Assert.False(m.btnLang.Visible)
    End Sub

    <Fact>
    Public Sub Job8_the_current_reading_menu_shows_the_weights_of_all_channels_and_a_click_hides_them()
        Start_Program()
        mLink.SetLoad(105000, 107000)
        Assert.Same(m.cmShowAllChannalsWgt, m.GrCurrentReading.ContextMenu)
        Assert.False(m.GrShowAllChannels.Visible)
        m.cmShowAllChannalsWgt.MenuItems.Cast(Of MenuItem)().Single(Function(i) i.Text = "Click to show all channels").PerformClick()
        Assert.True(m.GrShowAllChannels.Visible And Not m.GrCurrentReading.Visible)
        Assert.True(Until(Function() CDbl(m.LED_Chan1Wgt.Text) = 50 And CDbl(m.LED_Chan2Wgt.Text) = 70))
        Click(m.GrShowAllChannels)
        Assert.True(m.GrCurrentReading.Visible And Not m.GrShowAllChannels.Visible)
        mLink.SetLoad(106000, 107000)
        Assert.True(Until(Function() Weight() = "60"))
        Assert.Equal(50, CDbl(m.LED_Chan1Wgt.Text))
    End Sub

End Class
