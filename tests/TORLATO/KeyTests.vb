Imports Xunit
Imports TORLATO
Imports Tests.TorlatoJobTests

''' <summary>
''' Jobs: the first Save on a Fill card, and keys and typing that reach the main window
''' (saves after Ctrl+L and after Advanced edits),
''' from the program's start as TorlatoJobTests starts it. Keys go through the input path
''' (SendKeys: to the control that holds the focus, the form's KeyPreview first).
''' </summary>
<Collection("PortDialog")>
Public Class TorlatoKeyTests
    Implements IDisposable

    Private ReadOnly mJobs As New TorlatoJobTests

    Public Sub Dispose() Implements IDisposable.Dispose
        mJobs.Dispose()
    End Sub

    ''' <summary>The program's start; on a Fill card the Advanced window is made (shown and hidden) by the main loop.</summary>
    Private Function Start(ByVal iType As Integer) As FrmTORLATOS
        Dim m As FrmTORLATOS = mJobs.Start_Program(iType)
        Assert.True(Until(Function() iType <> 1 Or m.frm_Output4 IsNot Nothing))
        Until(Function() False, 1500)   ' its late activation, if any
        Return m
    End Function

    <Fact>
    Public Sub Job1_a_Fill_card_writes_the_edited_values_at_the_first_Save()
        Dim m As FrmTORLATOS = Start(1)
        m.txtSlowSpeedAmount.Text = "25"
        m.txtWeightInterval.Text = "2.5"
        Click(m.btnSaveToBoard)
        Assert.True(CBool(Field("Save_Board_Flag")))
        Assert.True(Until(Function() Not CBool(Field("Save_Board_Flag")), 60000))
        Assert.Equal({"25", "2.5"}, {Board(1091), Board(1098)})
        Assert.Equal({"25.00", "2.50"}, {m.txtSlowSpeedAmount.Text, m.txtWeightInterval.Text})
    End Sub

    <Theory, InlineData(1), InlineData(3)>
    Public Sub Job2_Ctrl_D_asks_at_the_start_and_with_Save_focused_Enter_focuses_Save_after_an_edit_and_Space_saves(ByVal iType As Integer)
        Dim m As FrmTORLATOS = Start(iType)
        Dim ask As Action = Sub() Press(m, "^d")
        Assert.Contains("default values", Answer("No", ask))
        Dim box As TextBox = If(iType = 1, m.txtSlowSpeedAmount, m.txtThreshold)
        box.Select()
        box.Text = "25"
        Press(m, "{ENTER}")
        Assert.True(m.btnSaveToBoard.Focused)
        Assert.Contains("default values", Answer("No", ask))
        Assert.True(Until(Function() m.btnSaveToBoard.Focused, 5000))   ' once the window is active again
        Press(m, " ")
        Assert.True(CBool(Field("Save_Board_Flag")))
    End Sub

    ''' <summary>Ctrl+L shows the language button with the missing files' line and hides both; an edit is then saved.</summary>
    <Fact>
    Public Sub Job4_after_Ctrl_L_twice_an_edit_enables_Save_and_Save_writes_it()
        Dim m As FrmTORLATOS = Start(3)
        Press(m, "^l")
        Assert.True(m.btnLang.Visible)
        Assert.Contains("Settings_Messages.txt", m.lblErrMessage.Text)
        Press(m, "^l")
        Assert.False(m.btnLang.Visible)
        m.txtThreshold.Select()
        m.txtThreshold.Text = "35"
        Press(m, "{ENTER}")
        Assert.True(m.btnSaveToBoard.Enabled And m.btnSaveToBoard.Focused)
        Press(m, " ")
        Assert.True(CBool(Field("Save_Board_Flag")))
        Assert.True(Until(Function() Not CBool(Field("Save_Board_Flag")), 60000))
        Assert.Equal("35", Board(1042))
    End Sub

    ''' <summary>The user's keys, typed once the main window is the active one again (keys go to the active window, and a message box just closed may leave none for a moment).</summary>
    Private Shared Sub Press(ByVal m As Form, ByVal sKeys As String)
        Assert.True(Until(Function() Form.ActiveForm Is m, 5000))
        SendKeys.SendWait(sKeys)
    End Sub

    ''' <summary>The user's mouse click (xdotool) on a control; a disabled one ignores it. The pause after it keeps the next click from making a double click.</summary>
    Private Shared Sub MouseClick(ByVal c As Control)
        Dim p As Point = c.PointToScreen(New Point(c.Width \ 2, c.Height \ 2))
        Process.Start("xdotool", "mousemove " & p.X & " " & p.Y & " click 1").WaitForExit()
        Until(Function() False, 700)
    End Sub

    ''' <summary>
    ''' The user edits Advanced's Delay again as soon as the first Save has read it back
    ''' and the box can be edited, and saves again once Save is enabled: both values are written.
    ''' </summary>
    <Fact>
    Public Sub Job5_a_second_Save_writes_the_Advanced_edit_made_after_the_first()
        Dim m As FrmTORLATOS = Start(1)
        m.BtnOutput4.PerformClick()
        Dim box As TextBox = m.frm_Output4.txtDelay_before_picking_up_the_Result
        box.Text = "150"
        MouseClick(m.btnSaveToBoard)
        Dim bSaved As Boolean
        Dim user As New Timer With {.Interval = 200}
        AddHandler user.Tick, Sub()
                                  If box.Text = "150" AndAlso box.BackColor = Color.White AndAlso box.Enabled Then box.Text = "200"
                                  If box.Text = "200" AndAlso m.btnSaveToBoard.Enabled AndAlso Not bSaved Then bSaved = True : MouseClick(m.btnSaveToBoard)
                              End Sub
        user.Start()
        Assert.True(Until(Function() bSaved AndAlso Not CBool(Field("Save_Board_Flag")), 90000))
        user.Dispose()
        Assert.Equal("200", Board(309))
    End Sub

    ''' <summary>Advanced edits taken back by its UnDo leave Save disabled; a click on it saves nothing, and a Setpoint edit is then written.</summary>
    <Fact>
    Public Sub Job5_after_Advanced_UnDo_Save_is_disabled_and_a_Setpoint_edit_is_written()
        Dim m As FrmTORLATOS = Start(1)
        m.BtnOutput4.PerformClick()
        Dim o As OUTPUT4 = m.frm_Output4
        o.txtDelay_before_picking_up_the_Result.Text = "150"
        o.txtOutput4onAfterEndFiLL.Text = "2500"
        o.btnUnReDo.PerformClick()
        Assert.Equal({"ReDo", "0", "3000"}, {o.btnUnReDo.Text, o.txtDelay_before_picking_up_the_Result.Text, o.txtOutput4onAfterEndFiLL.Text})
        Assert.False(m.btnSaveToBoard.Enabled)
        MouseClick(m.btnSaveToBoard)
        Assert.False(CBool(Field("Save_Board_Flag")))
        m.txtSetpoint1.Select()
        m.txtSetpoint1.Text = "700"
        Assert.True(m.btnSaveToBoard.Enabled)
        MouseClick(m.btnSaveToBoard)
        Assert.True(Until(Function() Not CBool(Field("Save_Board_Flag")), 60000))
        Assert.Equal("700", Board(1101))
    End Sub

    <Fact>
    Public Sub Job3_a_name_typed_into_the_library_box_lands_there_and_Advanced_opens_from_its_button()
        Dim m As FrmTORLATOS = Start(1)
        Click(m.ChkSave2Library)
        m.txtLibName.Select()   ' what a click into the box does
        Press(m, "Recipe")
        Assert.Contains("Recipe", m.txtLibName.Text)
        Assert.False(m.frm_Output4.Visible)
        Assert.Equal("3000", m.frm_Output4.txtOutput4onAfterEndFiLL.Text)
        Click(m.BtnOutput4)
        Assert.True(m.frm_Output4.Visible)
    End Sub

End Class
