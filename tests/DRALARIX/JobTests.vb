Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit
Imports LORRALOR
Imports DRALARIX

''' <summary>
''' Jobs: the car hunter started as My.Application starts it (main window, splash, port
''' dialog, RS-485 dialog), in a run folder of its own with the controller stand-in behind COM3
''' and the wheel loads in its load file (100 counts = 1 kg above 100000; threshold 20 kg). The
''' user's steps are clicks and keys on the program's own controls; a message box is answered by
''' a timer. Plus the rules the jobs rest on.
''' </summary>
<Collection("PortDialog")>
Public Class CarHunterTests
    Implements IDisposable

    ''' <summary>
    ''' The program's fields and Control's On... methods are not public, so reflection needs both
    ''' Public and NonPublic.
    ''' </summary>
    Private Const F As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance
    ''' <summary>
    ''' The main window shows this text when Stop comes within 5 s of the last axle. Job3 and the
    ''' 5-second rule test look for it.
    ''' </summary>
    Private Const cRejected As String = "Application still receives data from controller. ‘Stop’ is rejected."
    Private ReadOnly mOldDir As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Each test gets its own folder with a "bin" below it. Paths like "..\MonitorData" then land
    ''' in that folder's unique parent, and Dispose deletes the parent whole.
    ''' </summary>
    Private ReadOnly mRun As String = Path.Combine(Path.GetTempPath(), "dralarix" & Guid.NewGuid().ToString("N"), "bin")
    ''' <summary>
    ''' If a test hangs for 150 s, for example on a modal box nobody answers, the whole test process
    ''' ends with exit code 3. The Infinite period lets it fire at most once.
    ''' </summary>
    Private ReadOnly mWatchdog As New Threading.Timer(Sub(o) Environment.Exit(3), Nothing, 150000, Threading.Timeout.Infinite)
    ''' <summary>
    ''' These timers stand in for the user. They run on the UI thread, so they also tick inside a
    ''' modal dialog's loop. Dispose disposes all of them.
    ''' </summary>
    Private ReadOnly mTimers As New List(Of Timer)
    Private mLink As ControllerLink
    Private mMaster As A2d_Weight
    ''' <summary>
    ''' Each message box's text is appended here, followed by "|".
    ''' </summary>
    Private mBoxText As String = ""

    Public Sub New()
        Directory.CreateDirectory(mRun)
        ' The current directory and Appldir both point at the run folder, so files the program
        ' opens relative to them stay inside it. The globals below keep values from earlier tests,
        ' so they are reset first.
        Environment.CurrentDirectory = mRun
        Appldir = mRun
        MasterForm_Flag = False : LORRALOR.GlobalConsts.iBaudRateCur = 115200 : sShortPortName_defined_Flag = False
        iFirstRS485Address = 999 : Caption_defined_Flag = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The watchdog and the user timers go first, so no tick acts on forms that are being
        ' disposed.
        mWatchdog.Dispose()
        mTimers.ForEach(Sub(t) t.Dispose())
        MasterForm_Flag = True
        If LORRALOR.GlobalConsts.m_CommPort IsNot Nothing Then LORRALOR.GlobalConsts.m_CommPort.Close()
        ' Disposing a form removes it from OpenForms, so the loop works on a copy.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
        If mMaster IsNot Nothing Then mMaster.Dispose()
        If F_SEL_RS485Address IsNot Nothing Then F_SEL_RS485Address.Dispose()
        iFirstRS485Address = 999 : iPrev_RS485Address = 0   ' the addresses of job 10 stay here
        If mLink IsNot Nothing Then mLink.Dispose()
        Environment.CurrentDirectory = mOldDir
        ' Deleting the parent of "bin" removes the run folder and everything the program wrote
        ' beside it.
        Directory.Delete(Path.GetDirectoryName(mRun), True)
    End Sub

    ''' <summary>The start as OnCreateMainForm makes it, on the remembered port unless asked.</summary>
    Private Sub Start_Program(ByVal bDialog As Boolean, ByVal ParamArray loadLines() As String)
        ' The plain link on COM3 is made only if the test has not set one up already; Job10 makes
        ' its own bus link first.
        If mLink Is Nothing Then mLink = New ControllerLink(3)
        Load(loadLines)
        ' Saving the port to the config lets the program open it without the port dialog. Job1
        ' passes True and picks the port in the dialog instead.
        If Not bDialog Then PortDialogTests.SaveConfig(mLink.PortName, 115200)
        mMaster = New A2d_Weight
        Master_M_Form = mMaster
        zast = New frmWelcome
        LORRALOR.GlobalConsts.F_SEL_PRT = New frmInitLCICPort
        ' An address window or a "scan stopped" flag left from an earlier test would otherwise be
        ' reused.
        F_SEL_RS485Address = Nothing : Flag_UserStoppedAddressScanning = False
        mMaster.Show()
        ' Idle means either the static mode is reported, or status 7 with Start enabled.
        Assert.True(Wait(Function() CStr(M("sFlag_DynamicOrStatic_Mode")) = "(Static)" OrElse (Status() = 7 AndAlso mMaster.btnStart.Enabled)), "idle in the weighing mode")
    End Sub

    ''' <summary>Writes the load file whole (a rename), so the stand-in never reads half of it.</summary>
    Private Sub Load(ByVal ParamArray lines() As String)
        ' Each line is one channel's A/D count, where 100 counts is 1 kg above 100000. For
        ' example, "101500" is 15 kg. File.Replace needs the target to exist, and ControllerLink's
        ' constructor has already created it empty.
        File.WriteAllLines(mLink.LoadFile & ".new", lines)
        File.Replace(mLink.LoadFile & ".new", mLink.LoadFile, Nothing)
    End Sub

    ''' <summary>
    ''' A property of that name is tried first, then a field. If neither exists, GetField returns
    ''' Nothing and the call throws.
    ''' </summary>
    Private Function M(ByVal name As String) As Object
        Dim p As PropertyInfo = GetType(A2d_Weight).GetProperty(name, F)
        If p IsNot Nothing Then Return p.GetValue(mMaster)
        Return GetType(A2d_Weight).GetField(name, F).GetValue(mMaster)
    End Function

    ''' <summary>
    ''' Only fields can be set this way, not properties.
    ''' </summary>
    Private Sub SetM(ByVal name As String, ByVal value As Object)
        GetType(A2d_Weight).GetField(name, F).SetValue(mMaster, value)
    End Sub

    Private Function Status() As Integer
        Return M("iFlag_Truck_Status")
    End Function

    Private Function Axles() As Integer
        Return M("NewAxleCounter")
    End Function

    ''' <summary>
    ''' The named field holds an array of controls, and this returns the Text of element i. Rows
    ''' start at 1 in every use here.
    ''' </summary>
    Private Function Row(ByVal sArray As String, ByVal i As Integer) As String
        Return CType(M(sArray), Object())(i).Text
    End Function

    ''' <summary>
    ''' The loop pumps messages with DoEvents, so the program's timers and port handlers, and the
    ''' tests' own timers, run on this thread while it waits. The last check decides the result, so
    ''' a condition met right at the deadline still counts.
    ''' </summary>
    Private Shared Function Wait(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 20000) As Boolean
        Dim t As Date = Now.AddMilliseconds(ms)
        While Not cond() AndAlso Now < t
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Return cond()
    End Function

    ''' <summary>
    ''' Runs the message loop for ms milliseconds; the condition is never met.
    ''' </summary>
    Private Shared Sub Pump(ByVal ms As Integer)
        Wait(Function() False, ms)
    End Sub

    ''' <summary>
    ''' Calls the protected On... method directly, as a real event would. No visible window or real
    ''' mouse is needed.
    ''' </summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal sOn As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(sOn, F).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Unlike PerformClick, which only buttons have, this works on any control, such as the port
    ''' list in Job1.
    ''' </summary>
    Private Shared Sub Click(ByVal c As Control)
        Raise(c, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>Stop acts only with the mouse over it.</summary>
    Private Sub ClickStop()
        ' A mouse move at (5,5) on Stop comes first, because Stop acts only while the mouse is
        ' over it.
        Raise(mMaster.btnStop, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
        Click(mMaster.btnStop)
    End Sub

    Private Sub Key(ByVal k As Keys)
        ' Every shortcut is sent with Control held, so Key(Keys.S) is Ctrl+S, raised on the main
        ' window.
        Raise(mMaster, "OnKeyDown", New KeyEventArgs(Keys.Control Or k))
    End Sub

    ''' <summary>Answers every message box from now on with the button sButton; their texts go to mBoxText.</summary>
    Private Sub Answer(ByVal sButton As String)
        ' Every 100 ms, message boxes are found by their type name. Their private text is
        ' collected, and the button whose text, without "&", is sButton gets clicked. The timer
        ' lives until Dispose, so later boxes are answered too. It must be started before the
        ' action that shows a modal box, because that action does not return until the box closes.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' Clicking a button closes its box and changes OpenForms, hence the
                               ' copy.
                               For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                                   mBoxText &= CStr(box.GetType().GetField("msgbox_text", F).GetValue(box)) & "|"
                                   box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick()
                               Next
                           End Sub
        mTimers.Add(t)
        t.Start()
    End Sub

    Private Function Summary() As FrmTruckSummary
        Return M("Frm_TruckSummary")
    End Function

    ''' <summary>Start, one axle from the controller's simulator (Ctrl+S: 500 kg left and right), the ID, Stop after 5 s.</summary>
    Private Sub Weigh_A_Simulated_Car(ByVal sID As String)
        Click(mMaster.btnStart)
        ' Status 15 is the hunting state that Job3 checks against the "HUNTING" label.
        Assert.True(Wait(Function() Status() = 15))
        Key(Keys.S)
        Assert.True(Wait(Function() Axles() = 1))
        mMaster.txtTruckID.Text = sID
        ' 5200 ms is just past the 5 s that Stop needs after the last axle.
        Pump(5200)
        ClickStop()
        ' Status 7 after Stop is the idle state that Job3 checks against "IDLE".
        Assert.True(Wait(Function() Summary().Visible AndAlso Status() = 7))
    End Sub

    <Fact>
    Public Sub Job1_start_port_check_parameters_and_both_scales()
        ' The timer waits for the port dialog, then stops itself so it acts once. It picks the
        ' entry in the form ControllerLink's PortName uses, and a click on the list confirms the
        ' choice.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               If LORRALOR.GlobalConsts.F_SEL_PRT Is Nothing OrElse Not LORRALOR.GlobalConsts.F_SEL_PRT.Visible Then Exit Sub
                               t.Stop()
                               With LORRALOR.GlobalConsts.F_SEL_PRT.Port_LIST
                                   .SelectedIndex = .FindStringExact("USB Serial Port (COM3)")
                                   Click(LORRALOR.GlobalConsts.F_SEL_PRT.Port_LIST)
                               End With
                           End Sub
        mTimers.Add(t)
        t.Start()
        ' 101500 and 101000 counts are 15 kg on the left and 10 kg on the right.
        Start_Program(True, "101500", "101000")
        Assert.Equal("LCIC-4CH-CAR-HUNTER-V1.06, Controller-Version V3.128", mMaster.Text)
        Assert.Equal("USB port COM3", mMaster.LbLShortPortName.Text)
        Assert.Null(F_SEL_RS485Address)   ' a USB port: no address scan
        Assert.Equal({"Left Scale", "Right Scale"}, {CType(M("GrScaleLR"), Object())(1).Text, CType(M("GrScaleLR"), Object())(2).Text})
        Assert.True(Wait(Function() Row("DLedCurWgtLR", 1) = " 15" AndAlso Row("DLedCurWgtLR", 2) = " 10"))
        Assert.Equal("kg", mMaster.Cbx_Unit.Text)
        Assert.Equal(20.0F, CType(M("fWimThresholdForCh"), Single())(1))
        Assert.Equal(" km/h", M("sSpeed_Unit_xxxh"))
        Assert.Equal("(Dynamic)", M("sFlag_DynamicOrStatic_Mode"))
        Assert.True(mMaster.Height > mMaster.Gr_In_Out.Top + mMaster.Gr_In_Out.Height, "the inputs and outputs show")
    End Sub

    <Fact>
    Public Sub Job2_zero_a_scale_by_hand_and_to_its_calibration_zero()
        Start_Program(False, "101500", "101000")
        Dim btnManual As Button = CType(M("btnZeroManualLR"), Object())(1), btnCalib As Button = CType(M("btnZeroCalibLR"), Object())(1)
        ' The button stays disabled while the controller zeroes. The left scale then reads 0, and
        ' the right one is untouched.
        Click(btnManual)
        Assert.False(btnManual.Enabled)
        Assert.True(Wait(Function() Row("DLedCurWgtLR", 1) = " 0" AndAlso btnManual.Enabled))
        Assert.Equal(" 10", Row("DLedCurWgtLR", 2))
        Click(btnCalib)
        ' The calibration zero brings back the reading against 100000 counts, 15 kg. The marker
        ' picture moves under the button that was used.
        Assert.True(Wait(Function() Row("DLedCurWgtLR", 1) = " 15" AndAlso btnCalib.Enabled))
        Assert.Equal(mMaster.getLeftArrayForPict(btnCalib), CType(M("picZeroFromLR"), Object())(1).Left)
    End Sub

    <Fact>
    Public Sub Job3_a_car_in_dynamic_mode_with_the_5_second_stop_rule()
        Start_Program(False, "100000", "100000")
        Click(mMaster.btnStart)
        Assert.True(Wait(Function() Status() = 15))
        Assert.Equal("HUNTING", mMaster.LbLStatus.Text)
        ' Each axle raises the loads for 1.5 s, then drops them back to 100000. n is taken before
        ' the load changes, so the wait sees the new axle. 150000 and 140000 counts give 500 and
        ' 400 kg, that is 500/900 = 56 % and 44 %. The second axle is 300 and 200 kg, 60 % and 40
        ' %. The Total is 800 and 600 of 1400, 57 % and 43 %.
        For Each a In {({"150000", "140000"}), ({"130000", "120000"})}
            Dim n As Integer = Axles() + 1
            Load(a)
            Pump(1500)
            Load("100000", "100000")
            Assert.True(Wait(Function() Axles() = n))
        Next
        mMaster.txtTruckID.Text = "CAR-3"
        ' A Stop right after the last axle is refused. After 5.2 s the second Stop goes through.
        ClickStop()
        Assert.Equal(cRejected, mMaster.LbLErrorMessage.Text)
        Pump(5200)
        ClickStop()
        Assert.True(Wait(Function() Summary().Visible AndAlso Status() = 7))
        Assert.Equal({"      500 /  56 ", "      400 /  44 ", "      300 /  60 ", "      200 /  40 ", "Total", "      800 /  57 ", "      600 /  43 "},
                     {Row("LbLAxleLeft2", 1), Row("LbLAxleRight", 1), Row("LbLAxleLeft2", 2), Row("LbLAxleRight", 2), Row("LbLAxleSerNumLR", 3), Row("LbLAxleLeft2", 3), Row("LbLAxleRight", 3)})
        Dim sSpeed() As String = M("fAxleSpeedLAverR")
        Assert.True(CSng(sSpeed(1)) > 0 AndAlso CSng(sSpeed(2)) > 0)
        ' The Total row's speed is the mean of the two axle speeds, to one decimal place.
        Assert.Equal((CSng(sSpeed(1)) + CSng(sSpeed(2))) / 2, CSng(sSpeed(3)), 1)
        Assert.Equal({"Car Summary (Dynamic, 2-axle)", "CAR-3", "1400", "57", "43"},
                     {Summary().LbLTrSumName.Text, Summary().LbLTrSumID.Text, Summary().LbLTrSumWeight.Text.Trim, Summary().LbLTrSumLeft.Text, Summary().LbLTrSumRight.Text})
        Assert.True(CSng(Summary().LbLTrSumSpeed.Text) > 0)
        Assert.Equal("IDLE", mMaster.LbLStatus.Text)
    End Sub

    ''' <summary>Static mode (input 7 on): each axle's A/D counts (left, right) on both scales, ACCEPT, scales empty again; the ID, STOP.</summary>
    Private Sub Weigh_A_Static_Car(ByVal sID As String, ByVal ParamArray counts() As Integer)
        Load("100000", "100000", "", "", "01000000")
        Assert.True(Wait(Function() CStr(M("sFlag_DynamicOrStatic_Mode")) = "(Static)"))
        Assert.Equal("ACCEPT", mMaster.btnStart.Text)
        ' counts holds left and right pairs, one pair per axle.
        For a = 1 To counts.Length \ 2
            Dim n As Integer = a
            Load(CStr(counts(2 * a - 2)), CStr(counts(2 * a - 1)), "", "", "01000000")
            ' For each axle, the counts are loaded and the program waits until ACCEPT is enabled
            ' and iLastWgtCode is 3. After the click it waits for main LED code 75 and the new
            ' axle. With the scales empty again it waits for LED 0 and Stop enabled, before the
            ' next axle.
            Assert.True(Wait(Function() mMaster.btnStart.Enabled AndAlso M("iLastWgtCode") = 3))
            Click(mMaster.btnStart)
            Assert.True(Wait(Function() M("iFlag_Main_LED") = 75 AndAlso Axles() = n), "axle " & n & " accepted and read")
            Load("100000", "100000", "", "", "01000000")
            Assert.True(Wait(Function() M("iFlag_Main_LED") = 0 AndAlso mMaster.btnStop.Enabled))
        Next
        mMaster.txtTruckID.Text = sID
        ClickStop()
        Assert.True(Wait(Function() Summary().Visible))
    End Sub

    ''' <summary>The last car as shown: each row's number, left and right, then the summary's heading, ID, weight, left % and right %.</summary>
    Private Function Shown() As String()
        ' Axles() counts the Total row too, as the expected arrays show, so the loop ends on it.
        Dim s As New List(Of String)
        For i = 1 To Axles()
            s.Add(Row("LbLAxleSerNumLR", i).Trim & " " & Row("LbLAxleLeft2", i).Trim & " " & Row("LbLAxleRight", i).Trim)
        Next
        s.AddRange({Summary().LbLTrSumName.Text, Summary().LbLTrSumID.Text, Summary().LbLTrSumWeight.Text.Trim, Summary().LbLTrSumLeft.Text, Summary().LbLTrSumRight.Text})
        Return s.ToArray()
    End Function

    <Fact>
    Public Sub Job4_static_and_dynamic_cars_in_any_order_show_their_own_axles()
        Start_Program(False, "100000", "100000")
        Weigh_A_Static_Car("ST-1", 150000, 140000, 130000, 120000)
        ' ST-1 has the same counts as Job3, so it gets the same figures. ST-2, with 250 and 350
        ' kg, gets 250/600 = 42 %. It shows just one axle after a two-axle car, so no earlier rows
        ' linger.
        Assert.Equal({"1 500 /  56 400 /  44", "2 300 /  60 200 /  40", "Total 800 /  57 600 /  43", "Car Summary (Static, 2-axle)", "ST-1", "1400", "57", "43"}, Shown())
        Weigh_A_Static_Car("ST-2", 125000, 135000)
        Assert.Equal({"1 250 /  42 350 /  58", "Total 250 /  42 350 /  58", "Car Summary (Static, 1-axle)", "ST-2", "600", "42", "58"}, Shown())
        ' With all inputs off, the program goes back to the dynamic mode.
        Load("100000", "100000", "", "", "00000000")
        Assert.True(Wait(Function() CStr(M("sFlag_DynamicOrStatic_Mode")) = "(Dynamic)" AndAlso Status() = 7))
        Weigh_A_Simulated_Car("DY-3")
        Assert.Equal({"1 500 /  50 500 /  50", "Total 500 /  50 500 /  50", "Car Summary (Dynamic, 1-axle)", "DY-3", "1000", "50", "50"}, Shown())
        ' ST-4's third axle is 100 and 200 kg, 33 % and 67 %. Its total is 700 of 1300 = 54 %.
        Weigh_A_Static_Car("ST-4", 140000, 110000, 120000, 130000, 110000, 120000)
        Assert.Equal({"1 400 /  80 100 /  20", "2 200 /  40 300 /  60", "3 100 /  33 200 /  67", "Total 700 /  54 600 /  46", "Car Summary (Static, 3-axle)", "ST-4", "1300", "54", "46"}, Shown())
    End Sub

    <Fact>
    Public Sub Job5_Stop_without_a_car_ID_is_refused()
        Start_Program(False, "100000", "100000")
        Click(mMaster.btnStart)
        Assert.True(Wait(Function() Status() = 15))
        Key(Keys.S)
        Assert.True(Wait(Function() Axles() = 1))
        ' The ID field stays disabled while hunting, until a Stop without an ID opens it.
        Assert.False(mMaster.txtTruckID.Enabled)
        ' Answer starts before the Stop, because the box is modal and ClickStop returns only once
        ' it is closed.
        Answer("OK")
        ClickStop()
        Assert.Equal("Missing Car ID." & vbCrLf & vbCrLf & "Please specify the Car ID, then re-click 'STOP'.|", mBoxText)
        Assert.True(mMaster.txtTruckID.Enabled)
        Assert.Equal(Color.Yellow, mMaster.txtTruckID.BackColor)
        mMaster.txtTruckID.Text = "ID-5"
        ' Typing an ID turns the field from yellow back to white.
        Assert.Equal(Color.White, mMaster.txtTruckID.BackColor)
        Pump(5200)
        ' Even after the 5 s, the program keeps hunting until Stop is clicked.
        Assert.Equal(15, Status())
        ClickStop()
        Assert.True(Wait(Function() Summary().Visible))
        Assert.Equal("ID-5", Summary().LbLTrSumID.Text)
    End Sub

    <Fact>
    Public Sub Job6_save_the_car_record_and_print_its_report_through_the_preview()
        Dim sPdf As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim iPdfs As Integer = If(Directory.Exists(sPdf), Directory.GetFiles(sPdf, "*.pdf").Length, 0)
        Start_Program(False, "100000", "100000")
        Weigh_A_Simulated_Car("REC-6")
        Click(Summary().btnSaveData)
        Assert.False(Summary().btnSaveData.Enabled)
        ' The record is one tab-separated line. Fields 1 and 5 are not checked.
        Dim sRecord() As String = File.ReadAllLines("..\MonitorData\Car_Records.txt").Single().Split(vbTab)
        Assert.Equal({"REC-6", "1000", "50", "50", "Car Summary (Dynamic, 1-axle)"}, {sRecord(0), sRecord(2), sRecord(3), sRecord(4), sRecord(6)})
        Click(Summary().btnPrintReport)
        Dim report As FrmPrintReport = Application.OpenForms.OfType(Of FrmPrintReport)().Single()
        ' The report's Tag is its slot in openPrintReports, and the slot holds the car ID. After
        ' closing, slot 0 is "".
        Assert.Equal("REC-6", openPrintReports(CInt(report.Tag)))
        Assert.Contains("Car ID: REC-6", report.txtResults.Text)
        Assert.Contains("   1      500 /  50       500 /  50       1000", report.txtResults.Text)
        ' The user prints from the preview: a mouse click (xdotool) on its print button, the first on its toolbar.
        Dim sOld() As String = If(Directory.Exists(sPdf), Directory.GetFiles(sPdf, "*.pdf"), {})
        Dim sNew As String = Nothing
        ' btnPrint opens the preview modally, so this timer does the work inside the preview's
        ' loop. It stops itself and pumps 700 ms so the toolbar is drawn. Then it clicks the real
        ' mouse 8 px inside the first button. It waits up to 30 s for a PDF that is not in sOld
        ' and holds the car ID. Closing the preview lets Click(report.btnPrint) return.
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               Dim dlg As PrintPreviewDialog = Application.OpenForms.OfType(Of PrintPreviewDialog)().FirstOrDefault()
                               If dlg Is Nothing Then Exit Sub
                               t.Stop()
                               Pump(700)
                               Dim bar As ToolBar = dlg.Controls.OfType(Of ToolBar)().Single()
                               Dim p As Point = bar.PointToScreen(bar.Buttons(0).Rectangle.Location + New Size(8, 8))
                               Process.Start("xdotool", "mousemove " & p.X & " " & p.Y & " click 1").WaitForExit()
                               Wait(Function()
                                        sNew = If(Directory.Exists(sPdf), Directory.GetFiles(sPdf, "*.pdf").Except(sOld).FirstOrDefault(Function(f) PdfText(f).Contains("Car ID: REC-6")), Nothing)
                                        Return sNew IsNot Nothing
                                    End Function, 30000)
                               dlg.Close()
                           End Sub
        mTimers.Add(t)
        t.Start()
        Click(report.btnPrint)
        Assert.True(sNew IsNot Nothing, "a PDF of the report from the cups-pdf printer")
        Assert.Contains("Total weight: 1000 kg", PdfText(sNew))
        Assert.Contains("500 / 50", PdfText(sNew))
        File.Delete(sNew)
        Click(report.btnCloseReport)
        Assert.Equal("", openPrintReports(0))
    End Sub

    Private Shared Function PdfText(ByVal sFile As String) As String
        ' "-" sends the text to standard output, which is read whole.
        Dim info As New ProcessStartInfo("pdftotext", """" & sFile & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(info)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub Job7_the_switches_set_the_controller_outputs()
        Start_Program(False, "100000", "100000")
        ' The third output switch sets the third character from the right of the output string.
        ' While that output is on, the switch reads unchecked with a red LED; with it off, it
        ' reads checked with a green one.
        Dim sw As LanroBex.LanroBex = CType(M("swtOutput"), Object())(3)
        Click(sw)
        ' The switch is disabled until the controller's answer arrives.
        Assert.True(Wait(Function() CStr(M("Cur__Output_Status_String")) = "00000100" AndAlso sw.Enabled))
        Assert.False(sw.Checked)
        Assert.Equal(Color.Red, sw.ActiveLedColor)
        Click(sw)
        Assert.True(Wait(Function() CStr(M("Cur__Output_Status_String")) = "00000000" AndAlso sw.Enabled))
        Assert.True(sw.Checked)
        Assert.Equal(Color.Green, sw.ActiveLedColor)
    End Sub

    <Fact>
    Public Sub Job8_scroll_the_controllers_display_and_show_the_summary_again()
        Start_Program(False, "100000", "100000")
        Weigh_A_Simulated_Car("LED-8")
        Assert.True(mMaster.btnLED.Visible AndAlso mMaster.btnLED.Enabled)
        ' The LED button stays disabled until the controller echoes the scroll.
        Click(mMaster.btnLED)
        Assert.False(mMaster.btnLED.Enabled)
        Assert.True(Wait(Function() mMaster.btnLED.Enabled), "the controller echoed the scroll")
        Summary().Close()
        Assert.False(Summary().Visible)
        Click(mMaster.btnShowTruckSummary)
        Assert.True(Summary().Visible)
        Assert.Equal("LED-8", Summary().LbLTrSumID.Text)
    End Sub

    <Fact>
    Public Sub Job9_suspend_and_resume_the_link()
        Start_Program(False, "100000", "100000")
        Assert.False(mMaster.btnSuspendResume.Visible)
        Key(Keys.I)
        Assert.True(mMaster.btnSuspendResume.Visible)
        Click(mMaster.btnSuspendResume)
        Assert.Equal("Resume", mMaster.btnSuspendResume.Text)
        ' The first 600 ms let replies already on the way arrive. After that the counter must hold
        ' still while the link is suspended.
        Pump(600)
        Dim sCount As String = mMaster.LbLCounterD.Text
        Pump(1500)
        Assert.Equal(sCount, mMaster.LbLCounterD.Text)
        Click(mMaster.btnSuspendResume)
        Assert.Equal("Suspend", mMaster.btnSuspendResume.Text)
        ' After resuming, the counter has to grow by more than one.
        Assert.True(Wait(Function() CInt(mMaster.LbLCounterD.Text) > CInt(sCount) + 1))
        Key(Keys.I)
        Assert.False(mMaster.btnSuspendResume.Visible)
    End Sub

    <Fact>
    Public Sub Job10_the_scan_finds_the_cards_and_the_right_click_menu_switches_between_them()
        ' A bus link with cards 3 and 7 is made before Start_Program, so no plain link is made.
        ' The address window user lets the scan finish.
        mLink = New ControllerLink(3, "--bus", "3,7")
        mTimers.Add(ControllerLink.Address_Window_User())
        Start_Program(False)
        Assert.Equal({"3", "7"}, F_SEL_RS485Address.LstbxRS485AddressAuto.Items.Cast(Of String)().ToArray())
        Dim items() As MenuItem = mMaster.ContextMenu.MenuItems.Cast(Of MenuItem)().ToArray()
        Assert.Equal({"RS485->3", "RS485->7"}, items.Select(Function(i) i.Text).ToArray())
        ' The card in use is checked and disabled in the menu, so it cannot be picked again.
        Assert.True(items(0).Checked And Not items(0).Enabled)
        ' Each card file holds 100000 + 100 × a counts, so card 3 reads 3 kg.
        Assert.True(Wait(Function() Row("DLedCurWgtLR", 1).Trim() = "3"))   ' card a weighs a kg
        items(1).PerformClick()
        Assert.Equal("Current Reading (RS485 address = 7)", mMaster.GrCurrentReading.Text)
        Assert.True(items(1).Checked And items(0).Enabled)
        ' The controller at the new address is put into the weighing mode and weighs.
        Assert.True(Wait(Function() Status() = 7 And Row("DLedCurWgtLR", 1).Trim() = "7"))
        ' Card 3 leaves the bus: picking it names it, and card 7 stays in use.
        File.Delete(mLink.CardFile(3))
        ' The box names the missing address. The program keeps card 7 as the first address and
        ' leaves it checked.
        Answer("OK")
        items(0).PerformClick()
        Assert.StartsWith("No response from address 3", mBoxText)
        Assert.Equal(7, iFirstRS485Address)
        Assert.True(items(1).Checked And Not items(0).Checked)
    End Sub

    <Fact>
    Public Sub Job11_the_simulator_window_writes_reads_and_triggers_axles()
        Start_Program(False, "100000", "100000")
        Dim sim As FrmSimulator = M("Frm_Simulator")
        Assert.False(sim.Visible)
        ' Ctrl+Q shows the simulator window.
        Key(Keys.Q)
        Assert.True(sim.Visible)
        Assert.Equal({"500", "500", "100"}, {sim.txtLeft_Weight.Text, sim.txtRight_Weight.Text, sim.txtLeftLeftTimeMs.Text})
        sim.txtLeft_Weight.Text = "700"
        sim.txtRight_Weight.Text = "600"
        sim.txtLeftMidTimeMs.Text = "300"
        ' Saving writes the values to the board and reads them back. The main window's fields then
        ' hold 700 and 600.
        sim.btmSaveToBoard.PerformClick()
        Assert.Equal({"700", "600", "300"}, {sim.txtLeft_Weight.Text, sim.txtRight_Weight.Text, sim.txtLeftMidTimeMs.Text})
        Assert.Equal({700.0F, 600.0F}, {CSng(M("fLeft_Weight")), CSng(M("fRight_Weight"))})
        sim.Close()
        Assert.False(sim.Visible)
        Click(mMaster.btnStart)
        Assert.True(Wait(Function() Status() = 15))
        Key(Keys.S)
        Assert.True(Wait(Function() Axles() = 1))
        ' Ctrl+S triggers one axle, and Ctrl+L then Ctrl+R give a second. The second axle is 700
        ' and 600 kg, and 700/1300 = 54 %.
        Key(Keys.L)
        Key(Keys.R)
        Assert.True(Wait(Function() Axles() = 2))
        Assert.Equal({"      700 /  54 ", "      600 /  46 "}, {Row("LbLAxleLeft2", 2), Row("LbLAxleRight", 2)})
    End Sub

    ''' <summary>Exit ends the process, so a second test run does it and this one watches.</summary>
    <Fact>
    Public Sub Job12_exit_asks_first()
        ' The child runs Exit_child in a second process with DRALARIX_EXIT set to 1, and mRun as
        ' its TMPDIR.
        Dim sOut As String = ControllerLink.RunEndingChild("Tests.CarHunterTests.Exit_child", "DRALARIX_EXIT", "1", mRun)
        Assert.Contains("still running after No", sOut)
        ' Both texts appear: the box answered No, then the box answered Yes, which t2 prints while
        ' it waits.
        Assert.Contains("Are you sure you want to exit from LCIC-4CH-CAR-HUNTER?|Are you sure", sOut)
    End Sub

    <Fact>
    Public Sub Exit_child()
        ' In a normal run the variable is unset, and this test does nothing.
        If Environment.GetEnvironmentVariable("DRALARIX_EXIT") <> "1" Then Exit Sub
        Start_Program(False, "100000", "100000")
        ' The process ends inside PerformClick, so Dispose never runs. The link has to be disposed
        ' on exit instead.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() mLink.Dispose()   ' the stand-in goes with the program
        Answer("No")
        mMaster.MenuExit.PerformClick()
        Assert.True(mMaster.Visible)
        Console.WriteLine("still running after No")
        ' The "No" timer is stopped, or it would answer the next box No as well.
        mTimers.ForEach(Sub(t) t.Stop())
        Answer("Yes")
        Dim t2 As New Timer With {.Interval = 50}
        AddHandler t2.Tick, Sub() Console.WriteLine(mBoxText)
        mTimers.Add(t2)
        t2.Start()
        ' With Yes answered, this call ends the process. RunEndingChild checks exit code 0 and
        ' that xunit's summary never printed.
        mMaster.MenuExit.PerformClick()
    End Sub

    ''' <summary>A bare main window (not shown) for the rules: rows in kg to 0.01, speeds to 0.1.</summary>
    Private Sub Bare_Window()
        ' The rule methods read the formats and the summary form, so these are set on a window
        ' that is never shown.
        mMaster = New A2d_Weight
        Master_M_Form = mMaster
        SetM("Resolution_Format", "0.00")
        SetM("Speed_Format", "0.0")
        SetM("Frm_TruckSummary", New FrmTruckSummary)
    End Sub

    <Fact>
    Public Sub Axle_rows_the_total_row_and_the_left_right_percentages()
        Bare_Window()
        mMaster.CreateNewAxle("")
        ' Axle 1 is 3.73 and 4.27 kg, 8.00 in all, so 3.73/8 = 47 % and 53 %. Its speed is 10.0.
        mMaster.Do_LeftWgt_RightWgt_Err_Help(1, 3.73, 4.27, 10, 0)
        mMaster.CreateNewAxle("")
        mMaster.Do_LeftWgt_RightWgt_Err_Help(2, 50, 50, 20, 5)
        mMaster.CreateNewAxle("Total")
        mMaster.Do_Truck_ShortSummary()
        ' The Total row adds the axles: 53.73 and 54.27 of 108.00, 50 % each. Its speed is the
        ' mean, (10 + 20)/2 = 15.0.
        Assert.Equal({"     3.73 /  47 ", "     4.27 /  53 ", "      8.00", "   10.0"}, {Row("LbLAxleLeft2", 1), Row("LbLAxleRight", 1), CType(M("fAxleWeightLplusR"), String())(1), CType(M("fAxleSpeedLAverR"), String())(1)})
        Assert.Equal({"Total", "    53.73 /  50 ", "    54.27 /  50 ", "333 "}, {Row("LbLAxleSerNumLR", 3), Row("LbLAxleLeft2", 3), Row("LbLAxleRight", 3), Row("LbLAxleErrorLR", 3)})
        Assert.Equal("    108.00", CType(M("fAxleWeightLplusR"), String())(3))
        Assert.Equal("    15.0", CType(M("fAxleSpeedLAverR"), String())(3))   ' the mean of the axle speeds
        Assert.StartsWith("Total axle weight = 108.00 ", CType(M("toolTipAxleHelpLR1"), String())(3))
    End Sub

    <Fact>
    Public Sub The_car_ID_check()
        Bare_Window()
        ' With no axle, no ID is needed. Once there is an axle, "None" and "" are both refused,
        ' each with a box, which gives two "|" in mBoxText.
        Assert.Equal("", mMaster.IsTruckIdValid("None"))   ' no axle yet: no ID needed
        mMaster.CreateNewAxle("")
        Assert.Equal("", mMaster.IsTruckIdValid("A-1"))
        Answer("OK")
        Assert.Equal("Please specify the Car ID, then re-click 'STOP'.", mMaster.IsTruckIdValid("None"))
        Assert.Equal("Please specify the Car ID, then re-click 'STOP'.", mMaster.IsTruckIdValid(""))
        Assert.Equal(2, mBoxText.Split("|"c).Length - 1)
    End Sub

    <Theory>
    <InlineData(2600, True)>
    <InlineData(3500, True)>
    <InlineData(3116, True)>
    <InlineData(3100, False)>
    <InlineData(1219, False)>
    <InlineData(8310, True)>
    Public Sub The_firmware_version_check(ByVal iVersion As Integer, ByVal bAccepted As Boolean)
        Bare_Window()
        ' Only the accepted or refused result for each version is checked.
        Assert.Equal(bAccepted, mMaster.Get_Flag_Version_APPL(iVersion))
    End Sub

    <Fact>
    Public Sub Stop_is_refused_within_5_seconds_of_the_last_axle()
        Bare_Window()
        SetM("sFlag_DynamicOrStatic_Mode", "(Dynamic)")
        mMaster.txtTruckID.Text = "A-1"
        ' GetTickCount_Ext is in milliseconds. A last axle 4500 ms ago is refused, and one 5100 ms
        ' ago lets Stop go through.
        SetM("StartTimeOfLastAxle", mMaster.GetTickCount_Ext() - 4500)
        ClickStop()
        Assert.Equal(cRejected, mMaster.LbLErrorMessage.Text)
        Assert.False(CBool(M("Flag_Do_Stop_TruckDynamic")))
        SetM("StartTimeOfLastAxle", mMaster.GetTickCount_Ext() - 5100)
        ClickStop()
        Assert.True(CBool(M("Flag_Do_Stop_TruckDynamic")))
    End Sub

End Class
