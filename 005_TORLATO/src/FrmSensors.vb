''' <summary>
''' Sensors window opened by btnSensors: only the controls the main form reaches.
''' </summary>
Public Class FrmSensors
    Inherits System.Windows.Forms.Form

    Friend lblErrMessage As New Label With {.Left = 8, .Top = 150, .Width = 300}
    Friend RBNormalyClose As New RadioButton With {.Text = "Normally close", .Left = 8, .Top = 8, .Width = 140}
    Friend RBNormalyOpen As New RadioButton With {.Text = "Normally open", .Left = 160, .Top = 8, .Width = 140}
    Friend txtSensorSensitivity As New TextBox With {.Left = 8, .Top = 40}
    Friend txtSensorsIN_USE As New TextBox With {.Left = 8, .Top = 70}
    Friend TxtSensorPolarityIndex As New TextBox With {.Left = 160, .Top = 40}
    Friend chkSensorsIN_USE As New CheckBox With {.Text = "Sensors in use", .Left = 160, .Top = 70, .Width = 140}
    Friend btnSaveToBoard As New NineRays.Win.Widgets.MultimediaButton With {.Text = "Save to Controller", .Left = 8, .Top = 110, .Width = 140}
    Friend CollSensor As New Collection

    Public Sub New()
        Text = "Sensors"
        Controls.AddRange(New Control() {lblErrMessage, RBNormalyClose, RBNormalyOpen, txtSensorSensitivity, txtSensorsIN_USE, TxtSensorPolarityIndex, chkSensorsIN_USE, btnSaveToBoard})
        For Each c As Control In New Control() {txtSensorSensitivity, txtSensorsIN_USE, TxtSensorPolarityIndex}
            CollSensor.Add(c)
        Next
    End Sub
End Class
