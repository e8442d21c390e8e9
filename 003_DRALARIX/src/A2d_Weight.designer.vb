Partial Class A2d_Weight
    Inherits System.Windows.Forms.Form

    Friend WithEvents LbLWheelRightBase As System.Windows.Forms.Label
    Friend WithEvents LbLWheelLeftBase As System.Windows.Forms.Label
    Friend WithEvents GrScaleLeft As System.Windows.Forms.GroupBox
    Friend WithEvents GrSetZeroWgtToLeft As System.Windows.Forms.GroupBox
    Friend WithEvents btnZeroManualBase As System.Windows.Forms.Button
    Friend WithEvents picZeroFromBase As System.Windows.Forms.PictureBox
    Friend WithEvents btnZeroCalibBase As System.Windows.Forms.Button
    Friend WithEvents GrCurrWgtLeft As System.Windows.Forms.GroupBox
    Friend WithEvents DLedCurWgtLeft As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents btnDoAxle As System.Windows.Forms.Button
    Friend WithEvents btnDeleteAxle As System.Windows.Forms.Button
    Friend WithEvents GrTruckID As System.Windows.Forms.GroupBox
    Friend WithEvents txtTruckID As System.Windows.Forms.TextBox
    Friend WithEvents btnChangeTruckID As System.Windows.Forms.Button
    Friend WithEvents btnLED As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents VScrollBarAxlesAll As System.Windows.Forms.VScrollBar
    Friend WithEvents btnShowTruckSummary As System.Windows.Forms.Button
    Friend WithEvents btnShowLastAxle As System.Windows.Forms.Button
    Friend WithEvents LbLAxlesHelpBase As System.Windows.Forms.Label
    Friend WithEvents LbLToolTip As System.Windows.Forms.Label
    Friend WithEvents LbLAutoSize As System.Windows.Forms.Label
    Friend WithEvents GrPortName As System.Windows.Forms.GroupBox
    Public WithEvents LbLShortPortName As System.Windows.Forms.Label
    Friend WithEvents btnSuspendResume As System.Windows.Forms.Button
    Friend WithEvents TimerMainLoop As System.Windows.Forms.Timer
    Public WithEvents txt329AllowChangeAZlinits As System.Windows.Forms.TextBox
    Public WithEvents txt312AllowChangeAZlinits As System.Windows.Forms.TextBox
End Class
