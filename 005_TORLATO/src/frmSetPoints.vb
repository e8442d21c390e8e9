''' <summary>
''' General Setpoints: hosts the four output panels OUTSTR(1..4), reads them from the controller
''' when it opens and writes the changed ones on Save.
''' </summary>
Public Class frmSetPoints
    Inherits System.Windows.Forms.Form

    Friend ProgressBar1 As New ProgressBar With {.Left = 8, .Top = 236, .Width = 560, .Visible = False}
    Friend txtWork As New TextBox With {.Visible = False}
    Friend LbLWiM_modeIndication As New Label With {.Text = "WiM-mode Indication:", .Top = 204, .Width = 140}
    Friend txtWiM_modeIndication As New TextBox With {.Top = 202, .Width = 40}
    Friend ChkEnableGenSPinMode As New CheckBox With {.Text = "Enable General Setpoints in WiM-mode", .Top = 180, .Width = 300}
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
        Master_M_Form.Read_Setpoint_parameters()
        SPActive_Flag = True
    End Sub

    ''' <summary>True when a panel holds an edited (grey) value.</summary>
    Public Function Are_data_changed() As Boolean
        Dim b As Boolean = False
        For i As Integer = 1 To 4
            b = b Or OUTSTR(i).txtSetpoint.BackColor.Equals(Color.LightGray) Or OUTSTR(i).CbxOutputMode.BackColor.Equals(Color.LightGray)
        Next
        Do_Button_Enabled(btnSaveToBord, b)
        Return b
    End Function

    ''' <summary>Range check of a setpoint box, done by the main form's check.</summary>
    Public Function Txt_box_Changed(ByVal sender As Object, ByVal Min As Single, ByVal max As Single, ByVal OldValue As Single) As Boolean
        Return Master_M_Form.Txt_box_Changed(sender, Min, max, OldValue)
    End Function

    Public Sub Do_txt_enabled(ByVal FT As Boolean)
        For i As Integer = 1 To 4
            OUTSTR(i).txtSetpoint.Enabled = FT
            OUTSTR(i).CbxOutputMode.Enabled = FT
        Next
        txtWiM_modeIndication.Enabled = FT
        ChkEnableGenSPinMode.Enabled = FT
    End Sub

    Private Sub btnSaveToBord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveToBord.Click
        Master_M_Form.SaveToBoard_Setpoint_parameters()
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
