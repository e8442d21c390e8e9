Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit
Imports LORRALOR

''' <summary>
''' Jobs: the data logger started as My.Application starts it, on the port remembered in
''' "..\LastPortConfig.txt", with the controller stand-in behind COM3 in a run folder of its own
''' (the current folder and Appldir); plus the rules the jobs rest on. No path here reaches a
''' message box.
''' </summary>
<Collection("PortDialog")>
Public Class DataLoggerTests
    Implements IDisposable

    Private ReadOnly mOldDir As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Dispose deletes the parent of this "bin" folder, the GUID-named folder, so anything the
    ''' program writes one level above the run folder is removed with it.
    ''' </summary>
    Private ReadOnly mRun As String = Path.Combine(Path.GetTempPath(), "datalogger" & Guid.NewGuid().ToString("N"), "bin")
    ''' <summary>
    ''' One-shot timer: if a test hangs for 90 seconds the whole process exits with code 3 instead
    ''' of blocking the run; Dispose stops it first.
    ''' </summary>
    Private ReadOnly mWatchdog As New Threading.Timer(Sub(o) Environment.Exit(3), Nothing, 90000, Threading.Timeout.Infinite)
    Private mLink As ControllerLink

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own run folder and freshly
    ''' reset module-level state.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mRun)
        Environment.CurrentDirectory = mRun
        Appldir = mRun
        MasterForm_Flag = False : iBaudRateCur = 115200 : sShortPortName_defined_Flag = False : iFirstRS485Address = 999
        ' A fresh master form, so the theories that use Master_M_Form directly have one without
        ' going through Start_Program.
        Master_M_Form = New FrmDataLogger
    End Sub

    ''' <summary>
    ''' Order matters: the watchdog goes first so it cannot fire during cleanup, the port is closed
    ''' before the link behind it is disposed, and the current directory is restored before the run
    ''' folder is deleted so that folder is no longer in use.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mWatchdog.Dispose()
        Close_Program()
        If mLink IsNot Nothing Then mLink.Dispose()
        Environment.CurrentDirectory = mOldDir
        Directory.Delete(Path.GetDirectoryName(mRun), True)
    End Sub

    ''' <summary>The program's start on COM3 with a load of counts A/D (100 counts = 1 kg from 100000).</summary>
    Private Function Start_Program(ByVal counts As Integer) As FrmDataLogger
        ' The summary's scale makes 105000 counts 50 kg, 104000 counts 40 kg and 110000 counts 100
        ' kg.
        If mLink Is Nothing Then mLink = New ControllerLink(3)
        mLink.SetLoad(counts)
        MasterForm_Flag = False
        ' The previous master form is disposed before PortDialogTests.NewProgram builds the new
        ' one from the saved port setting.
        Master_M_Form.Dispose()
        PortDialogTests.SaveConfig("USB Serial Port (COM3)", 115200)
        Dim master As FrmDataLogger = PortDialogTests.NewProgram()
        master.Show()
        Return master
    End Function

    Private Shared Sub Close_Program()
        MasterForm_Flag = True
        If m_CommPort IsNot Nothing Then m_CommPort.Close()
        ' ToArray takes a snapshot because disposing a form removes it from OpenForms, which would
        ' change the collection during enumeration.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
        ' Disposed separately because the master may never have been shown, as with the one made
        ' in the constructor, and would then not be in OpenForms.
        Master_M_Form.Dispose()
    End Sub

    ''' <summary>
    ''' Raises the Click event by invoking the protected OnClick, for controls that are clicked here
    ''' without PerformClick.
    ''' </summary>
    Private Shared Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Single throws unless exactly one form of that type is open, so each lookup also asserts that
    ''' one window opened.
    ''' </summary>
    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>
    ''' Reads the oscilloscope's private point list, the plotted trace, from the graph form's
    ''' OscGraph.
    ''' </summary>
    Private Shared Function Trace(ByVal g As frmGraph) As List(Of Double)
        Return GetType(NineRays.Win.Widgets.Oscilloscope).GetField("ray1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(g.OscGraph)
    End Function

    <Fact>
    Public Sub Job1_parameters_are_checked_saved_and_found_after_a_restart()
        Dim master As FrmDataLogger = Start_Program(105000)
        master.MenuDataLoggerParam.PerformClick()
        Dim f As FrmDataLoggerParameters = Opened(Of FrmDataLoggerParameters)()
        ' The parameters menu stays disabled while its form is open and is enabled again after the
        ' form closes.
        Assert.False(master.MenuDataLoggerParam.Enabled)
        f.TxtGraphMaxWgt.Text = "60000"
        ' The error label is set as soon as the text changes, before any save.
        Assert.Equal("Value out of range [1, 50000]", f.LbLErr_Msg.Text)
        f.TxtGraphMaxWgt.Text = "200"
        f.TxtGraphMinWgt.Text = "300"
        Click(f.btnSave2fileDLconfig)
        ' The save is refused, so the master keeps its graph maximum of 100.
        Assert.Equal("(G)Min.:(300) >= (G)Max.: (200)", f.LbLErr_Msg.Text)
        Assert.Equal("100", master.TxtGraphMaxWgt_Text)
        f.TxtGraphMinWgt.Text = "10"
        f.RB_Log_IN.PerformClick()
        Click(f.btnSave2fileDLconfig)
        f.Close()
        Assert.False(f.Visible)
        Assert.True(master.MenuDataLoggerParam.Enabled)
        ' The restart reads DataLoggerParameters.txt back from the run folder; RB_Log_IN comes
        ' back as range 1.
        Close_Program()
        master = Start_Program(105000)
        Assert.Equal({"200", "10", "1"}, {master.TxtGraphMaxWgt_Text, master.TxtGraphMinWgt_Text, CStr(master.iSelectedRange)})
        master.MenuDataLoggerParam.PerformClick()
        f = Opened(Of FrmDataLoggerParameters)()
        Assert.Equal({"200", "10"}, {f.TxtGraphMaxWgt.Text, f.TxtGraphMinWgt.Text})
        Assert.True(f.RB_Log_IN.Checked)
    End Sub

    <Fact>
    Public Sub Job1_a_graph_maximum_out_of_range_in_the_file_stays_refused_beside_a_valid_log_maximum()
        ' The file holds only this one out-of-range key.
        File.WriteAllText(Path.Combine(mRun, "DataLoggerParameters.txt"), "TxtGraphMaxWgt_Text: 60000" & vbCrLf)
        Dim master As FrmDataLogger = Start_Program(105000)
        master.MenuDataLoggerParam.PerformClick()
        Dim f As FrmDataLoggerParameters = Opened(Of FrmDataLoggerParameters)()
        ' Gives the parameters form time to load and check the value from the file.
        Delay(2500)
        Assert.Equal("Value out of range [1, 50000]", f.LbLErr_Msg.Text)
        Assert.False(f.btnSave2fileDLconfig.Enabled)
    End Sub

    <Fact>
    Public Sub Job2_the_weight_is_logged_each_period_and_marked_by_the_rule()
        ' At 0.05 s per sample, two seconds of logging give about 40 lines, hence the accepted 20
        ' to 42 data lines after the header.
        Dim master As FrmDataLogger = Start_Program(105000)
        master.TxtSamplingRate_sec_Text = "0.05"
        master.iSelectedRange = 1
        ' With range 1 (inside) and limits 40..60, 50 kg gets the " <<<" mark and 100 kg does not.
        master.TxtLog_MinWgt_Text = "40"
        master.TxtLog_MaxWgt_Text = "60"
        master.Save_Data_Logger_Parameters()
        master.MenuStartLogging.PerformClick()
        Delay(1000)
        mLink.SetLoad(110000)
        Delay(1000)
        master.MenuStopLogging.PerformClick()
        Dim sLines() As String = File.ReadAllLines(Directory.GetFiles(mRun, "DataLog_*.txt").Single())
        Assert.StartsWith("Data Logger, Controller-Version LCIC-4CH-V3.", sLines(0))
        Assert.InRange(sLines.Length - 1, 20, 42)
        ' The weight is the second tab-separated field of each data line.
        Dim sWeights() As String = sLines.Skip(1).Select(Function(s) s.Split(vbTab)(1)).ToArray()
        Assert.Contains("50 <<<", sWeights)
        Assert.Contains("100", sWeights)
        Assert.DoesNotContain("50", sWeights)
        Assert.DoesNotContain("100 <<<", sWeights)
        Assert.Equal("Not logging, last log: " & Path.GetFileName(Directory.GetFiles(mRun, "DataLog_*.txt").Single()), master.LbLLogState.Text)
    End Sub

    ''' <summary>"Inside" / "Outside" chosen in the parameters while logging (50 kg, range 20..80).</summary>
    <Fact>
    Public Sub Job2_a_rule_chosen_while_logging_marks_from_the_next_sample_on()
        ' The load is 50 kg, which is inside the 20..80 range.
        Dim master As FrmDataLogger = Start_Program(105000)
        master.MenuDataLoggerParam.PerformClick()
        Dim f As FrmDataLoggerParameters = Opened(Of FrmDataLoggerParameters)()
        master.MenuStartLogging.PerformClick()
        For Each rb As RadioButton In {f.RB_Log_IN, f.RB_Log_OUT, f.RB_Log_IN}
            rb.PerformClick()
            Delay(600)
        Next
        master.MenuStopLogging.PerformClick()
        Dim sWeights() As String = File.ReadAllLines(Directory.GetFiles(mRun, "DataLog_*.txt").Single()).Skip(1).Select(Function(s) s.Split(vbTab)(1)).ToArray()
        ' Keeping only values that differ from their predecessor collapses repeated samples,
        ' leaving one entry per rule: marked, unmarked, marked.
        Assert.Equal({"50 <<<", "50", "50 <<<"}, sWeights.Where(Function(w, i) i = 0 OrElse w <> sWeights(i - 1)))
    End Sub

    <Fact>
    Public Sub Job3_the_graph_follows_the_load_pauses_resizes_and_copies_the_log()
        Dim master As FrmDataLogger = Start_Program(105000)
        ' A 0.02 s sampling rate makes the graph fill quickly enough for the short delays below.
        master.TxtSamplingRate_sec_Text = "0.02"
        master.Save_Data_Logger_Parameters()
        master.MenuStartLogging.PerformClick()
        master.MenuGraph.PerformClick()
        Dim g As frmGraph = Opened(Of frmGraph)()
        ' Opening the graph sets the flags, starts its timer and hides the A/D panel; closing it
        ' at the end reverses all of this.
        Assert.True(master.GraphFormExistsFlag And Flag_Do_GraphTimer_ON And g.tmrGraph.Enabled And Not master.PnlA2D.Visible)
        Delay(500)
        Assert.Equal(0.5 * g.OscGraph.Maximum, Trace(g).Last(), 3)   ' 50 kg on 0..100
        ' 107500 counts is 75 kg, so the last point should move to 0.75 of the scale.
        mLink.SetLoad(107500)
        Delay(300)
        Assert.Equal(0.75 * g.OscGraph.Maximum, Trace(g).Last(), 3)
        ' The first click on the oscilloscope pauses it: the point count stops growing and exactly
        ' one Graph_*.png is written. The second click resumes it.
        Click(g.OscGraph)
        Delay(200)
        Dim iPoints As Integer = Trace(g).Count
        Delay(300)
        Assert.Equal(iPoints, Trace(g).Count)
        Assert.Single(Directory.GetFiles(mRun, "Graph_*.png"))
        Click(g.OscGraph)
        Delay(300)
        Assert.True(Trace(g).Count > iPoints)
        Dim rOld As Rectangle = g.Bounds
        ' btnRestore widens the form to the primary screen's width, and btnMaximize puts back the
        ' bounds it had before.
        g.btnRestore.PerformClick()
        Assert.Equal(Screen.PrimaryScreen.Bounds.Width, g.Width)
        g.btnMaximize.PerformClick()
        Assert.Equal(rOld, g.Bounds)
        ' The copy button is disabled while the copy is made and enabled again once a
        ' DataLog_*_copy*.txt exists.
        g.BtnCopyLogFile.PerformClick()
        Assert.False(g.BtnCopyLogFile.Enabled)
        Delay(300)
        Assert.True(g.BtnCopyLogFile.Enabled)
        Assert.Single(Directory.GetFiles(mRun, "DataLog_*_copy*.txt"))
        Delay(3000)
        ' After three more seconds at least one entry among the first XscaleMax time labels is
        ' zero or more.
        Assert.Contains(g.TimeX.Take(g.XscaleMax), Function(t) t >= 0)   ' a time label on the strip
        g.Close()
        Assert.True(master.PnlA2D.Visible And Not master.GraphFormExistsFlag And Not Flag_Do_GraphTimer_ON)
    End Sub

    <Fact>
    Public Sub Job4_the_final_weight_is_estimated_from_a_burst()
        Dim master As FrmDataLogger = Start_Program(104000)
        master.MenuFinalWeight.PerformClick()
        ' The burst holds 200 readings; element 0 is skipped, so all 200 equal the 40 kg load.
        Assert.Equal(200, iFastModeWgtSize)
        Assert.All(fFastModeWgt.Skip(1), Sub(w) Assert.Equal(40.0F, w))
        Dim f As FrmLineAlgoritm = Opened(Of FrmLineAlgoritm)()
        Assert.Equal({40.0F, 40.0F}, {f.fFastModeWgt_Max, f.fFastModeWgt_Min})
        f.btnOK.PerformClick()
        Assert.Equal(40.0F, Single.Parse(f.txtFinalWeight.Text))
    End Sub

    <Theory>
    <InlineData("TxtWgtSamplingRate_sec", "0.01", "Value out of range [0.02, 3600]")>
    <InlineData("TxtGraphMinWgt", "-1001", "Value out of range [-1000, 49999]")>
    <InlineData("txtLogMax", "1,5", "Invalid Data")>
    <InlineData("txtLogMin", "-1000", "")>
    Public Sub A_value_out_of_its_range_is_refused(ByVal sBox As String, ByVal sValue As String, ByVal sMessage As String)
        ' Each row types one value into one box; the label reports the range error at once, and
        ' "-1000" in txtLogMin is accepted with an empty message.
        Dim f As New FrmDataLoggerParameters
        f.Show()
        f.Controls.Find(sBox, True).Single().Text = sValue
        Assert.Equal(sMessage, f.LbLErr_Msg.Text)
        f.Dispose()
    End Sub

    <Theory>
    <InlineData("0", "100", "10", "90", 1, "")>
    <InlineData("0", "100", "80", "20", 1, "(R)Min.:(80) >= (R)Max.: (20)")>
    <InlineData("0", "100", "20", "120", 2, "(R)Max.:(120) > (G)Max.: (100)")>
    <InlineData("0", "100", "-10", "80", 1, "(G)Min.:(0) > (R)Min.: (-10)")>
    <InlineData("0", "100", "80", "20", 3, "")>
    Public Sub Limits_out_of_order_are_refused_and_not_saved(ByVal gMin As String, ByVal gMax As String, ByVal lMin As String, ByVal lMax As String, ByVal iRange As Integer, ByVal sMessage As String)
        Dim master As FrmDataLogger = Master_M_Form
        Dim f As New FrmDataLoggerParameters
        f.Show()
        f.TxtGraphMinWgt.Text = gMin : f.TxtGraphMaxWgt.Text = gMax
        f.txtLogMin.Text = lMin : f.txtLogMax.Text = lMax
        ' Rows use 1 for inside, 2 for outside and 3 for all. With all, log limits out of order
        ' are not refused, as the last row shows.
        Dim rb As RadioButton = {f.RB_Log_IN, f.RB_Log_OUT, f.RB_Log_ALL}(iRange - 1)
        rb.PerformClick()
        f.Save_Data_Logger_Parameters(Nothing)
        Assert.Equal(sMessage, f.LbLErr_Msg.Text)
        ' This relative path resolves to the run folder because the constructor made it the
        ' current directory.
        Dim sSaved() As String = File.ReadAllLines("DataLoggerParameters.txt")
        ' The limits and range reach the file exactly when no message is shown; a refused save
        ' leaves the master's log minimum at its value of "20".
        Assert.Equal(sMessage = "", sSaved.Contains("TxtLog_MinWgt_Text: " & lMin) And sSaved.Contains("TxtLog_MaxWgt_Text: " & lMax) And sSaved.Contains("iSelectedRange: " & iRange))
        Assert.Equal(If(sMessage = "", lMin, "20"), master.TxtLog_MinWgt_Text)
        f.Dispose()
    End Sub

    <Theory>
    <InlineData(1, 20.0F, True), InlineData(1, 80.0F, True), InlineData(1, 80.5F, False)>
    <InlineData(2, 19.9F, True), InlineData(2, 50.0F, False), InlineData(3, 90.0F, False), InlineData(3, 50.0F, False)>
    Public Sub Samples_are_marked_inside_or_outside_the_range_or_never(ByVal iRange As Integer, ByVal fWgt As Single, ByVal bMarked As Boolean)
        Dim master As FrmDataLogger = Master_M_Form
        master.iSelectedRange = iRange
        ' Range 1 marks weights inside 20..80 with the ends included (80 is marked, 80.5 is not),
        ' range 2 marks those outside (19.9), and range 3 marks nothing.
        Assert.Equal(If(bMarked, " <<<", ""), master.Log_Mark(fWgt))
    End Sub

    ''' <summary>
    ''' Readings above 0.33 × max go into 101 bands; the mean of the fullest band is the final
    ''' weight, the same on every OK.
    ''' </summary>
    <Fact>
    Public Sub The_final_weight_is_the_mean_of_the_fullest_band()
        ' Element 0 is a placeholder: iFastModeWgtSize is Count - 1, and the minimum of 10 shows
        ' that element 0 is not read.
        Dim w As New List(Of Single) From {0}
        w.AddRange({10, 20, 30, 50, 70, 90})                 ' the load coming on
        w.AddRange(Enumerable.Repeat(33.2F, 30))             ' band 0, just above the threshold 33
        w.AddRange(Enumerable.Repeat(100.0F, 20))
        w.AddRange(Enumerable.Repeat(100.1F, 20))            ' same band as 100
        w.AddRange({99.0F, 99.0F, 100.5F})
        fFastModeWgt = w.ToArray()
        iFastModeWgtSize = w.Count - 1
        Using f As New FrmLineAlgoritm
            f.Init_FastModeWgt()
            ' With a maximum of 100.5 the threshold is 0.33 × 100.5 ≈ 33.17, so the 30 readings of
            ' 33.2 count, but the 40 readings at 100.0 and 100.1 fill the fullest band and average
            ' 100.05.
            Assert.Equal({100.5F, 10.0F}, {f.fFastModeWgt_Max, f.fFastModeWgt_Min})
            f.Get_table()
            Assert.Equal(100.05, Single.Parse(f.txtFinalWeight.Text), 2)
            ' A second Get_table on the same data must give the same result.
            f.Get_table()
            Assert.Equal(100.05, Single.Parse(f.txtFinalWeight.Text), 2)
        End Using
    End Sub

End Class
