Imports System.Math
Imports SDManager

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form
#Region "Controls"
    ''' <summary>
    ''' Public fields can be read and reassigned by code in other assemblies that holds this form,
    ''' so renaming or retyping them can break callers outside this project.
    ''' </summary>
    Public WithEvents FraFillingDefinition As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Like every field here, this is declared WithEvents, so any handler tied to this name by a
    ''' Handles clause follows whichever GroupBox is assigned to it next. A field left as Nothing
    ''' raises no events at all.
    ''' </summary>
    Public WithEvents GrLibrary As System.Windows.Forms.GroupBox
    Public WithEvents ChkSave2Library As System.Windows.Forms.CheckBox
    Public WithEvents txtLibName As System.Windows.Forms.TextBox
    Public WithEvents ChkLazyFillingActive As System.Windows.Forms.CheckBox
    Public WithEvents fraStabilizationCriterion As System.Windows.Forms.GroupBox
    Public WithEvents LbLStabilizationTimeoutUnit As System.Windows.Forms.Label
    Public WithEvents LbLTareTime_msUnit As System.Windows.Forms.Label
    Public WithEvents LbLUnitDeltaWeight As System.Windows.Forms.Label
    ''' <summary>
    ''' TextBox.Text is always a string and may be empty, so any code that turns this timeout into a
    ''' number must cope with empty or non-numeric input.
    ''' </summary>
    Public WithEvents txtStabilizationTimeout As System.Windows.Forms.TextBox
    Public WithEvents LbLStabilizationTimeout As System.Windows.Forms.Label
    Public WithEvents txtDeltaTime_ms As System.Windows.Forms.TextBox
    Public WithEvents LbLDeltaTime_ms As System.Windows.Forms.Label
    Public WithEvents txtWeightInterval As System.Windows.Forms.TextBox
    Public WithEvents LbLDeltaWeight As System.Windows.Forms.Label
    Public WithEvents fraFastSpeedConfig As System.Windows.Forms.GroupBox
    Public WithEvents FraFast As System.Windows.Forms.GroupBox

    Public WithEvents LbLOutput1 As System.Windows.Forms.Label
    Public WithEvents LbLOut1out2 As System.Windows.Forms.Label
    ''' <summary>
    ''' A RadioButton with AutoCheck only clears siblings in the same parent container, so both
    ''' options must stay in one container to remain an either-or choice.
    ''' </summary>
    Public WithEvents _Option1_2 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Pairs with _Option1_2. With AutoCheck on, checking one clears the other, and both raise
    ''' CheckedChanged, so a single handler wired to both runs twice on each switch and should test
    ''' Checked before acting.
    ''' </summary>
    Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
    Public WithEvents FraSlow As System.Windows.Forms.GroupBox
    Public WithEvents lblOut2Opt2 As System.Windows.Forms.Label
    Public WithEvents lblOut2Opt1 As System.Windows.Forms.Label
    Public WithEvents FraWgt_time As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The three setpoints are separate TextBox fields rather than an array, so code that reads or
    ''' validates all of them must name each one, and adding a fourth setpoint means adding another
    ''' field.
    ''' </summary>
    Public WithEvents txtSetpoint1 As System.Windows.Forms.TextBox
    Public WithEvents txtSetpoint3 As System.Windows.Forms.TextBox
    Public WithEvents txtSetpoint2 As System.Windows.Forms.TextBox
    Public WithEvents txtFill_Timeout_sec As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents LbLTimeoutUnit As System.Windows.Forms.Label
    Public WithEvents LblTimeout As System.Windows.Forms.Label
    Public WithEvents txtFill_Timeout As System.Windows.Forms.TextBox
    Public WithEvents LbLUnitSlowAmount As System.Windows.Forms.Label
    Public WithEvents LbLUnitSetPoint As System.Windows.Forms.Label
    Public WithEvents txtSlowSpeedAmount As System.Windows.Forms.TextBox
    Public WithEvents ChkAutoCorrection As System.Windows.Forms.CheckBox
    Public WithEvents txtBufferSize As System.Windows.Forms.TextBox
    Public WithEvents LbLSlowAmount As System.Windows.Forms.Label
    Public WithEvents LbLTargetAmount As System.Windows.Forms.Label
    Public WithEvents LbLCounterPar As System.Windows.Forms.Label
    Public WithEvents FraValidationLimits As System.Windows.Forms.GroupBox
    Public WithEvents LbLUnitLoLim As System.Windows.Forms.Label
    ''' <summary>
    ''' The upper limit arrives as text like every other value on this form, so comparing it with a
    ''' weight needs a numeric parse first; comparing the strings would rank "9" above "10".
    ''' </summary>
    Public WithEvents txtHiLimit As System.Windows.Forms.TextBox
    Public WithEvents txtStartFromNumber As System.Windows.Forms.TextBox
    Public WithEvents LbLHiLimit As System.Windows.Forms.Label
    Public WithEvents lbLStartFromNumber As System.Windows.Forms.Label
    ''' <summary>
    ''' A GroupBox only draws a captioned border around its children. Any either-or behaviour among
    ''' controls placed in it comes from RadioButton AutoCheck, not from the box itself.
    ''' </summary>
    Public WithEvents FraFillingBy As System.Windows.Forms.GroupBox
#End Region
End Class
