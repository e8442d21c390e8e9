' Declares the control fields of a Windows Forms form: a progress bar, a check box, labels, text
' boxes, buttons, group boxes, two context menus, two timers and two digital LED widgets. Each
' field is WithEvents, so methods of the class can bind to its events with Handles clauses.
Imports System.Threading
Imports System
Imports System.Drawing.Drawing2D
Imports System.Xml.XPath


Partial Public Class frm_ELRELIO_4CH_CALIB

    Inherits System.Windows.Forms.Form

    Friend WithEvents ProgressBarLC As System.Windows.Forms.ProgressBar
    Friend WithEvents ChkFast_digital_calibration As System.Windows.Forms.CheckBox
    Friend WithEvents LbLLastTypeCalib As System.Windows.Forms.Label
    Friend WithEvents LlblCC As System.Windows.Forms.Label
    Friend WithEvents LbLGainStep1Capt As System.Windows.Forms.Label
    Friend WithEvents CMLang As System.Windows.Forms.ContextMenu
    Friend WithEvents LbLLoadCellOutput_SIM As System.Windows.Forms.Label
    Friend WithEvents LbLZeroVoltage_REAL_unit As System.Windows.Forms.Label
    Friend WithEvents txtZeroBalance_REAL As System.Windows.Forms.TextBox
    Friend WithEvents LbLZeroBalance As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can update these
    ''' controls without Invoke.
    ''' </summary>
    Friend WithEvents TimerFastDigCalib As System.Windows.Forms.Timer
    Friend WithEvents btnLang As System.Windows.Forms.Button
    Friend WithEvents LbLGainStep1Val As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the Friend fields, this text box is Public, so code outside this assembly can also
    ''' reach it.
    ''' </summary>
    Public WithEvents txtWork As System.Windows.Forms.TextBox
    Friend WithEvents btnNLAdjustment As System.Windows.Forms.Button
    Friend WithEvents LbLbtnNLAdjustment As System.Windows.Forms.Label
    Friend WithEvents cmShowAllChannalsWgt As System.Windows.Forms.ContextMenu
    Friend WithEvents GrShowAllChannels As System.Windows.Forms.GroupBox
    Friend WithEvents GrChannel1 As System.Windows.Forms.GroupBox
    Friend WithEvents GrChannel2 As System.Windows.Forms.GroupBox
    Friend WithEvents LED_Chan2Wgt As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents LED_Chan1Wgt As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents TimerMainLoop As System.Windows.Forms.Timer
End Class
