Imports System.IO
Imports System.Linq
Imports Xunit
Imports VELNERIO
Imports V = VELNERIO.GlobalConsts
Imports L = LORRALOR.GlobalConsts

''' <summary>
''' The library, non-linear scale adjustment, fast digital calibration and staff tools, from
''' the wizard's start as VelnerioJobTests starts it (My.Application's OnCreateMainForm, the first
''' Activated, the user's clicks from a timer); the rules they rest on run on a wizard that has not
''' started. The library lists its files only under MONO_IOMAP=all (test.sh sets it).
''' </summary>
<Collection("PortDialog")>
Public Class VelnerioToolTests
    Inherits WizardRun

    ''' <summary>
    ''' Reads the wizard's private field that holds the non-linear scale adjustment window through
    ''' reflection, so the tests can drive the window the wizard itself opens.
    ''' </summary>
    Private Function NLSA() As frmNonLinearScaleAdjustment
        Return CType(Field("frm_NonLinearScaleAdjustment"), frmNonLinearScaleAdjustment)
    End Function

    ''' <summary>Step 2 with the given name and maximum load, zero and weight skipped, saved at step 5 (Yes, stay).</summary>
    Private Sub Calibrate(ByVal sName As String, ByVal sMax As String, ByVal bLibrary As Boolean)
        ' Steps back to step 1 first, so a second call starts the same walk as the first.
        While m.CurStep > 1 : m.btnBack.PerformClick() : End While
        m.btnNext.PerformClick()
        ' Only ChkSave2Library decides whether the calibration also lands in the library; the
        ' board gets it either way.
        m.txtCalib_Name.Text = sName : m.txtMaximumLoad.Text = sMax : m.ChkSave2Library.Checked = bLibrary
        m.btnNext.PerformClick()
        ' Two skips pass the zero and weight steps without applying any load.
        m.btnSkip.PerformClick()
        m.btnSkip.PerformClick()
        Assert.True(Until(Function() m.CurStep = 5))
        ' The two answers go to the next two message boxes in turn, so Calibrate adds two texts to
        ' mBoxes per call.
        mAnswers.Enqueue("Yes") : mAnswers.Enqueue("No")
        m.btnNext.PerformClick()
        ' The after-calibration text together with an enabled Back marks the save as finished; up
        ' to 30 s are allowed for it.
        Assert.True(Until(Function() m.LbLNext.Text = Messages.csAfterCalibration AndAlso m.btnBack.Enabled, 30000))
    End Sub

    <Fact>
    Public Sub Job1_library_save_at_step_5_find_apply_to_the_board_delete()
        Start_Program()
        ' Tank3 goes to the library and Tank4 does not, so the library later lists one file.
        Calibrate("Tank3", "1500", True)
        Calibrate("Tank4", "1200", False)
        ' Register 1004 holds the last calibration's maximum load, 1200 from Tank4.
        Assert.Equal({"1200", "5529966", "27444"}, Board(1004, 1024, 1025))
        ' Three Backs lead from the finished step 5 to step 2, where the library button shows.
        m.btnBack.PerformClick() : m.btnBack.PerformClick() : m.btnBack.PerformClick()
        Assert.True(m.btnLibrary.Visible And m.btnLibrary.Enabled)
        m.btnLibrary.PerformClick()
        Dim lf As Lib_CalibForm = V.Lib_Calib_Form
        Assert.True(lf.Visible)
        Assert.Equal({"Tank3"}, lf.lstFiles.Items.Cast(Of String).ToArray())
        lf.lstFiles.SelectedIndex = 0
        Assert.Contains("Maximum applied capacity: 1500", lf.txtDetails.Text)
        ' Yes confirms applying the file; OK closes the success box that follows.
        mAnswers.Enqueue("Yes") : mAnswers.Enqueue("OK")
        lf.btnSaveToBoard.PerformClick()
        Assert.True(Until(Function() Not lf.Visible AndAlso Not m.Flag_Try_To_save_Calib_From_Library, 30000))
        ' Applying Tank3 brings 1004 back to 1500.
        Assert.Equal({"1500", "5529966", "27443"}, Board(1004, 1024, 1025))
        ' The first four boxes came from the two Calibrate calls, two each.
        Assert.Equal({Messages.cAreUsureUwant2Calibrate, Messages.sSuccessInCalibration & vbCrLf & Messages.sClickOK_toContinue}, mBoxes.Skip(4).ToArray())
        ' Back at step 1 the main loop reads the weights again; then the library again from step 2, to delete.
        m.btnBack.PerformClick()
        ' With zero 100000 and gain 0.01, a load of 105000 counts reads (105000 - 100000) x 0.01 =
        ' 50.
        mLink.SetLoad(105000)
        Assert.True(Until(Function() m.DLED_Weight.Text.Trim() = "50"))
        m.btnNext.PerformClick()
        m.btnLibrary.PerformClick()
        Assert.True(lf.Visible)
        lf.lstFiles.SelectedIndex = 0
        mAnswers.Enqueue("Yes")
        lf.btnDelete.PerformClick()
        Assert.Empty(lf.lstFiles.Items)
        ' Deleting removes the file from disk, not just from the list.
        Assert.False(File.Exists(L.Full_Library_Dir_name & "\Tank3.Lbr"))
    End Sub

    <Fact>
    Public Sub Job2_non_linear_table_read_points_real_weights_graph_save_to_the_board_undo()
        Start_Program()
        Dim n As frmNonLinearScaleAdjustment = NLSA()
        m.btnNLAdjustment.PerformClick()
        Assert.True(n.Visible)
        ' The table keeps a zero row at index 0 besides the user's rows, so 3 rows give a size of
        ' 4.
        n.txtTableSizeUser.Text = "3"
        Assert.Equal("4", n.txtTableSize.Text)
        ' The read buttons sit in a private array field of the window.
        Dim btnRead() As Button = CType(GetType(frmNonLinearScaleAdjustment).GetField("btnRead", F).GetValue(n), Button())
        For k As Integer = 1 To 3
            ' A copy per pass, so each lambda sees its own point and not the loop variable.
            Dim i As Integer = k
            ' Points 1 to 3 read 130000, 160000 and 190000 counts.
            mLink.SetLoad(100000 + 30000 * i)
            ' The point is read only once the main loop shows the new counts, or it would take the
            ' old value.
            Assert.True(Until(Function() m.DLED_A2D.Text.Trim() = CStr(100000 + 30000 * i)))
            btnRead(i).PerformClick()
            Assert.True(Until(Function() n.LbLA2Dpoints(i).Text = CStr(100000 + 30000 * i)))
            n.txtWGTreal(i).Text = {"303", "606", "900"}(i - 1)
        Next
        ' The card's weights are the linear calibration's (100 counts a kg); each point's gain is its real slope.
        Assert.Equal({"0", "300", "600", "900"}, n.txtWGTcard.Take(4).Select(Function(t) t.Text).ToArray())
        ' Each gain is its row's real weight step over its count step: (303 - 0) / 30000 = 0.0101,
        ' (606 - 303) / 30000 = 0.0101, (900 - 606) / 30000 = 0.0098; row 0 keeps the linear 0.01.
        Assert.Equal({"0.0100000000", "0.0101000000", "0.0101000000", "0.0098000000"}, n.LbLGainPoints.Take(4).Select(Function(t) t.Text).ToArray())
        ' The graph puts the marker of each point at (real, card).
        Dim g As Lab = n.Graph
        ' One marker per user row, three here.
        Assert.True(Until(Function() g.GrGraph.Controls.OfType(Of Label).Count(Function(c) c.Name.StartsWith("LbLWgtPoints") AndAlso c.Visible) = 3))
        Dim mark3 As Control = g.GrGraph.Controls("LbLWgtPoints3")
        ' Point 3 is 900 on both axes, so its marker's left and top come from the picture's origin
        ' plus the scaled 900.
        Assert.Equal({CInt(g.picGraph.Left + g.GetPicWWgt(900)), CInt(g.picGraph.Top + g.GetPicHWgt(900))}, {mark3.Left, mark3.Top})
        n.btnSavetoBoard.PerformClick()
        ' Saving ends with Save disabled, the wizard's save flag cleared and the real-weight boxes
        ' enabled again.
        Assert.True(Until(Function() n.btnSavetoBoard.Enabled = False AndAlso Not m.Flag_SaveToBoard_NLCParameters AndAlso n.txtWGTreal(1).Enabled, 30000))
        ' 1130 holds the table size, 1131 to 1134 the count points and 1141 to 1144 the gains of
        ' rows 0 to 3.
        Assert.Equal({"4", "100000", "130000", "160000", "190000", "0.01", "0.0101", "0.0101", "0.0098"}, Board(1130, 1131, 1132, 1133, 1134, 1141, 1142, 1143, 1144))
        ' Undo brings back the board's table.
        n.txtWGTreal(2).Text = "700"
        ' Any edit makes the table differ from the board's, which enables Save.
        Assert.True(n.btnSavetoBoard.Enabled)
        n.btnUndo.PerformClick()
        ' Undo puts back 606 from the board's table and disables Save again.
        Assert.Equal({"303", "606", "900", "False"}, {n.txtWGTreal(1).Text, n.txtWGTreal(2).Text, n.txtWGTreal(3).Text, CStr(n.btnSavetoBoard.Enabled)})
        Assert.Empty(mBoxes)
    End Sub

    <Fact>
    Public Sub Job7_fast_digital_calibration_writes_mV_V_zero_balance_and_the_zero_and_gain_they_give()
        Start_Program()
        m.btnNext.PerformClick()
        ' The fast digital checkbox shows at step 2.
        Assert.True(m.ChkFast_digital_calibration.Visible)
        mAnswers.Enqueue("Yes")
        ' Checking it asks for confirmation first, answered Yes from the queue.
        Click(m.ChkFast_digital_calibration)
        Assert.True(m.ChkFast_digital_calibration.Checked)
        Assert.True(m.txtLoadCellmV_V_REAL.Visible And m.txtZeroBalance_REAL.Visible)
        ' Load cell output 2.5 mV/V and zero balance 1 %.
        m.txtLoadCellmV_V_REAL.Text = "2.5" : m.txtZeroBalance_REAL.Text = "1"
        Assert.True(Until(Function() m.btnNext.Enabled))
        mAnswers.Enqueue("Yes") : mAnswers.Enqueue("No")
        m.btnNext.PerformClick()
        ' Three boxes in all: the checkbox's confirmation and the two of the save.
        Assert.True(Until(Function() mBoxes.Count = 3 AndAlso m.btnCancel.Enabled, 30000))
        ' Reference 2 mV/V, zero 100000, gain 0.01, 1000 kg; now 2.5 mV/V, 1 % of 2000 kg's counts:
        ' zero 100000 + 0.01 x 250000, gain 0.01 x 2 / 2.5.
        Assert.Equal({"2.5", "1", "22", "102500", "0.008"}, Board(21, 26, 22, 1006, 1007))
        ' A library file's first ten lines are the usual calibration lines; the fast calibration's
        ' inputs follow them.
        Assert.Equal({"Load CellmV_V: 2.5", "Zero Balance: 1"}, File.ReadAllLines(L.Full_Library_Dir_name & "\Ch1.Lbr").Skip(10).ToArray())
    End Sub

    <Fact>
    Public Sub Job9_staff_file_Ctrl_S_at_step_5_writes_serial_number_and_counter_and_the_reference_calibration()
        ' The staff file is written in the run folder before the start.
        File.WriteAllText("Serial_Number.txt", "Dana from VELLENO" & vbCrLf)
        Start_Program()
        ' Default name and maximum load, zero and weight skipped, to reach step 5.
        m.btnNext.PerformClick() : m.btnNext.PerformClick() : m.btnSkip.PerformClick() : m.btnSkip.PerformClick()
        Assert.True(Until(Function() m.CurStep = 5))
        Key(Keys.Control Or Keys.S)
        Assert.True(m.Gr_SerialNumber.Visible)
        m.txtSerialNumber.Text = "SN12345" : m.txtCalibCounter.Text = "7"
        m.btnSerialNumber.PerformClick()
        Assert.True(Until(Function() m.btnSerialNumber.Enabled))
        ' 3 characters a word ("SN1" = &amp;H534E31), a zero word after them; the lock word 965 closed again.
        Assert.Equal({"5459505", "3289908", "53", "0", "12345", "7"}, Board(966, 967, 968, 969, 965, 1009))
        ' The counter shows padded to six digits.
        Assert.Equal({"SN12345", "000007"}, {m.LbLSerialNumberD.Text, m.LbLCounterD.Text})
        ' Reference calibration: the current one with the load cell output entered, saved with the calibration.
        Click(m.ChkSIM_CALIB)
        Assert.True(m.txtLoadCellOutput_SIM.Visible)
        m.txtLoadCellOutput_SIM.Text = "1.8"
        Assert.True(m.btnNext.Enabled)
        mAnswers.Enqueue("Yes") : mAnswers.Enqueue("No")
        m.btnNext.PerformClick()
        Assert.True(Until(Function() m.LbLNext.Text = Messages.csAfterCalibration AndAlso m.btnBack.Enabled, 30000))
        ' The entered load cell output 1.8 comes first; the counter 7 shows both in 39 and in
        ' 1009.
        Assert.Equal({"1.8", "1", "2000", "1000", "12", "100000", "0.01", "7", "7"}, Board(31, 32, 33, 34, 35, 36, 37, 39, 1009))
        ' No exception entry reached the log during the run.
        Assert.DoesNotContain("ex=", File.ReadAllText("LogFile.txt"))
    End Sub

    ''' <summary>A wizard window that has not started (no board), the main window of the forms it opens.</summary>
    Protected Overrides Sub Bare()
        ' The base gives a fresh wizard window and welcome window and the user timer.
        MyBase.Bare()
        ' Forms opened on their own find the wizard through Master_M_Form.
        V.Master_M_Form = m
        L.Full_Library_Dir_name = CurDir() & "\Library"
        ' The values the rules' sums and slopes are built on: 2000 kg cells, 1000 kg maximum,
        ' resolution 1, kg.
        m.txtMaximumLoad.Text = "1000" : m.txtLoadCellsCapacity.Text = "2000" : m.CbxResolution.Text = "1" : m.Cbx_Unit.Text = "kg"
    End Sub

    <Fact>
    Public Sub Rule_a_library_file_holds_the_calibration_and_a_check_sum_of_its_values()
        Bare()
        ' Name, mV/V and resolution differ from the defaults, so their indexes show in the file.
        m.txtCalib_Name.Text = "Silo" : m.CbxLoadCellmV_V.Text = "3" : m.CbxResolution.Text = "0.5"
        m.Zero_A2D_Final = 100500 : m.Gain_Final = "0.008"
        Directory.CreateDirectory(L.Full_Library_Dir_name)
        Dim sFile As String = L.Full_Library_Dir_name & "\Silo.Lbr"
        m.Save_Calib_2_Library(sFile)
        ' Indexes for mV/V (3 = item 3), resolution (0.5 = 11) and unit (kg = 1); the sum codes their values in that order.
        Assert.Equal({"Calib_Name, Silo", "Calib_LoadCellmV_V, 3", "Full Load Cell(s) Capacity, 2000", "Maximum Applied Capacity, 1000",
                      "Resolution, 11", "ZeroA2D, 100500", "Gain, 0.008", "Unit, 1", "LibraryCheckSum, " & m.Get_Check_Sum_4_Library("32000100011100500" & "0.0081"), "IMS"},
                     File.ReadAllLines(sFile))
        ' The file is written read-only.
        Assert.True(File.GetAttributes(sFile).HasFlag(FileAttributes.ReadOnly))
        V.Lib_Calib_Form = New Lib_CalibForm
        ' A new library window reads the folder again, listing Silo as its only file.
        V.Lib_Calib_Form.Read_Lib_Calib_form()
        V.Lib_Calib_Form.lstFiles.SelectedIndex = 0
        ' A sum that fits its values enables applying the file.
        Assert.True(V.Lib_Calib_Form.btnSaveToBoard.Enabled)
        Assert.Contains("Zero A/D: 100500", V.Lib_Calib_Form.txtDetails.Text)
        ' A value changed by hand no longer fits the sum: the file can't be applied.
        File.SetAttributes(sFile, FileAttributes.Normal)
        ' Only the zero changes, so the stored sum no longer fits.
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("ZeroA2D, 100500", "ZeroA2D, 100600"))
        V.Lib_Calib_Form.Read_Lib_Calib_form()
        V.Lib_Calib_Form.lstFiles.SelectedIndex = 0
        Assert.False(V.Lib_Calib_Form.btnSaveToBoard.Enabled)
        Assert.Equal("This file is damaged: its check sum does not fit its values.", V.Lib_Calib_Form.txtDetails.Text)
    End Sub

    <Theory>
    <InlineData("0 100 200 300", 0.1F, False)>
    <InlineData("0 100 250 300", 0.1F, True)>
    <InlineData("0 130 200 300", 0.1F, True)>
    <InlineData("0 100 250 300", 0.6F, False)>
    <InlineData("0 100 250 300", 0F, False)>
    Public Sub Rule_a_non_linear_table_is_refused_where_a_rows_slope_deviates_more_than_the_boards_limit(ByVal sCard As String, ByVal fMaxSlope As Single, ByVal bRefused As Boolean)
        ' The real weights are 0, 100, 200 and 300; a card column of 100, 200, 300 is straight,
        ' 250 or 130 bends one row, refused at a limit of 0.1 but kept at 0.6, and a limit of 0
        ' refuses nothing.
        Bare()
        Dim n As New frmNonLinearScaleAdjustment
        ' IsInvalidTangTest reads the table from this private field.
        SetField("frm_NonLinearScaleAdjustment", n)
        m.fNLC_MaxSlope = fMaxSlope
        ' Size 3 gives rows 0 to 3, the rows both loops fill.
        n.txtTableSizeUser.Text = "3"
        For i As Integer = 0 To 3
            n.txtWGTreal(i).Text = CStr(100 * i)
        Next
        For i As Integer = 0 To 3
            n.txtWGTcard(i).Text = sCard.Split(" "c)(i)
        Next
        Assert.Equal(bRefused, m.IsInvalidTangTest())
        ' A refusal shows exactly one box naming the yellowed row; a table that is kept shows
        ' none.
        Assert.Equal(If(bRefused, 1, 0), mBoxes.Count)
        If bRefused Then Assert.StartsWith("The slope produced by the yellowed row", mBoxes(0))
    End Sub

    <Fact>
    Public Sub Rule_the_graph_button_draws_a_marker_on_each_point_of_a_table_size_raised_after_load()
        ' The graph window alone, without a wizard.
        Using g As New Lab
            g.Show()
            ' Find comes back empty for a marker not yet created, hence FirstOrDefault.
            Dim Marker As Func(Of Integer, Control) = Function(i) g.GrGraph.Controls.Find("LbLWgtPoints" & i, False).FirstOrDefault()
            ' After load the markers of the default table are visible, up to 6.
            Assert.True(Until(Function() Marker(6).Visible, 5000))
            g.txtTableSizeUser.Text = "8"
            g.btnShowGraph.PerformClick()
            ' Marker 8 exists only once the graph button has run on the raised size, so it is
            ' checked for Nothing first.
            Assert.True(Until(Function() Marker(8) IsNot Nothing AndAlso Marker(8).Visible, 5000))
        End Using
    End Sub

End Class
