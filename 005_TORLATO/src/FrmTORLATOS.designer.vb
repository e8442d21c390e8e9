Partial Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents LbLUnitOpticSensorTimeout As System.Windows.Forms.Label
    Friend WithEvents LbLOpticSensorTimeout As System.Windows.Forms.Label
    Friend WithEvents ContextMenuSelectAddress As System.Windows.Forms.ContextMenu
    Friend WithEvents CMenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents GrTimeout As System.Windows.Forms.GroupBox
    Friend WithEvents LbLTime_Limit_ms As System.Windows.Forms.Label
    Friend WithEvents LbLImpactLevel_wim As System.Windows.Forms.Label
    Friend WithEvents LbLSensitivity As System.Windows.Forms.Label
    Friend WithEvents GrPackageDitection As System.Windows.Forms.GroupBox
    Friend WithEvents btnSortRange As System.Windows.Forms.Button
    Friend WithEvents txtRangeSize As System.Windows.Forms.TextBox
    Friend WithEvents LbLRangeSize As System.Windows.Forms.Label
    Friend WithEvents ChkGroup As System.Windows.Forms.CheckBox
    Friend WithEvents GrGroup As System.Windows.Forms.GroupBox
    Friend WithEvents GrMachines As System.Windows.Forms.GroupBox
    Friend WithEvents ListboxGroup As System.Windows.Forms.ListBox
    Friend WithEvents GrPorts As System.Windows.Forms.GroupBox
    Friend WithEvents ListBoxPorts As System.Windows.Forms.ListBox
    Friend WithEvents btnSetGroup As System.Windows.Forms.Button
    Friend WithEvents GrStabilization As System.Windows.Forms.GroupBox
    Friend WithEvents TxtStabilizationTime As System.Windows.Forms.TextBox
    Friend WithEvents LBLUnitStabilizationTime As System.Windows.Forms.Label
    Friend WithEvents LBLStabilizationTime As System.Windows.Forms.Label
    Friend WithEvents LBLUnitStableDeltaWeight As System.Windows.Forms.Label
    Friend WithEvents LBLStableDeltaWeight As System.Windows.Forms.Label
    Friend WithEvents txtStableDeltaWeight As System.Windows.Forms.TextBox
    Friend WithEvents txtSortStabilizationTimeout As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LBLSortStabilizationTimeout As System.Windows.Forms.Label
    Friend WithEvents txtSampleRate As System.Windows.Forms.TextBox
    Friend WithEvents GrZeroResetTime As System.Windows.Forms.GroupBox
    Friend WithEvents LbLAverZeroTime_ms As System.Windows.Forms.Label
    Friend WithEvents LbLInput3_ZT_sec As System.Windows.Forms.Label
    Friend WithEvents txtAverZeroTime_ms As System.Windows.Forms.TextBox
    Friend WithEvents txtInput3_ZT_sec As System.Windows.Forms.TextBox
    Friend WithEvents LbLResetInp4Time As System.Windows.Forms.Label
    Friend WithEvents txtResetInp4Time As System.Windows.Forms.TextBox
    Friend WithEvents btnLiW_Information As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents btnSensors As System.Windows.Forms.Button
    Public WithEvents txtSetPointIndex As System.Windows.Forms.TextBox
    Friend WithEvents BtnOutput4 As System.Windows.Forms.Button
    Public WithEvents chkSplitted_1st_Batch As System.Windows.Forms.CheckBox
    Friend WithEvents MenuSetToDefaultParameters As System.Windows.Forms.MenuItem
    Friend WithEvents LbLSpeedCorrectionFactor As System.Windows.Forms.Label
    Friend WithEvents txtSpeedCorrectionFactor As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveToBoard As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents txtRecoveryTimeout As System.Windows.Forms.TextBox
    Friend WithEvents LbLUnitRecoveryTimeout As System.Windows.Forms.Label
    Friend WithEvents LbLTimeoutMessage As System.Windows.Forms.Label
    Friend WithEvents TimerPasswordTimeout As System.Windows.Forms.Timer
    Friend WithEvents txtTime_Limit_ms As System.Windows.Forms.TextBox
#End Region

End Class
