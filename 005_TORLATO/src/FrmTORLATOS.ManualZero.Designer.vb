Partial Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    Friend WithEvents GrShowStaticParameters As System.Windows.Forms.GroupBox
    Friend WithEvents btnShowStaticModeParam As System.Windows.Forms.Button
    Friend WithEvents LbL_UnitMinTimeOnScaleMs As System.Windows.Forms.Label
    Friend WithEvents TimerMainLoop As System.Windows.Forms.Timer
    Public WithEvents LbLFilter As System.Windows.Forms.Label
    Friend WithEvents txtMinTimeOnScaleMs As System.Windows.Forms.TextBox
    Friend WithEvents LbLMaxTimeBTW_LR As System.Windows.Forms.Label
    Friend WithEvents LbL_UnitMaxTimeBTW_LR As System.Windows.Forms.Label
    Friend WithEvents txtMaxTimeBTW_LR As System.Windows.Forms.TextBox
    Friend WithEvents LblMinTimeOnScaleMs As System.Windows.Forms.Label
    Friend WithEvents LbLChannel As System.Windows.Forms.Label
    Friend WithEvents cbxInput3xStatus As System.Windows.Forms.ComboBox
    Friend WithEvents LbLInput4Mode As System.Windows.Forms.Label
    Friend WithEvents cbxInput4Status As System.Windows.Forms.ComboBox
    Friend WithEvents txtInput4Status As System.Windows.Forms.TextBox
    Friend WithEvents txtAllowByMZ_ChangeAZLimits As System.Windows.Forms.TextBox
    Friend WithEvents txtAllowChangeAZ_Limits As System.Windows.Forms.TextBox
    Friend WithEvents txtMinMaxLimitationType As System.Windows.Forms.TextBox
    Friend WithEvents RB_Floating As System.Windows.Forms.RadioButton
    Friend WithEvents RB_SemiFloating As System.Windows.Forms.RadioButton
    Friend WithEvents GrMinMaxLimitationType As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Fixed As System.Windows.Forms.RadioButton
    Friend WithEvents LbLCloseManualZero As System.Windows.Forms.Label
    Friend WithEvents btnMore As System.Windows.Forms.Button
    Friend WithEvents LbLUnitMaxZeroShift As System.Windows.Forms.Label
    Friend WithEvents txtMaxZeroShift As System.Windows.Forms.TextBox
    Friend WithEvents LbLMaxZeroShift As System.Windows.Forms.Label
    Friend WithEvents GrManualZero As System.Windows.Forms.GroupBox
    Friend WithEvents DLED_WGT As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents btnLang As System.Windows.Forms.Button
    Friend WithEvents CMLang As System.Windows.Forms.ContextMenu
    Friend WithEvents ChkWiMmodeStartByReset As System.Windows.Forms.CheckBox
    Friend WithEvents btnWeightCorrFactor As System.Windows.Forms.Button
    Friend WithEvents LbLInput3Mode As System.Windows.Forms.Label
    Friend WithEvents txtInput3Status As System.Windows.Forms.TextBox
    Friend WithEvents TimerMenu As System.Windows.Forms.Timer
End Class
