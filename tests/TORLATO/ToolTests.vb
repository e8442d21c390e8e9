Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit
Imports TORLATO
Imports L = LORRALOR.GlobalConsts
Imports Tests.TorlatoJobTests

''' <summary>
''' The tool windows (correction table, sensors, filling library, password, sort groups),
''' each from the program's start as TorlatoJobTests starts it, with the controller stand-in behind
''' COM3 in a run folder of its own. Message boxes the program shows are answered from a timer.
''' </summary>
<Collection("PortDialog")>
Public Class TorlatoToolTests
    Implements IDisposable

    Private ReadOnly mOldDir As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Start_Program writes its "..\" files from the "bin" folder into this unique parent, which
    ''' Dispose deletes along with everything in it.
    ''' </summary>
    Private ReadOnly mRun As String = Path.Combine(Path.GetTempPath(), "torlatotools" & Guid.NewGuid().ToString("N"), "bin")
    ''' <summary>
    ''' The timer fires once, 240000 ms (four minutes) after construction, because Timeout.Infinite
    ''' gives it no period; it then ends the whole process with exit code 3, so a test that hangs on
    ''' a modal window stops the run instead of blocking it. Dispose stops it first.
    ''' </summary>
    Private ReadOnly mWatchdog As New Threading.Timer(Sub(o) Environment.Exit(3), Nothing, 240000, Threading.Timeout.Infinite)
    ''' <summary>
    ''' mLink and mUser are made only by Start_Program, so they stay Nothing in the Theory, which is
    ''' why Dispose checks them.
    ''' </summary>
    Private mLink As ControllerLink
    ''' <summary>
    ''' Because the tick of a Forms timer runs on the UI thread, it still fires while a modal dialog
    ''' or message box runs its own loop, which is how the timer can answer those windows.
    ''' </summary>
    Private mUser As Timer
    ''' <summary>
    ''' The texts of the message boxes and the password note, in the order they came up, for the
    ''' tests to check.
    ''' </summary>
    Private ReadOnly mAsked As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(mRun)
        Environment.CurrentDirectory = mRun
        L.Appldir = mRun
    End Sub

    ''' <summary>
    ''' The timers are stopped before the windows are torn down, so neither can act on a form that
    ''' is closing; the lock status and the password timeout are shared fields, which Job8 changes,
    ''' so they are put back for the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mWatchdog.Dispose()
        If mUser IsNot Nothing Then mUser.Dispose()
        L.MasterForm_Flag = True
        If L.m_CommPort IsNot Nothing Then L.m_CommPort.Close()
        TorlatoJobTests.Dispose_Windows()
        LORRALOR.ParamLockPW.iPARAM_LOCK_Status = 0
        LORRALOR.ParamLockPW.iCurrentPasswordTimeout = 180000
        If mLink IsNot Nothing Then mLink.Dispose()
        Environment.CurrentDirectory = mOldDir
        Directory.Delete(Path.GetDirectoryName(mRun), True)
    End Sub

    ''' <summary>
    ''' The program's start as TorlatoJobTests.Start_Program does it; the user's timer also types
    ''' sWord into the password window and answers message boxes with OK (their texts: mAsked).
    ''' </summary>
    Private Function Start_Program(ByVal iType As Integer, Optional ByVal sWord As String = "") As FrmTORLATOS
        ' --password is always passed: an empty sWord is replaced by a fixed non-empty word, so
        ' the argument is never blank.
        mLink = New ControllerLink(3, "--type", CStr(iType), "--password", If(sWord = "", "_____", sWord))
        mLink.SetLoad(105000, 103000)
        ' The saved port config and the marker file give the start a port without the port dialog;
        ' "..\" resolves to the unique run folder, because the current directory is its "bin".
        PortDialogTests.SaveConfig("USB Serial Port (COM3)", 115200)
        File.WriteAllText("..\UseSerialPortOnly.txt", "UseSerialPortOnly")
        ' These globals outlive a test in the same process, so each start sets them again, instead
        ' of taking what an earlier test left.
        L.MasterForm_Flag = False : L.iBaudRateCur = 115200 : L.sShortPortName_defined_Flag = False : L.iFirstRS485Address = 999 : L.Caption_defined_Flag = False
        LORRALOR.ParamLockPW.iPARAM_LOCK_Status = 0 : LORRALOR.ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
        Dim app As Object = Activator.CreateInstance(GetType(FrmTORLATOS).Assembly.GetType("TORLATO.My.MyApplication"), True)
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        ' Every 100 ms the handler deals with at most one window: the first visible channel
        ' dialog, password window or message box that it finds.
        mUser = New Timer With {.Interval = 100}
        AddHandler mUser.Tick, Sub()
                                   ' The splash screen is let through by setting its continue flag
                                   ' rather than by a click.
                                   If L.zast.Visible Then L.zast.Flag_GoTo_Cont = True
                                   ' The message box type is matched by its type name because the
                                   ' test does not reference the type itself.
                                   Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible And (TypeOf x Is FrmSelectChannel Or TypeOf x Is LORRALOR.FrmPassword Or x.GetType().Name = "MessageBoxForm"))
                                   If TypeOf f Is FrmSelectChannel Then CType(f, FrmSelectChannel).btnChannels(1).PerformClick()
                                   If TypeOf f Is LORRALOR.FrmPassword Then
                                       Dim p As LORRALOR.FrmPassword = CType(f, LORRALOR.FrmPassword)
                                       ' A wrong word is typed first, only to record whether OK is
                                       ' enabled for it; Job8 checks that record. The real word is
                                       ' then typed and OK is clicked.
                                       p.txtPassword.Text = "wrong"
                                       mAsked.Add("password, OK " & If(p.btnOK_Password.Enabled, "enabled", "disabled") & " for a wrong word")
                                       p.txtPassword.Text = sWord
                                       p.btnOK_Password.PerformClick()
                                   End If
                                   If f IsNot Nothing AndAlso f.GetType().Name = "MessageBoxForm" Then
                                       ' The text comes from the private msgbox_text field, and
                                       ' the first Button among the box's controls is clicked.
                                       mAsked.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       f.Controls.OfType(Of Button)().First().PerformClick()
                                   End If
                               End Sub
        mUser.Start()
        Master_M_Form.Show()
        ' A main loop counter above zero shows that the loop has run at least one pass; the start
        ' is allowed up to 60000 ms.
        Assert.True(Until(Function() CInt(Field("iMainLoopCounter")) > 0, 60000))
        Return Master_M_Form
    End Function

    <Fact>
    Public Sub Job5_the_correction_table_is_edited_saved_and_read_back()
        Dim m As FrmTORLATOS = Start_Program(3)
        Click(m.btnWeightCorrFactor)
        Dim t As frmCorrFactorTable = frm_CorrFactorTable
        ' A fresh card shows a deviation of 10 and an empty table (size 0).
        Assert.Equal({"10", "0"}, {t.txtDEVIA.Text, t.txtTableSize.Text})
        t.txtTableSize.Text = "2"
        t.txt_ArrSpeed(1).Text = "20" : t.txt_ArrCorrFactor(1).Text = "1.05"
        t.txt_ArrSpeed(2).Text = "30" : t.txt_ArrCorrFactor(2).Text = "0.95"
        Assert.True(t.btnSave.Enabled)
        t.btnSave.PerformClick()
        ' After the save the rows are read back and shown with four decimals, so "0.9500" marks
        ' the round trip as done.
        Assert.True(Until(Function() t.txt_ArrCorrFactor(2).Text = "0.9500"))
        ' Register 1334 holds the size, followed by the speed and factor of each row in turn:
        ' 1335/1336 for row 1, 1337/1338 for row 2.
        Assert.Equal({"2", "20", "1.05", "30", "0.95"}, {Board(1334), Board(1335), Board(1336), Board(1337), Board(1338)})
        Assert.Equal("1.0500", t.txt_ArrCorrFactor(1).Text)
        ' The button caption follows the saved size.
        Assert.Contains("(Current Table Size: 2)", m.btnWeightCorrFactor.Text)
    End Sub

    ''' <summary>With the deviation 0.1 and the maximum speed 30 a WIM card starts with.</summary>
    <Theory>
    <InlineData("2", "30", "1.1", True), InlineData("1", "20", "0.9", True), InlineData("0", "99", "5", True)>
    <InlineData("2", "31", "1", False), InlineData("2", "20", "1.11", False), InlineData("2", "20", "0.89", False)>
    <InlineData("11", "20", "1", False), InlineData("2", "x", "1", False)>
    Public Sub The_correction_table_is_valid_with_speeds_up_to_the_maximum_and_factors_within_the_deviation(ByVal sSize As String, ByVal sSpeed As String, ByVal sFactor As String, ByVal bValid As Boolean)
        ' The factor bounds 0.9 and 1.1 are 1 minus and plus the deviation 0.1; all five are
        ' shared fields, so they are set before the window is made.
        fSpeed_CorFacTab_Max = 30 : gf_CFT_DEVIA = 0.1 : iCFT_SIZE = 0 : fCorrFact_CorFacTab_Min = 0.9 : fCorrFact_CorFacTab_Max = 1.1
        Using t As New frmCorrFactorTable
            ' Row 1 is always valid (10, 1), and only rows up to the size are checked: size 0
            ' accepts row 2 = 99/5, and size 1 ignores row 2.
            t.txt_ArrSpeed(1).Text = "10" : t.txt_ArrCorrFactor(1).Text = "1"
            t.txtTableSize.Text = sSize
            t.txt_ArrSpeed(2).Text = sSpeed : t.txt_ArrCorrFactor(2).Text = sFactor
            ' With size 2: speed 31 > 30, factor 1.11 > 1.1, factor 0.89 < 0.9 and "x" all fail,
            ' as does size 11. Validity shows both as an enabled Save and as an empty error label.
            Assert.Equal(bValid, t.btnSave.Enabled)
            Assert.Equal(bValid, t.LbLErrMessage.Text = "")
        End Using
    End Sub

    <Fact>
    Public Sub Job6_the_sensors_are_read_edited_and_saved()
        Dim m As FrmTORLATOS = Start_Program(3)
        Click(m.btnSensors)
        ' Single also checks that exactly one sensors window is open.
        Dim s As FrmSensors = Application.OpenForms.OfType(Of FrmSensors)().Single()
        ' The sensitivity becomes "0" once the board's values have been read in.
        Assert.True(Until(Function() s.txtSensorSensitivity.Text = "0"))
        Assert.True(s.RBNormalyOpen.Checked And Not s.chkSensorsIN_USE.Checked)
        s.chkSensorsIN_USE.Checked = True
        s.RBNormalyClose.Checked = True
        s.txtSensorSensitivity.Text = "12.5"
        ' The polarity index takes only 0 or 1, so 2 gives a range message.
        s.TxtSensorPolarityIndex.Text = "2"
        Assert.Equal("Value out of range [0, 1 ]", s.lblErrMessage.Text)
        s.TxtSensorPolarityIndex.Text = "1"
        Assert.Equal({Color.LightGray, Color.LightGray}, {s.txtSensorSensitivity.BackColor, s.RBNormalyClose.BackColor})
        Assert.True(s.btnSaveToBoard.Enabled)
        Click(s.btnSaveToBoard)
        Assert.True(Until(Function() s.txtSensorSensitivity.BackColor = Color.White, 20000))
        ' Registers 860 to 863 hold the four settings, with 862 holding the sensitivity 12.5.
        Assert.Equal({"1", "1", "12.5", "1"}, {Board(860), Board(861), Board(862), Board(863)})
        Assert.True(s.chkSensorsIN_USE.Checked And s.RBNormalyClose.Checked)
    End Sub

    ''' <summary>
    ''' The library's paths hold backslashes, which Mono maps only under MONO_IOMAP=all (as run.sh
    ''' starts the program), so this test runs itself again in a child process with it.
    ''' </summary>
    <Fact>
    Public Sub Job7_fill_values_saved_to_the_library_are_listed_loaded_back_and_deleted()
        ' Without MONO_IOMAP the test starts the same runner (argument 0) on this test assembly
        ' with -method for this test only. The child has the variable set, so it takes the branch
        ' below, and this process judges it only by the runner's summary line.
        If Environment.GetEnvironmentVariable("MONO_IOMAP") Is Nothing Then
            ' CodeBase is a URI, and LocalPath turns it into the file path that the runner needs.
            Dim info As New ProcessStartInfo("mono", """" & Environment.GetCommandLineArgs()(0) & """ """ & New Uri(GetType(ControllerLink).Assembly.CodeBase).LocalPath &
                                             """ -method Tests.TorlatoToolTests.Job7_fill_values_saved_to_the_library_are_listed_loaded_back_and_deleted")
            info.UseShellExecute = False
            ' Standard output is read to its end before WaitForExit, so a full pipe buffer cannot
            ' leave both processes waiting on each other.
            info.RedirectStandardOutput = True
            info.EnvironmentVariables("MONO_IOMAP") = "all"
            Using child As Process = Process.Start(info)
                Dim sOut As String = child.StandardOutput.ReadToEnd()
                child.WaitForExit()
                Assert.True(sOut.Contains("Total: 1, Errors: 0, Failed: 0"), sOut)
            End Using
            Exit Sub
        End If
        Dim m As FrmTORLATOS = Start_Program(1)
        ' The output window has to exist before the save is made.
        Assert.True(Until(Function() m.frm_Output4 IsNot Nothing))
        Click(m.ChkSave2Library)
        m.txtLibName.Text = "Recipe"
        m.txtSetpoint1.Text = "750" : m.txtSetpoint2.Text = "800" : m.txtSetpoint3.Text = "900"
        Dim bAuto As Boolean = m.ChkAutoCorrection.Checked
        Click(m.btnSaveToBoard)
        ' Save_Board_Flag clears and the library button enables only after the board save has
        ' finished; up to 60000 ms is allowed for this.
        Assert.True(Until(Function() m.btnLibrary.Enabled And Not CBool(Field("Save_Board_Flag")), 60000))
        ' The path is joined with a backslash, which is why the test needs MONO_IOMAP.
        Dim sFile As String = L.Full_Library_Dir_name & "\Recipe.Lbr"
        Dim lines() As String = File.ReadAllLines(sFile)
        Assert.Equal({"Fill_Name, Recipe", "FillingBy, 1", "SetPoint_index, 1", "SetPoint1, 750"}, lines.Take(4))
        Assert.Contains("AutoCorrection, " & bAuto, lines)
        Assert.Contains("Setpoint1, 0", lines)   ' the fixed block, which Load leaves alone
        ' Setpoint 1 and the auto correction box are changed first, so that the Load below visibly
        ' puts both back.
        m.txtSetpoint1.Text = "600"
        Click(m.ChkAutoCorrection)
        Click(m.btnLibrary)
        Dim frmLib As Lib_Settings = Lib_Settings_Form
        ' The list shows the file name without ".Lbr".
        Assert.Equal({"Recipe"}, frmLib.lstLibrary.Items.Cast(Of String)())
        frmLib.lstLibrary.SelectedIndex = 0
        Assert.StartsWith("Fill_Name, Recipe", frmLib.txtContent.Text)
        frmLib.btnLoad.PerformClick()
        Assert.Equal({"750", "800", "900"}, {m.txtSetpoint1.Text, m.txtSetpoint2.Text, m.txtSetpoint3.Text})
        Assert.Equal(bAuto, m.ChkAutoCorrection.Checked)
        Assert.Equal(Color.White, m.txtSetpoint1.BackColor)
        ' Delete removes both the file and its entry; with the library now empty, the main
        ' window's library button is disabled.
        frmLib.btnDelete.PerformClick()
        Assert.False(File.Exists(sFile))
        Assert.Empty(frmLib.lstLibrary.Items)
        frmLib.Close()
        Assert.False(m.btnLibrary.Enabled)
    End Sub

    <Fact>
    Public Sub Job8_a_locked_board_asks_for_its_password_which_unlocks_until_the_countdown_ends()
        Dim m As FrmTORLATOS = Start_Program(3, "secret")
        Assert.Contains("password, OK disabled for a wrong word", mAsked)
        ' Status 2 comes with an unlocked board, whose parameter boxes are enabled.
        Assert.Equal(2, LORRALOR.ParamLockPW.iPARAM_LOCK_Status)
        Assert.True(m.txtThreshold.Enabled And LORRALOR.ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
        ' The countdown is shortened to 2000 ms, so the lock returns within the wait.
        LORRALOR.ParamLockPW.iCurrentPasswordTimeout = 2000
        Assert.True(Until(Function() Not m.txtThreshold.Enabled))
        ' When the countdown ends the status is 3, the boxes are locked and the correct-password
        ' flag is cleared.
        Assert.Equal(3, LORRALOR.ParamLockPW.iPARAM_LOCK_Status)
        Assert.False(LORRALOR.ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
        ' The timeout is set back before Ctrl+P, so the new unlock holds for the rest of the test.
        LORRALOR.ParamLockPW.iCurrentPasswordTimeout = 180000
        ' Ctrl+P brings the password window up again, and the user's timer answers it with
        ' "secret".
        Key(Keys.Control Or Keys.P)
        Assert.True(Until(Function() m.txtThreshold.Enabled))
        Assert.Equal(2, LORRALOR.ParamLockPW.iPARAM_LOCK_Status)
    End Sub

    <Fact>
    Public Sub Job9_a_sort_card_picks_a_group_and_writes_the_files_for_the_sort_range_program()
        ' Type 7 gives the sort card that the group controls need.
        Dim m As FrmTORLATOS = Start_Program(7)
        Click(m.ChkGroup)
        Assert.True(Until(Function() m.btnSetGroup.Visible))
        Click(m.btnSetGroup)
        ' Without the helper program, clicking Set Group brings up both of these message boxes.
        Assert.Contains("Please first run the program 'SetGroups.exe'. ", mAsked)
        Assert.Contains("File: " & CurDir() & "\SetGroup.exe  not found", mAsked)
        ' The file describes two machines: Line A on port 3, and Line B on ports 5 and 6.
        File.WriteAllLines("..\GroupsFile.txt", {"Groups: 2", "Machine: Line A", "Port1: 3", "End of Machine # 1", "Machine: Line B", "Port1: 5", "Port2: 6", "End of Machine # 2"})
        ' Unchecking and checking again makes the now-present groups file be read.
        Click(m.ChkGroup) : Click(m.ChkGroup)
        Assert.True(m.ChkGroup.Checked And m.GrGroup.Visible)
        ' Index 1 picks the second machine, Line B.
        m.ListboxGroup.SelectedIndex = 1
        Assert.Equal({"5", "6"}, m.ListBoxPorts.Items.Cast(Of Object)().Select(Function(x) x.ToString()))
        m.txtRangeSize.Text = "5"
        Click(m.btnSortRange)
        ' PortNumber is the program's own COM3 and not a group port; MachineNumber 2 is the
        ' selected index 1 plus one.
        Assert.Equal({"PortNumber: 3", "Baudrate: 115200", "MachineNumber: 2", "RangeSize: 5", "UseAllMachineCard:1"}, File.ReadAllLines("..\SortParamFile.txt").Take(5))
        Assert.True(File.Exists("RunSortRangesForm.txt"))
        Assert.Contains("File: " & CurDir() & "\LCIC-4CH-SORT-RANGES.exe  not found", mAsked)
        ' The main loop takes the port back (the message box's wait let it see the program is not running).
        Assert.True(Until(Function() Not CBool(Field("RunSortRangesForm_Flag")) And m.btnSortRange.Enabled))
        ' Register 1149 holds the range size typed earlier.
        Assert.Equal("5", Board(1149))
    End Sub

End Class
