''' <summary>
''' Sensors window opened by btnSensors: sensor in use, normally open/close, sensitivity and
''' polarity index. The main loop reads them when the window opens and saves them on its flag;
''' the boxes are checked and marked by the main form's Txt_box_Changed.
''' </summary>
Public Class FrmSensors
    Inherits System.Windows.Forms.Form

    Friend lblErrMessage As New Label With {.Left = 8, .Top = 150, .Width = 300}
    Friend WithEvents RBNormalyClose As New RadioButton With {.Text = "Normally close", .Left = 8, .Top = 8, .Width = 140}
    Friend RBNormalyOpen As New RadioButton With {.Text = "Normally open", .Left = 160, .Top = 8, .Width = 140}
    Private lblSensitivity As New Label With {.Text = "Sensitivity", .Left = 8, .Top = 34, .Width = 140, .Height = 16}
    Private lblPolarity As New Label With {.Text = "Polarity index", .Left = 160, .Top = 34, .Width = 140, .Height = 16}
    Friend WithEvents txtSensorSensitivity As New TextBox With {.Left = 8, .Top = 52, .Tag = "White"}
    Friend WithEvents txtSensorsIN_USE As New TextBox With {.Left = 8, .Top = 70, .Tag = "White", .Visible = False}
    Friend WithEvents TxtSensorPolarityIndex As New TextBox With {.Left = 160, .Top = 52, .Tag = "White"}
    Friend WithEvents chkSensorsIN_USE As New CheckBox With {.Text = "Sensors in use", .Left = 8, .Top = 80, .Width = 140}
    Friend WithEvents btnSaveToBoard As New NineRays.Win.Widgets.MultimediaButton With {.Text = "Save to Controller", .Left = 8, .Top = 110, .Width = 140, .Height = 26}
    ''' <summary>
    ''' Holds the three text boxes and the normally-close button, whose colours
    ''' Read_Sensors_parameters resets after each read.
    ''' </summary>
    Friend CollSensor As New Collection

    ' The registers are not in the code: chosen as in use 0/1, normally close 1 / open 0,
    ' sensitivity 0..100, polarity index 0..1, in registers that no other part uses
    ' (1141-1144 hold channel 1's non-linear table; the controller stand-in keeps any register).
    Private ReadOnly iReg() As Integer = {860, 861, 862, 863}
    ''' <summary>
    ''' Values last read from the board, in iReg order; the change markers and the save compare
    ''' against them.
    ''' </summary>
    Private fOld(3) As Single

    Public Sub New()
        Text = "Sensors"
        Controls.AddRange(New Control() {lblSensitivity, lblPolarity, lblErrMessage, RBNormalyClose, RBNormalyOpen, txtSensorSensitivity, txtSensorsIN_USE, TxtSensorPolarityIndex, chkSensorsIN_USE, btnSaveToBoard})
        For Each c As Control In New Control() {txtSensorSensitivity, txtSensorsIN_USE, TxtSensorPolarityIndex, RBNormalyClose}
            CollSensor.Add(c)
        Next
    End Sub

    Public Sub Read_Sensors_parameters()
        Dim s As String = ""
        For i As Integer = 0 To 3
            ' The main form writes each reply into LBLWork as scratch, and its text is parsed back
            ' to a Single.
            Master_M_Form.Read_LCIC_WIM("R" & iReg(i) & vbCr, Master_M_Form.LBLWork, "0.###", s, "0")
            fOld(i) = CSng(Master_M_Form.LBLWork.Text)
        Next
        ' For example, reads 1, 0, 50 and 1 tick the sensors box, select normally open, and show
        ' 50 and 1.
        txtSensorsIN_USE.Text = CStr(fOld(0))
        ' Only exactly 1 counts as in use; changing Checked raises CheckedChanged, which rewrites
        ' the hidden box as "1" or "0".
        chkSensorsIN_USE.Checked = (fOld(0) = 1)
        RBNormalyClose.Checked = (fOld(1) = 1)
        RBNormalyOpen.Checked = (fOld(1) = 0)
        txtSensorSensitivity.Text = CStr(fOld(2))
        TxtSensorPolarityIndex.Text = CStr(fOld(3))
        For Each c As Control In CollSensor
            ' After a read nothing looks changed: text boxes turn white, and the radio button
            ' takes the form's colour.
            c.BackColor = If(TypeOf c Is TextBox, Color.White, BackColor)
        Next
        ' Lets the main form recompute its overall changed state after the reset.
        Master_M_Form.Are_data_changed()
    End Sub

    ''' <summary>Writes the values that differ from those read, then reads them back.</summary>
    Public Sub SaveToBoard_Sensors_parameters()
        Dim s As String = ""
        ' Normally close maps to 1 and normally open to 0; CSng throws on text that is not a
        ' number.
        Dim fNew() As Single = {CSng(txtSensorsIN_USE.Text), If(RBNormalyClose.Checked, 1, 0), CSng(txtSensorSensitivity.Text), CSng(TxtSensorPolarityIndex.Text)}
        For i As Integer = 0 To 3
            ' Only changed registers are written; raising sensitivity from 50 to 60 sends only
            ' "W862" CR "60" CR.
            If fNew(i) <> fOld(i) Then Master_M_Form.Write_LCIC_WIM("W" & iReg(i) & vbCr & fNew(i) & vbCr, Master_M_Form.LBLWork, "0", s)
        Next
        ' The read-back refreshes fOld, so the saved values become the new baseline.
        Read_Sensors_parameters()
    End Sub

    Private Sub chkSensorsIN_USE_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSensorsIN_USE.CheckedChanged
        ' Keeps the hidden box in step with the check box, so its range check and change marker
        ' run.
        txtSensorsIN_USE.Text = If(chkSensorsIN_USE.Checked, "1", "0")
    End Sub

    Private Sub txtSensorsIN_USE_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSensorsIN_USE.TextChanged
        Master_M_Form.Txt_box_Changed(sender, 0, 1, fOld(0))
    End Sub

    Private Sub RBNormalyClose_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RBNormalyClose.CheckedChanged
        ' Turns gray when the choice differs from what was read; with fOld(1) = 1, selecting
        ' normally open grays it.
        RBNormalyClose.BackColor = If(RBNormalyClose.Checked = (fOld(1) = 1), BackColor, Color.LightGray)
        Master_M_Form.Are_data_changed()
    End Sub

    Private Sub txtSensorSensitivity_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSensorSensitivity.TextChanged
        Master_M_Form.Txt_box_Changed(sender, 0, 100, fOld(2))
    End Sub

    Private Sub TxtSensorPolarityIndex_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TxtSensorPolarityIndex.TextChanged
        Master_M_Form.Txt_box_Changed(sender, 0, 1, fOld(3))
    End Sub

    Private Sub btnSaveToBoard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveToBoard.Click
        ' Only raises the main form's flag, and its loop performs the save; without the correct
        ' password nothing happens.
        If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then Master_M_Form.Flag_Save_To_Board_Sensors_parameters = True
    End Sub

    Private Sub FrmSensors_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Re-enables the button that opened this window, so it can be opened again.
        Master_M_Form.btnSensors.Enabled = True
    End Sub
End Class
