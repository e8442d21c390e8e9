''' <summary>
''' General Setpoints: hosts the four output panels OUTSTR(1..4), reads them from the controller
''' when it opens and writes the changed ones on Save.
''' </summary>
Public Class frmSetPoints
    Inherits System.Windows.Forms.Form

    Friend ProgressBar1 As New ProgressBar With {.Left = 8, .Top = 236, .Width = 560, .Visible = False}
    Friend txtWork As New TextBox With {.Visible = False}
    Friend LbLWiM_modeIndication As New Label With {.Text = "WiM-mode Indication:", .Top = 204, .Width = 140}
    Friend WithEvents txtWiM_modeIndication As New TextBox With {.Top = 202, .Width = 40}
    Friend WithEvents ChkEnableGenSPinMode As New CheckBox With {.Text = "Enable General Setpoints in WiM-mode", .Top = 180, .Width = 300}
    Friend WithEvents btnSaveToBord As New NineRays.Win.Widgets.MultimediaButton With {.Text = "Save to Controller", .Left = 8, .Top = 190, .Width = 140, .Height = 36}
    Friend toolTipSP As New ToolTip
    Friend lblErrMessage As New Label With {.Left = 8, .Top = 262, .Width = 560}
    Friend Flag_Before_Read_Board_SP As Boolean
    Friend Ctrl_InvalidParamControl_SP As Control
    ''' <summary>Output 1's panel, labelled by Do_Names_for_FrmSetPoints.</summary>
    Friend GrOutput, LbLSetpoint, CbxOutputMode, LbLOutputMode As Control

    Public Sub New()
        Text = Messages.csGeneral_Setpoints
        ClientSize = New Size(580, 290)
        Controls.AddRange(New Control() {ProgressBar1, txtWork, LbLWiM_modeIndication, txtWiM_modeIndication, ChkEnableGenSPinMode, btnSaveToBord, lblErrMessage})
        For i As Integer = 1 To 4
            OUTSTR(i).Index = i
            OUTSTR(i).LanroBexOutput.Text = CStr(i)
            OUTSTR(i).LanroBexOutput.Text_Off = CStr(i)
            OUTSTR(i).GrOutput.Location = New Point(8 + 140 * (i - 1), 8)
            Controls.Add(OUTSTR(i).GrOutput)
        Next
        GrOutput = OUTSTR(1).GrOutput : LbLSetpoint = OUTSTR(1).LbLSetpoint
        CbxOutputMode = OUTSTR(1).CbxOutputMode : LbLOutputMode = OUTSTR(1).LbLOutputMode
    End Sub

    Private Sub frmSetPoints_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Do_Names_for_FrmSetPoints()
        For i As Integer = 1 To 4
            OUTSTR(i).GrOutput.Text = GrOutput_Txt.Replace("XXXXX", CStr(i))
        Next
        ' The panels turn the mode codes 0/1 into their names only while active; the main loop reads.
        SPActive_Flag = True
        ReadFromBoard_SetPoints_Flag = True
    End Sub

    ''' <summary>True when a panel holds an edited (grey) value.</summary>
    Public Function Are_data_changed() As Boolean
        Dim b As Boolean = txtWiM_modeIndication.BackColor.Equals(Color.LightGray) Or ChkEnableGenSPinMode.BackColor.Equals(Color.LightGray)
        For i As Integer = 1 To 4
            b = b Or OUTSTR(i).txtSetpoint.BackColor.Equals(Color.LightGray) Or OUTSTR(i).CbxOutputMode.BackColor.Equals(Color.LightGray)
        Next
        Do_Button_Enabled(btnSaveToBord, b)
        Return b
    End Function

    ''' <summary>
    ''' Range check of a setpoint box, done by the main form's check (which disables this window too);
    ''' its message shows here, and an invalid box stays the only one enabled.
    ''' </summary>
    Public Function Txt_box_Changed(ByVal sender As Object, ByVal Min As Single, ByVal max As Single, ByVal OldValue As Single) As Boolean
        Dim bOK As Boolean = Master_M_Form.Txt_box_Changed(sender, Min, max, OldValue)
        lblErrMessage.Text = Master_M_Form.lblErrMessage.Text
        Ctrl_InvalidParamControl_SP = If(bOK, Nothing, CType(sender, Control))
        Do_txt_enabled(bOK)
        If Not bOK Then Enabled = True : sender.Enabled = True : Do_Button_Enabled(btnSaveToBord, False)
        Return bOK
    End Function

    Public Sub Do_txt_enabled(ByVal FT As Boolean)
        For i As Integer = 1 To 4
            OUTSTR(i).txtSetpoint.Enabled = FT And OUTSTR(i).CbxOutputMode.Text = cSetpoint
            OUTSTR(i).CbxOutputMode.Enabled = FT
        Next
        txtWiM_modeIndication.Enabled = FT
        ChkEnableGenSPinMode.Enabled = FT
    End Sub

    ''' <summary>WiM-mode indication: the output (0 = none, 1-4) that shows the WiM mode.</summary>
    Private Sub txtWiM_modeIndication_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtWiM_modeIndication.TextChanged
        If Flag_Read_Setpoint_parameters Then Txt_box_Changed(sender, 0, 4, iWiMmodeIndication)
    End Sub

    ''' <summary>General setpoints in WiM mode: 10 = enabled, 0 = not.</summary>
    Private Sub ChkEnableGenSPinMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChkEnableGenSPinMode.Click
        iNewEnabledSPinWiMmode = If(ChkEnableGenSPinMode.Checked, 10, 0)
        ChkEnableGenSPinMode.BackColor = If(iNewEnabledSPinWiMmode = iOldEnabledSPinWiMmode, BackColor, Color.LightGray)
        Are_data_changed()
    End Sub

    Private Sub btnSaveToBord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveToBord.Click
        SaveToBoard_SetPoints_Flag = True
    End Sub

    ''' <summary>No close while the main loop reads the setpoints into the panels.</summary>
    Private Sub frmSetPoints_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = Flag_Before_Read_Board_SP
    End Sub

    Private Sub frmSetPoints_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        For i As Integer = 1 To 4
            Controls.Remove(OUTSTR(i).GrOutput)
        Next
        SPActive_Flag = False
        SetpointForm = Nothing
        Master_M_Form.MenuSetpoints.Enabled = True
    End Sub
End Class
