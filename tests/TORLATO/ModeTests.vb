Imports System.Linq
Imports System.Reflection
Imports Xunit
Imports TORLATO
Imports L = LORRALOR.GlobalConsts
Imports Tests.TorlatoJobTests

''' <summary>
''' Jobs 1-4: the setpoint, Output4, static-mode and simulator windows of the settings
''' editor, started as TorlatoJobTests starts it; their reads and saves run in the main loop.
''' </summary>
<Collection("PortDialog")>
Public Class TorlatoModeTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a fresh instance of this class for each test and calls Dispose after it, so
    ''' each test starts the program through its own TorlatoJobTests and hands it back for disposal
    ''' when the test ends.
    ''' </summary>
    Private ReadOnly mJobs As New TorlatoJobTests

    Public Sub Dispose() Implements IDisposable.Dispose
        mJobs.Dispose()
    End Sub

    ''' <summary>A key typed into a box: its KeyPress, then the text the box then holds.</summary>
    Private Shared Sub Type(ByVal c As Control, ByVal ch As Char)
        ' OnKeyPress is Protected on Control, so it is reached by reflection with NonPublic and
        ' Instance flags; invoking it runs the box's KeyPress handlers as a real key would. Text
        ' is then set to the single character whether or not a handler marked the key handled, so
        ' the assertions check what the handlers made of that text.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyPressEventArgs(ch)})
        c.Text = ch
    End Sub

    ''' <summary>The menu's General Setpoints, once the main loop has read them (the flag stays set from an earlier start).</summary>
    Private Shared Function Open_Setpoints(ByVal m As FrmTORLATOS) As frmSetPoints
        ' The ready flag is shared and stays True after an earlier start, so it is cleared first;
        ' otherwise the wait below would return before this start's read had finished.
        Flag_SP_form_ready = False
        m.MenuSetpoints.PerformClick()
        Assert.True(Until(Function() Flag_SP_form_ready))
        Return SetpointForm
    End Function

    <Fact>
    Public Sub Job1_general_setpoints_are_read_changed_by_M_and_S_saved_and_read_back()
        Dim m As FrmTORLATOS = mJobs.Start_Program(3)
        Dim sp As frmSetPoints = Open_Setpoints(m)
        ' OUTSTR(0) is skipped: entries 1 to 4 are the four output panels, and on a fresh start
        ' all four read Manual.
        Assert.Equal({"Manual", "Manual", "Manual", "Manual"}, OUTSTR.Skip(1).Select(Function(o) o.CbxOutputMode.Text))
        Assert.Equal("Output 2", OUTSTR(2).GrOutput.Text)
        ' In Manual the setpoint box is locked, and Save stays off until something changes.
        Assert.False(OUTSTR(2).txtSetpoint.Enabled Or sp.btnSaveToBord.Enabled)
        Assert.True(OUTSTR(2).CbxOutputMode.Enabled And sp.txtWiM_modeIndication.Enabled)
        ' "S" turns Output 2 to Setpoint; the LightGray back colour marks an unsaved change and
        ' unlocks both its setpoint box and Save.
        Type(OUTSTR(2).CbxOutputMode, "S"c)
        Assert.Equal("Setpoint", OUTSTR(2).CbxOutputMode.Text)
        Assert.Equal(Color.LightGray, OUTSTR(2).CbxOutputMode.BackColor)
        Assert.True(OUTSTR(2).txtSetpoint.Enabled And sp.btnSaveToBord.Enabled)
        OUTSTR(2).txtSetpoint.Text = "500"
        ' "S" then "M" takes Output 3 back to Manual, so it ends where it began.
        Type(OUTSTR(3).CbxOutputMode, "S"c)
        Type(OUTSTR(3).CbxOutputMode, "M"c)
        Assert.Equal("Manual", OUTSTR(3).CbxOutputMode.Text)
        sp.txtWiM_modeIndication.Text = "2"
        Click(sp.ChkEnableGenSPinMode)
        Click(sp.btnSaveToBord)
        ' The save finishes outside the click, so poll up to 60 s until the flag clears, the main
        ' window is enabled again and its progress bar is gone.
        Assert.True(Until(Function() Not SaveToBoard_SetPoints_Flag And m.Enabled And Not m.ProgressBar1.Visible, 60000))
        Assert.Equal({"1", "500", "0", "2", "10"}, {Board(102), Board(112), Board(103), Board(116), Board(121)})
        ' After the save the panel keeps its values but loses the LightGray change mark, and Save
        ' turns off again.
        Assert.Equal({"Setpoint", "500"}, {OUTSTR(2).CbxOutputMode.Text, OUTSTR(2).txtSetpoint.Text})
        Assert.NotEqual(Color.LightGray, OUTSTR(2).CbxOutputMode.BackColor)
        Assert.True(sp.ChkEnableGenSPinMode.Checked)
        Assert.False(sp.btnSaveToBord.Enabled)
        ' Output 3 is manual: its switch turns it on and off (status "O": output 4 first).
        Click(OUTSTR(3).LanroBexOutput)
        ' Each click toggles the output, and Until polls because the status changes after the
        ' click returns.
        Assert.True(Until(Function() TORLATO.GlobalConsts.Read_I_O_Status("O") = "0100"))
        Click(OUTSTR(3).LanroBexOutput)
        Assert.True(Until(Function() TORLATO.GlobalConsts.Read_I_O_Status("O") = "0000"))
    End Sub

    ''' <summary>The rules of the setpoint panels: M/S switch the mode, a setpoint lies in [-100000, 100000].</summary>
    <Fact>
    Public Sub A_setpoint_out_of_range_is_refused_and_only_M_or_S_switch_the_mode()
        Dim sp As frmSetPoints = Open_Setpoints(mJobs.Start_Program(3))
        ' "x" is neither M nor S, so the mode stays Manual; a lowercase "s" still switches it.
        Type(OUTSTR(1).CbxOutputMode, "x"c)
        Assert.Equal("Manual", OUTSTR(1).CbxOutputMode.Text)
        Type(OUTSTR(1).CbxOutputMode, "s"c)
        ' 100001 is one past the upper bound. The box turns yellow on red and is recorded as the
        ' invalid control; meanwhile the other panels and Save are locked and only that box stays
        ' editable.
        OUTSTR(1).txtSetpoint.Text = "100001"
        Assert.Equal({Color.Yellow, Color.Red}, {OUTSTR(1).txtSetpoint.BackColor, OUTSTR(1).txtSetpoint.ForeColor})
        Assert.Equal("Value out of range [-100000, 100000 ]", sp.lblErrMessage.Text)
        Assert.Same(OUTSTR(1).txtSetpoint, sp.Ctrl_InvalidParamControl_SP)
        Assert.False(OUTSTR(2).CbxOutputMode.Enabled Or sp.btnSaveToBord.Enabled)
        Assert.True(OUTSTR(1).txtSetpoint.Enabled)
        ' A value that is not a number gets its own message, distinct from the range message.
        OUTSTR(1).txtSetpoint.Text = "1x"
        Assert.Equal("Invalid data", sp.lblErrMessage.Text)
        ' -100000 is the lower bound itself, so it is accepted: the box turns LightGray and the
        ' lock lifts. Output 2's setpoint stays locked because Output 2 is still Manual.
        OUTSTR(1).txtSetpoint.Text = "-100000"
        Assert.Equal(Color.LightGray, OUTSTR(1).txtSetpoint.BackColor)
        Assert.True(OUTSTR(2).CbxOutputMode.Enabled And sp.btnSaveToBord.Enabled)
        Assert.False(OUTSTR(2).txtSetpoint.Enabled)
        ' The mode indication accepts 0 to 4, so 5 is refused.
        sp.txtWiM_modeIndication.Text = "5"
        Assert.Equal("Value out of range [0, 4 ]", sp.lblErrMessage.Text)
    End Sub

    <Fact>
    Public Sub Job2_Output4_options_are_edited_undone_saved_and_closing_with_changes_asks()
        Dim m As FrmTORLATOS = mJobs.Start_Program(1)
        ' The main loop creates the Advanced window after the start, so wait for it; it starts
        ' hidden.
        Assert.True(Until(Function() m.frm_Output4 IsNot Nothing))
        Dim o As OUTPUT4 = m.frm_Output4
        Assert.False(o.Visible)
        Click(m.BtnOutput4)
        Assert.True(o.Visible)
        Assert.Equal({"3000", "0", "3000"}, {o.txtOutput4onAfterEndFiLL.Text, o.txtDelay_before_picking_up_the_Result.Text, o.txtOutp4FlashesIfScaleIsEmpty_X_ms.Text})
        o.txtOutput4onAfterEndFiLL.Text = "1500"
        o.txtDelay_before_picking_up_the_Result.Text = "700"
        ' 12000 exceeds the 10000 maximum; the next value, 2000, is valid.
        o.txtOutp4FlashesIfScaleIsEmpty_X_ms.Text = "12000"
        Assert.Equal("Value out of range [0, 10000 ]", o.lblErrMessage.Text)
        o.txtOutp4FlashesIfScaleIsEmpty_X_ms.Text = "2000"
        Assert.Equal(Color.LightGray, o.txtOutput4onAfterEndFiLL.BackColor)
        Assert.True(m.btnSaveToBoard.Enabled)
        ' UnDo restores all three boxes to their last values read and relabels the button ReDo; a
        ' second click puts the edits back.
        o.btnUnReDo.PerformClick()
        Assert.Equal({"3000", "0", "3000", "ReDo"}, {o.txtOutput4onAfterEndFiLL.Text, o.txtDelay_before_picking_up_the_Result.Text, o.txtOutp4FlashesIfScaleIsEmpty_X_ms.Text, o.btnUnReDo.Text})
        o.btnUnReDo.PerformClick()
        Assert.Equal({"1500", "700", "2000"}, {o.txtOutput4onAfterEndFiLL.Text, o.txtDelay_before_picking_up_the_Result.Text, o.txtOutp4FlashesIfScaleIsEmpty_X_ms.Text})
        ' Closing with unsaved changes asks first. Answering No keeps the window open, and its
        ' boxes stay in the main window's Coll.
        Assert.Contains("You didn't save the changes", Answer("No", AddressOf o.Close))
        Assert.True(o.Visible)
        Assert.Contains(o.txtOutput4onAfterEndFiLL, CType(Field("Coll"), Collection).Cast(Of Object)())   ' still the main window's box
        ' The main window's Save also writes the Advanced values, and afterwards the boxes turn
        ' White.
        Click(m.btnSaveToBoard)
        Assert.True(Until(Function() Not CBool(Field("Save_Board_Flag")), 60000))
        Assert.Equal({"1500", "700", "2000"}, {Board(1080), Board(309), Board(1116)})
        Assert.Equal(Color.White, o.txtOutput4onAfterEndFiLL.BackColor)
        o.txtDelay_before_picking_up_the_Result.Text = "900"
        ' Yes hides the window and drops the unsaved 900, so the box is back to the saved 700.
        Assert.Contains("You didn't save the changes", Answer("Yes", AddressOf o.Close))
        Assert.False(o.Visible)
        Assert.Equal("700", o.txtDelay_before_picking_up_the_Result.Text)
        ' With no changes pending, closing asks only for confirmation, and nothing is written: the
        ' board still holds 700.
        Assert.Equal("Are you sure you want to close 'Advanced' window?", Answer("Yes", Sub()
                                                                                           Click(m.BtnOutput4)
                                                                                           o.Close()
                                                                                       End Sub))
        Assert.Equal("700", Board(309))
    End Sub

    <Fact>
    Public Sub Job3_static_mode_parameters_are_range_checked_and_saved()
        Dim m As FrmTORLATOS = mJobs.Start_Program(3)
        Click(m.btnShowStaticModeParam)
        Dim f As FrmStaticMode = Frm_StaticMode
        Assert.True(f.Visible)
        ' The values are shown with one decimal.
        Assert.Equal({"1000.0", "5000.0", "1.0"}, {f.txtStability_duration_ms.Text, f.txtStability_timeout_ms.Text, f.txtStability_deviation_limit_perc.Text})
        Assert.True(f.txtStability_timeout_ms.Enabled)
        ' 50 is below the 100 minimum, and the main window's Save stays disabled while a value is
        ' invalid.
        f.txtStability_duration_ms.Text = "50"
        Assert.Equal("Value out of range [100, 2000 ]", f.lblErrMessage.Text)
        Assert.True(f.txtStability_duration_ms.Enabled)
        Assert.False(m.btnSaveToBoard.Enabled)
        f.txtStability_duration_ms.Text = "1500"
        f.txtStability_timeout_ms.Text = "25000"
        Assert.Equal("Value out of range [1000, 20000 ]", f.lblErrMessage.Text)
        ' 1200 passes its own range check of 1000 to 20000, yet it is below the 1500 duration, so
        ' only the check at Save catches it.
        f.txtStability_timeout_ms.Text = "1200"
        f.txtStability_deviation_limit_perc.Text = "51"
        Assert.Equal("Value out of range [0, 50 ]", f.lblErrMessage.Text)
        f.txtStability_deviation_limit_perc.Text = "2.5"
        Assert.Equal(Color.LightGray, f.txtStability_duration_ms.BackColor)
        ' This window's Save enables only after a short delay, so poll for up to 2 s.
        Assert.True(Until(Function() f.btnSaveToBoard.Enabled, 2000))
        ' The timeout must exceed the duration.
        Click(f.btnSaveToBoard)
        ' The refused save leaves the flag unset and writes the timeout label, followed by " < ",
        ' into the main window's error label.
        Assert.False(CBool(Field("Save_Board_Flag")))
        Assert.StartsWith(f.LbLStability_timeout_ms.Text & " < ", m.lblErrMessage.Text)
        f.txtStability_timeout_ms.Text = "8000"
        Click(f.btnSaveToBoard)
        Assert.True(CBool(Field("Save_Board_Flag")))
        Assert.True(Until(Function() Not CBool(Field("Save_Board_Flag")), 60000))
        ' The board holds the text as typed, while the boxes read it back with one decimal.
        Assert.Equal({"1500", "8000", "2.5"}, {Board(359), Board(360), Board(361)})
        Assert.Equal({"1500.0", "8000.0"}, {f.txtStability_duration_ms.Text, f.txtStability_timeout_ms.Text})
        Assert.Equal(Color.White, f.txtStability_duration_ms.BackColor)
        f.Close()
        ' Close hides the window without disposing it.
        Assert.False(f.Visible Or f.IsDisposed)
    End Sub

    <Fact>
    Public Sub Job4_the_WIM_simulator_reads_and_saves_the_controller_profile()
        Dim m As FrmTORLATOS = mJobs.Start_Program(3)
        ' The simulator opens from the context menu of the parameters group.
        Assert.Same(m.ContextMenuGrParam, m.GrParameters.ContextMenu)
        Assert.Contains(m.ctmShowSimulatorForm, m.ContextMenuGrParam.MenuItems.Cast(Of MenuItem)())
        m.ctmShowSimulatorForm.PerformClick()
        Dim sim As frmWimSimulator = m.SimulatorForm
        ' The menu item stays disabled while the simulator is open, so only one instance can
        ' exist.
        Assert.False(m.ctmShowSimulatorForm.Enabled)
        ' The fresh card has no profile: the read writes the program's defaults.
        Assert.True(Until(Function() sim.txtTime4_5_ms.Text = "1000.00"))
        Assert.Equal({"20.00", "1000.00", "50.00"}, {sim.txtSpeed_Sim_km_h.Text, sim.txtWeight2.Text, sim.txtTime1_2_ms.Text})
        ' The default Weight2 value of 1000 is already on the board before any Save.
        Assert.Equal("1000", Board(1132))
        sim.txtSpeed_Sim_km_h.Text = "35.5"
        sim.txtWeight2.Text = "800"
        sim.txtWeight3.Text = "750"
        sim.txtTime1_2_ms.Text = "75"
        Click(sim.btnSaveToBord)
        ' Wait both for the save flag to clear and for the re-read, which redraws 800 as 800.00.
        Assert.True(Until(Function() Not m.Save_Simulator_Param_Flag And sim.txtWeight2.Text = "800.00"))
        Assert.Equal({"35.5", "800", "750", "75"}, {Board(1127), Board(1132), Board(1133), Board(1121)})
        Assert.Equal("35.50", sim.txtSpeed_Sim_km_h.Text)
        Assert.True(sim.txtSpeed_Sim_km_h.Enabled And sim.txtWeight2.Enabled)   ' the read leaves them editable
        sim.Close()
        ' Closing re-enables the menu item and clears SimulatorForm, so the next open makes a new
        ' window.
        Assert.True(m.ctmShowSimulatorForm.Enabled)
        Assert.Null(m.SimulatorForm)
    End Sub

End Class
