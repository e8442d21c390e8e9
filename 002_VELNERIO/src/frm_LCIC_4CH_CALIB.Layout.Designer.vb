#Region " Imports "

Imports System.Threading
Imports System.IO.Ports
Imports NineRays.Win.Widgets
Imports CTABS


#End Region

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_LCIC_4CH_CALIB))
        Me.GrBoxParameters = New System.Windows.Forms.GroupBox
        Me.LbLZeroVoltage_REAL_unit = New System.Windows.Forms.Label
        Me.LbLLastTypeCalib = New System.Windows.Forms.Label
        Me.txtLoadCellmV_V_REAL = New System.Windows.Forms.TextBox
        Me.txtZeroBalance_REAL = New System.Windows.Forms.TextBox
        Me.LbLZeroBalance = New System.Windows.Forms.Label
        Me.ChkFast_digital_calibration = New System.Windows.Forms.CheckBox
        Me.txtCalib_Name = New System.Windows.Forms.TextBox
        Me.LbLCalibName = New System.Windows.Forms.Label
        Me.LbLResolutionUnit = New System.Windows.Forms.Label
        Me.LbLMaxUnit = New System.Windows.Forms.Label
        Me.LbLFullUnit = New System.Windows.Forms.Label
        Me.LbLmV_V = New System.Windows.Forms.Label
        Me.CbxResolution = New System.Windows.Forms.ComboBox
        Me.txtLoadCellsCapacity = New System.Windows.Forms.TextBox
        Me.LbLResolution = New System.Windows.Forms.Label
        Me.txtMaximumLoad = New System.Windows.Forms.TextBox
        Me.LbLMaximumLoad = New System.Windows.Forms.Label
        Me.LbLLoadCellsCapacity = New System.Windows.Forms.Label
        Me.Cbx_Unit = New System.Windows.Forms.ComboBox
        Me.LbL_Unit = New System.Windows.Forms.Label
        Me.CbxLoadCellmV_V = New System.Windows.Forms.ComboBox
        Me.LbLLoadCellmV_V = New System.Windows.Forms.Label
        Me.TmrLCIC_ResponceSimulator = New System.Windows.Forms.Timer(Me.components)
        Me.GrLastCalibration = New System.Windows.Forms.GroupBox
        Me.LBLCalib_SerialNumber = New System.Windows.Forms.Label
        Me.LbLSerialNumberD = New System.Windows.Forms.Label
        Me.LbLCalibrationName = New System.Windows.Forms.Label
        Me.LbLCalibrationNameD = New System.Windows.Forms.Label
        Me.LbLMaximumLoad_S1 = New System.Windows.Forms.Label
        Me.LbLMaximumLoad_S1_D = New System.Windows.Forms.Label
        Me.LbLLoadCellsCapacity_S1 = New System.Windows.Forms.Label
        Me.LbLLoadCellsCapacity_S1_D = New System.Windows.Forms.Label
        Me.LbLLoadCellmV_V_S1 = New System.Windows.Forms.Label
        Me.LbLLoadCellmV_V_S1_D = New System.Windows.Forms.Label
        Me.LbLResolution_S1 = New System.Windows.Forms.Label
        Me.LbLResolution_S1_D_unit = New System.Windows.Forms.Label
        Me.LbLCalibTime = New System.Windows.Forms.Label
        Me.LbLCalibDate = New System.Windows.Forms.Label
        Me.LbLCalibEfficiencyOld = New System.Windows.Forms.Label
        Me.lbLCalib_EfficiencyDold = New System.Windows.Forms.Label
        Me.LbLCounter = New System.Windows.Forms.Label
        Me.LbLCounterD = New System.Windows.Forms.Label
        Me.LbLZeroA2D_C_LC = New System.Windows.Forms.Label
        Me.LbLZeroA2D_LC = New System.Windows.Forms.Label
        Me.LbLGainStep1Capt = New System.Windows.Forms.Label
        Me.LbLGainStep1Val = New System.Windows.Forms.Label
        Me.LbLTime = New System.Windows.Forms.Label
        Me.LbLDate = New System.Windows.Forms.Label
        Me.GrNewCalibration = New System.Windows.Forms.GroupBox
        Me.LbLCalibEfficiency = New System.Windows.Forms.Label
        Me.lbLCalib_EfficiencyD = New System.Windows.Forms.Label
        Me.LbLGainC_NC = New System.Windows.Forms.Label
        Me.LbLGain_NC = New System.Windows.Forms.Label
        Me.LbLZeroA2DC = New System.Windows.Forms.Label
        Me.LbLZeroA2D = New System.Windows.Forms.Label
        Me.GrCurrentReading = New System.Windows.Forms.GroupBox
        Me.cmShowAllChannalsWgt = New System.Windows.Forms.ContextMenu
        Me.lblErrMessage = New System.Windows.Forms.Label
        Me.btnSuspendResume = New System.Windows.Forms.Button
        Me.txtA2D_Fast = New System.Windows.Forms.TextBox
        Me.DLED_A2D = New NineRays.Win.Widgets.DigitalLED
        Me.LbLA2DPoints = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.LbLStability = New System.Windows.Forms.Label
        Me.LbLUnitWgt = New System.Windows.Forms.Label
        Me.LbLWeight_C = New System.Windows.Forms.Label
        Me.LbLStabilityComments = New System.Windows.Forms.Label
        Me.DLED_Weight = New NineRays.Win.Widgets.DigitalLED
        Me.LbLWeight = New System.Windows.Forms.Label
        Me.GrZero = New System.Windows.Forms.GroupBox
        Me.lblNewZero = New System.Windows.Forms.Label
        Me.LbLZeroZeroA2D = New System.Windows.Forms.Label
        Me.btnZero = New System.Windows.Forms.Button
        Me.LbLClickZero = New System.Windows.Forms.Label
        Me.GrSteps = New System.Windows.Forms.GroupBox
        Me.ProgressBarLC = New System.Windows.Forms.ProgressBar
        Me.ChkSave2Library = New System.Windows.Forms.CheckBox
        Me.btnSkip = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.GrWeight = New System.Windows.Forms.GroupBox
        Me.txtA2D_Wgt_Aver = New System.Windows.Forms.TextBox
        Me.LbLUnitZero = New System.Windows.Forms.Label
        Me.txtSpecifyWeight = New System.Windows.Forms.TextBox
        Me.btnReady = New System.Windows.Forms.Button
        Me.LbLClickWeight = New System.Windows.Forms.Label
        Me.LbLSpecifyWeight = New System.Windows.Forms.Label
        Me.LbLNext = New System.Windows.Forms.Label
        Me.LbLWarning = New System.Windows.Forms.Label
        Me.txtStatus = New System.Windows.Forms.TextBox
        Me.clstPorts = New System.Windows.Forms.CheckedListBox
        Me.LbLNext2 = New System.Windows.Forms.Label
        Me.LBLWork = New System.Windows.Forms.Label
        Me.btnLibrary = New System.Windows.Forms.Button
        Me.Gr_SerialNumber = New System.Windows.Forms.GroupBox
        Me.LlblCC = New System.Windows.Forms.Label
        Me.txtLoadCellOutput_SIM = New System.Windows.Forms.TextBox
        Me.LbLLoadCellOutput_SIM = New System.Windows.Forms.Label
        Me.ChkSIM_CALIB = New System.Windows.Forms.CheckBox
        Me.txtCalibCounter = New System.Windows.Forms.TextBox
        Me.btnSerialNumber = New System.Windows.Forms.Button
        Me.txtSerialNumber = New System.Windows.Forms.TextBox
        Me.GrPortName = New System.Windows.Forms.GroupBox
        Me.LbLShortPortName = New System.Windows.Forms.Label
        Me.LbLAutoSize = New System.Windows.Forms.Label
        Me.GrBaudrate = New System.Windows.Forms.GroupBox
        Me.LbLBaudRate = New System.Windows.Forms.Label
        Me.ContextMenuSelectAddress = New System.Windows.Forms.ContextMenu
        Me.TxtBoardResetByInp4 = New System.Windows.Forms.TextBox
        Me.TimerPasswordTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.LbLTimeoutMessage = New System.Windows.Forms.Label
        Me.TimerFastDigCalib = New System.Windows.Forms.Timer(Me.components)
        Me.btnLang = New System.Windows.Forms.Button
        Me.CMLang = New System.Windows.Forms.ContextMenu
        Me.txtWork = New System.Windows.Forms.TextBox
        Me.btnNLAdjustment = New System.Windows.Forms.Button
        Me.LbLbtnNLAdjustment = New System.Windows.Forms.Label
        Me.GrShowAllChannels = New System.Windows.Forms.GroupBox
        Me.GrChannel2 = New System.Windows.Forms.GroupBox
        Me.LED_Chan2Wgt = New NineRays.Win.Widgets.DigitalLED
        Me.GrChannel1 = New System.Windows.Forms.GroupBox
        Me.LED_Chan1Wgt = New NineRays.Win.Widgets.DigitalLED
        Me.TimerMainLoop = New System.Windows.Forms.Timer(Me.components)
        Me.GrBoxParameters.SuspendLayout()
        Me.GrLastCalibration.SuspendLayout()
        Me.GrNewCalibration.SuspendLayout()
        Me.GrCurrentReading.SuspendLayout()
        Me.GrZero.SuspendLayout()
        Me.GrSteps.SuspendLayout()
        Me.GrWeight.SuspendLayout()
        Me.Gr_SerialNumber.SuspendLayout()
        Me.GrPortName.SuspendLayout()
        Me.GrBaudrate.SuspendLayout()
        Me.GrShowAllChannels.SuspendLayout()
        Me.GrChannel2.SuspendLayout()
        Me.GrChannel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrBoxParameters
        '
        Me.GrBoxParameters.AccessibleRole = System.Windows.Forms.AccessibleRole.TitleBar
        Me.GrBoxParameters.Controls.Add(Me.LbLZeroVoltage_REAL_unit)
        Me.GrBoxParameters.Controls.Add(Me.LbLLastTypeCalib)
        Me.GrBoxParameters.Controls.Add(Me.txtLoadCellmV_V_REAL)
        Me.GrBoxParameters.Controls.Add(Me.txtZeroBalance_REAL)
        Me.GrBoxParameters.Controls.Add(Me.LbLZeroBalance)
        Me.GrBoxParameters.Controls.Add(Me.ChkFast_digital_calibration)
        Me.GrBoxParameters.Controls.Add(Me.txtCalib_Name)
        Me.GrBoxParameters.Controls.Add(Me.LbLCalibName)
        Me.GrBoxParameters.Controls.Add(Me.LbLResolutionUnit)
        Me.GrBoxParameters.Controls.Add(Me.LbLMaxUnit)
        Me.GrBoxParameters.Controls.Add(Me.LbLFullUnit)
        Me.GrBoxParameters.Controls.Add(Me.LbLmV_V)
        Me.GrBoxParameters.Controls.Add(Me.CbxResolution)
        Me.GrBoxParameters.Controls.Add(Me.txtLoadCellsCapacity)
        Me.GrBoxParameters.Controls.Add(Me.LbLResolution)
        Me.GrBoxParameters.Controls.Add(Me.txtMaximumLoad)
        Me.GrBoxParameters.Controls.Add(Me.LbLMaximumLoad)
        Me.GrBoxParameters.Controls.Add(Me.LbLLoadCellsCapacity)
        Me.GrBoxParameters.Controls.Add(Me.Cbx_Unit)
        Me.GrBoxParameters.Controls.Add(Me.LbL_Unit)
        Me.GrBoxParameters.Controls.Add(Me.CbxLoadCellmV_V)
        Me.GrBoxParameters.Controls.Add(Me.LbLLoadCellmV_V)
        Me.GrBoxParameters.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrBoxParameters.Location = New System.Drawing.Point(490, 235)
        Me.GrBoxParameters.Name = "GrBoxParameters"
        Me.GrBoxParameters.Size = New System.Drawing.Size(408, 363)
        Me.GrBoxParameters.TabIndex = 0
        Me.GrBoxParameters.TabStop = False
        Me.GrBoxParameters.Text = "Parameters"
        '
        'LbLZeroVoltage_REAL_unit
        '
        Me.LbLZeroVoltage_REAL_unit.Location = New System.Drawing.Point(336, 277)
        Me.LbLZeroVoltage_REAL_unit.Name = "LbLZeroVoltage_REAL_unit"
        Me.LbLZeroVoltage_REAL_unit.Size = New System.Drawing.Size(cA_WIM_AUTOZERO_WGT_LO_N, 26)
        Me.LbLZeroVoltage_REAL_unit.TabIndex = 30
        Me.LbLZeroVoltage_REAL_unit.Text = "%"
        Me.LbLZeroVoltage_REAL_unit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLZeroVoltage_REAL_unit.Visible = False
        '
        'LbLLastTypeCalib
        '
        Me.LbLLastTypeCalib.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLastTypeCalib.Location = New System.Drawing.Point(360, 323)
        Me.LbLLastTypeCalib.Name = "LbLLastTypeCalib"
        Me.LbLLastTypeCalib.Size = New System.Drawing.Size(38, 27)
        Me.LbLLastTypeCalib.TabIndex = 29
        Me.LbLLastTypeCalib.Text = "LTC"
        Me.LbLLastTypeCalib.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLLastTypeCalib.Visible = False
        '
        'txtLoadCellmV_V_REAL
        '
        Me.txtLoadCellmV_V_REAL.Location = New System.Drawing.Point(240, 314)
        Me.txtLoadCellmV_V_REAL.Name = "txtLoadCellmV_V_REAL"
        Me.txtLoadCellmV_V_REAL.Size = New System.Drawing.Size(59, 26)
        Me.txtLoadCellmV_V_REAL.TabIndex = 28
        Me.txtLoadCellmV_V_REAL.Text = "1"
        Me.txtLoadCellmV_V_REAL.Visible = False
        '
        'txtZeroBalance_REAL
        '
        Me.txtZeroBalance_REAL.Location = New System.Drawing.Point(276, 277)
        Me.txtZeroBalance_REAL.Name = "txtZeroBalance_REAL"
        Me.txtZeroBalance_REAL.Size = New System.Drawing.Size(59, 26)
        Me.txtZeroBalance_REAL.TabIndex = 27
        Me.txtZeroBalance_REAL.Text = "1"
        Me.txtZeroBalance_REAL.Visible = False
        '
        'LbLZeroBalance
        '
        Me.LbLZeroBalance.BackColor = System.Drawing.SystemColors.Control
        Me.LbLZeroBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLZeroBalance.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.LbLZeroBalance.Location = New System.Drawing.Point(29, 277)
        Me.LbLZeroBalance.Name = "LbLZeroBalance"
        Me.LbLZeroBalance.Size = New System.Drawing.Size(242, 26)
        Me.LbLZeroBalance.TabIndex = 26
        Me.LbLZeroBalance.Text = "Zero Balance.................."
        Me.LbLZeroBalance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLZeroBalance.Visible = False
        '
        'ChkFast_digital_calibration
        '
        Me.ChkFast_digital_calibration.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ChkFast_digital_calibration.ForeColor = System.Drawing.SystemColors.Desktop
        Me.ChkFast_digital_calibration.Location = New System.Drawing.Point(29, 314)
        Me.ChkFast_digital_calibration.Name = "ChkFast_digital_calibration"
        Me.ChkFast_digital_calibration.Size = New System.Drawing.Size(327, 32)
        Me.ChkFast_digital_calibration.TabIndex = 25
        Me.ChkFast_digital_calibration.Text = "Fast Digital Calibration"
        Me.ChkFast_digital_calibration.Visible = False
        '
        'txtCalib_Name
        '
        Me.txtCalib_Name.Location = New System.Drawing.Point(114, 37)
        Me.txtCalib_Name.MaxLength = 30
        Me.txtCalib_Name.Name = "txtCalib_Name"
        Me.txtCalib_Name.Size = New System.Drawing.Size(280, 26)
        Me.txtCalib_Name.TabIndex = 24
        Me.txtCalib_Name.Text = "First Calibration"
        '
        'LbLCalibName
        '
        Me.LbLCalibName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCalibName.Location = New System.Drawing.Point(29, 37)
        Me.LbLCalibName.Name = "LbLCalibName"
        Me.LbLCalibName.Size = New System.Drawing.Size(78, 26)
        Me.LbLCalibName.TabIndex = 23
        Me.LbLCalibName.Text = "Name"
        Me.LbLCalibName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLResolutionUnit
        '
        Me.LbLResolutionUnit.Location = New System.Drawing.Point(337, 237)
        Me.LbLResolutionUnit.Name = "LbLResolutionUnit"
        Me.LbLResolutionUnit.Size = New System.Drawing.Size(59, 26)
        Me.LbLResolutionUnit.TabIndex = 15
        Me.LbLResolutionUnit.Text = "kg"
        Me.LbLResolutionUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLMaxUnit
        '
        Me.LbLMaxUnit.Location = New System.Drawing.Point(337, 195)
        Me.LbLMaxUnit.Name = "LbLMaxUnit"
        Me.LbLMaxUnit.Size = New System.Drawing.Size(59, 27)
        Me.LbLMaxUnit.TabIndex = 14
        Me.LbLMaxUnit.Text = "kg"
        Me.LbLMaxUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLFullUnit
        '
        Me.LbLFullUnit.Location = New System.Drawing.Point(337, 158)
        Me.LbLFullUnit.Name = "LbLFullUnit"
        Me.LbLFullUnit.Size = New System.Drawing.Size(59, 27)
        Me.LbLFullUnit.TabIndex = 13
        Me.LbLFullUnit.Text = "kg"
        Me.LbLFullUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLmV_V
        '
        Me.LbLmV_V.Location = New System.Drawing.Point(337, 84)
        Me.LbLmV_V.Name = "LbLmV_V"
        Me.LbLmV_V.Size = New System.Drawing.Size(58, 27)
        Me.LbLmV_V.TabIndex = 12
        Me.LbLmV_V.Text = "mV/V"
        Me.LbLmV_V.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CbxResolution
        '
        Me.CbxResolution.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CbxResolution.Items.AddRange(New Object() {"0.001", "0.002", "0.005", "0.01", "0.02", "0.05", "0.1", "0.2", "0.5", "1", "2", "5", cD_WIM_THESHOLD_N, "20", "50", "100", "200", "500", "1000", "2000", "5000"})
        Me.CbxResolution.Location = New System.Drawing.Point(260, 237)
        Me.CbxResolution.Name = "CbxResolution"
        Me.CbxResolution.Size = New System.Drawing.Size(76, 28)
        Me.CbxResolution.TabIndex = 10
        Me.CbxResolution.Text = "0.001"
        '
        'txtLoadCellsCapacity
        '
        Me.txtLoadCellsCapacity.Location = New System.Drawing.Point(260, 158)
        Me.txtLoadCellsCapacity.Name = "txtLoadCellsCapacity"
        Me.txtLoadCellsCapacity.Size = New System.Drawing.Size(76, 26)
        Me.txtLoadCellsCapacity.TabIndex = 9
        Me.txtLoadCellsCapacity.Text = "2000"
        '
        'LbLResolution
        '
        Me.LbLResolution.BackColor = System.Drawing.SystemColors.Control
        Me.LbLResolution.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLResolution.Location = New System.Drawing.Point(25, 237)
        Me.LbLResolution.Name = "LbLResolution"
        Me.LbLResolution.Size = New System.Drawing.Size(247, 26)
        Me.LbLResolution.TabIndex = 8
        Me.LbLResolution.Text = "Display Resolution............"
        Me.LbLResolution.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMaximumLoad
        '
        Me.txtMaximumLoad.Location = New System.Drawing.Point(260, 195)
        Me.txtMaximumLoad.Name = "txtMaximumLoad"
        Me.txtMaximumLoad.Size = New System.Drawing.Size(76, 26)
        Me.txtMaximumLoad.TabIndex = 7
        Me.txtMaximumLoad.Text = "1500"
        '
        'LbLMaximumLoad
        '
        Me.LbLMaximumLoad.BackColor = System.Drawing.SystemColors.Control
        Me.LbLMaximumLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLMaximumLoad.Location = New System.Drawing.Point(25, 195)
        Me.LbLMaximumLoad.Name = "LbLMaximumLoad"
        Me.LbLMaximumLoad.Size = New System.Drawing.Size(255, 27)
        Me.LbLMaximumLoad.TabIndex = 6
        Me.LbLMaximumLoad.Text = "Maximum Applied Capacity"
        Me.LbLMaximumLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLLoadCellsCapacity
        '
        Me.LbLLoadCellsCapacity.BackColor = System.Drawing.SystemColors.Control
        Me.LbLLoadCellsCapacity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLoadCellsCapacity.Location = New System.Drawing.Point(25, 158)
        Me.LbLLoadCellsCapacity.Name = "LbLLoadCellsCapacity"
        Me.LbLLoadCellsCapacity.Size = New System.Drawing.Size(253, 27)
        Me.LbLLoadCellsCapacity.TabIndex = 4
        Me.LbLLoadCellsCapacity.Text = "Full Load Cell(s) Capacity"
        Me.LbLLoadCellsCapacity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cbx_Unit
        '
        Me.Cbx_Unit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Cbx_Unit.Items.AddRange(New Object() {"g", "kg", "ton", "oz", "lb"})
        Me.Cbx_Unit.Location = New System.Drawing.Point(260, 121)
        Me.Cbx_Unit.Name = "Cbx_Unit"
        Me.Cbx_Unit.Size = New System.Drawing.Size(76, 28)
        Me.Cbx_Unit.TabIndex = 3
        Me.Cbx_Unit.Text = "kg"
        '
        'LbL_Unit
        '
        Me.LbL_Unit.BackColor = System.Drawing.SystemColors.Control
        Me.LbL_Unit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbL_Unit.Location = New System.Drawing.Point(25, 121)
        Me.LbL_Unit.Name = "LbL_Unit"
        Me.LbL_Unit.Size = New System.Drawing.Size(245, 27)
        Me.LbL_Unit.TabIndex = 2
        Me.LbL_Unit.Text = "Unit.................................."
        Me.LbL_Unit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CbxLoadCellmV_V
        '
        Me.CbxLoadCellmV_V.AllowDrop = True
        Me.CbxLoadCellmV_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CbxLoadCellmV_V.Items.AddRange(New Object() {"Unknown", "1", "2", "3"})
        Me.CbxLoadCellmV_V.Location = New System.Drawing.Point(260, 83)
        Me.CbxLoadCellmV_V.Name = "CbxLoadCellmV_V"
        Me.CbxLoadCellmV_V.Size = New System.Drawing.Size(76, 28)
        Me.CbxLoadCellmV_V.TabIndex = 1
        Me.CbxLoadCellmV_V.Text = "3"
        '
        'LbLLoadCellmV_V
        '
        Me.LbLLoadCellmV_V.BackColor = System.Drawing.SystemColors.Control
        Me.LbLLoadCellmV_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLoadCellmV_V.Location = New System.Drawing.Point(25, 84)
        Me.LbLLoadCellmV_V.Name = "LbLLoadCellmV_V"
        Me.LbLLoadCellmV_V.Size = New System.Drawing.Size(246, 27)
        Me.LbLLoadCellmV_V.TabIndex = 0
        Me.LbLLoadCellmV_V.Text = "Load Cell Output.............."
        Me.LbLLoadCellmV_V.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TmrLCIC_ResponceSimulator
        '
        '
        'GrLastCalibration
        '
        Me.GrLastCalibration.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrLastCalibration.Controls.Add(Me.LBLCalib_SerialNumber)
        Me.GrLastCalibration.Controls.Add(Me.LbLSerialNumberD)
        Me.GrLastCalibration.Controls.Add(Me.LbLCalibrationName)
        Me.GrLastCalibration.Controls.Add(Me.LbLCalibrationNameD)
        Me.GrLastCalibration.Controls.Add(Me.LbLMaximumLoad_S1)
        Me.GrLastCalibration.Controls.Add(Me.LbLMaximumLoad_S1_D)
        Me.GrLastCalibration.Controls.Add(Me.LbLLoadCellsCapacity_S1)
        Me.GrLastCalibration.Controls.Add(Me.LbLLoadCellsCapacity_S1_D)
        Me.GrLastCalibration.Controls.Add(Me.LbLLoadCellmV_V_S1)
        Me.GrLastCalibration.Controls.Add(Me.LbLLoadCellmV_V_S1_D)
        Me.GrLastCalibration.Controls.Add(Me.LbLResolution_S1)
        Me.GrLastCalibration.Controls.Add(Me.LbLResolution_S1_D_unit)
        Me.GrLastCalibration.Controls.Add(Me.LbLCalibTime)
        Me.GrLastCalibration.Controls.Add(Me.LbLCalibDate)
        Me.GrLastCalibration.Controls.Add(Me.LbLCalibEfficiencyOld)
        Me.GrLastCalibration.Controls.Add(Me.lbLCalib_EfficiencyDold)
        Me.GrLastCalibration.Controls.Add(Me.LbLCounter)
        Me.GrLastCalibration.Controls.Add(Me.LbLCounterD)
        Me.GrLastCalibration.Controls.Add(Me.LbLZeroA2D_C_LC)
        Me.GrLastCalibration.Controls.Add(Me.LbLZeroA2D_LC)
        Me.GrLastCalibration.Controls.Add(Me.LbLGainStep1Capt)
        Me.GrLastCalibration.Controls.Add(Me.LbLGainStep1Val)
        Me.GrLastCalibration.Controls.Add(Me.LbLTime)
        Me.GrLastCalibration.Controls.Add(Me.LbLDate)
        Me.GrLastCalibration.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrLastCalibration.Location = New System.Drawing.Point(689, 88)
        Me.GrLastCalibration.Name = "GrLastCalibration"
        Me.GrLastCalibration.Size = New System.Drawing.Size(456, 317)
        Me.GrLastCalibration.TabIndex = 21
        Me.GrLastCalibration.TabStop = False
        Me.GrLastCalibration.Text = "Current Board Calibration "
        '
        'LBLCalib_SerialNumber
        '
        Me.LBLCalib_SerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LBLCalib_SerialNumber.Location = New System.Drawing.Point(23, 148)
        Me.LBLCalib_SerialNumber.Name = "LBLCalib_SerialNumber"
        Me.LBLCalib_SerialNumber.Size = New System.Drawing.Size(207, 20)
        Me.LBLCalib_SerialNumber.TabIndex = 62
        Me.LBLCalib_SerialNumber.Text = "Controller Serial Number"
        Me.LBLCalib_SerialNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLSerialNumberD
        '
        Me.LbLSerialNumberD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLSerialNumberD.Location = New System.Drawing.Point(192, 192)
        Me.LbLSerialNumberD.Name = "LbLSerialNumberD"
        Me.LbLSerialNumberD.Size = New System.Drawing.Size(127, 20)
        Me.LbLSerialNumberD.TabIndex = 61
        Me.LbLSerialNumberD.Text = "SerialNumber"
        Me.LbLSerialNumberD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLCalibrationName
        '
        Me.LbLCalibrationName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCalibrationName.Location = New System.Drawing.Point(17, 28)
        Me.LbLCalibrationName.Name = "LbLCalibrationName"
        Me.LbLCalibrationName.Size = New System.Drawing.Size(cA_NLC_TimeHHmm, 20)
        Me.LbLCalibrationName.TabIndex = 60
        Me.LbLCalibrationName.Text = "Calibration  Name"
        Me.LbLCalibrationName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLCalibrationNameD
        '
        Me.LbLCalibrationNameD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCalibrationNameD.Location = New System.Drawing.Point(182, 28)
        Me.LbLCalibrationNameD.Name = "LbLCalibrationNameD"
        Me.LbLCalibrationNameD.Size = New System.Drawing.Size(196, 20)
        Me.LbLCalibrationNameD.TabIndex = 59
        Me.LbLCalibrationNameD.Text = "Calibration Name"
        Me.LbLCalibrationNameD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLMaximumLoad_S1
        '
        Me.LbLMaximumLoad_S1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLMaximumLoad_S1.Location = New System.Drawing.Point(16, 369)
        Me.LbLMaximumLoad_S1.Name = "LbLMaximumLoad_S1"
        Me.LbLMaximumLoad_S1.Size = New System.Drawing.Size(219, 27)
        Me.LbLMaximumLoad_S1.TabIndex = 57
        Me.LbLMaximumLoad_S1.Text = "Maximum Applied Capacity"
        Me.LbLMaximumLoad_S1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLMaximumLoad_S1.Visible = False
        '
        'LbLMaximumLoad_S1_D
        '
        Me.LbLMaximumLoad_S1_D.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLMaximumLoad_S1_D.Location = New System.Drawing.Point(257, 369)
        Me.LbLMaximumLoad_S1_D.Name = "LbLMaximumLoad_S1_D"
        Me.LbLMaximumLoad_S1_D.Size = New System.Drawing.Size(113, 27)
        Me.LbLMaximumLoad_S1_D.TabIndex = 56
        Me.LbLMaximumLoad_S1_D.Text = "100%"
        Me.LbLMaximumLoad_S1_D.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LbLMaximumLoad_S1_D.Visible = False
        '
        'LbLLoadCellsCapacity_S1
        '
        Me.LbLLoadCellsCapacity_S1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLoadCellsCapacity_S1.Location = New System.Drawing.Point(16, 325)
        Me.LbLLoadCellsCapacity_S1.Name = "LbLLoadCellsCapacity_S1"
        Me.LbLLoadCellsCapacity_S1.Size = New System.Drawing.Size(219, 27)
        Me.LbLLoadCellsCapacity_S1.TabIndex = 55
        Me.LbLLoadCellsCapacity_S1.Text = "Full Load Cell(s) Capacity"
        Me.LbLLoadCellsCapacity_S1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLLoadCellsCapacity_S1.Visible = False
        '
        'LbLLoadCellsCapacity_S1_D
        '
        Me.LbLLoadCellsCapacity_S1_D.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLoadCellsCapacity_S1_D.Location = New System.Drawing.Point(254, 325)
        Me.LbLLoadCellsCapacity_S1_D.Name = "LbLLoadCellsCapacity_S1_D"
        Me.LbLLoadCellsCapacity_S1_D.Size = New System.Drawing.Size(122, 27)
        Me.LbLLoadCellsCapacity_S1_D.TabIndex = 54
        Me.LbLLoadCellsCapacity_S1_D.Text = "100%"
        Me.LbLLoadCellsCapacity_S1_D.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LbLLoadCellsCapacity_S1_D.Visible = False
        '
        'LbLLoadCellmV_V_S1
        '
        Me.LbLLoadCellmV_V_S1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLoadCellmV_V_S1.Location = New System.Drawing.Point(16, 279)
        Me.LbLLoadCellmV_V_S1.Name = "LbLLoadCellmV_V_S1"
        Me.LbLLoadCellmV_V_S1.Size = New System.Drawing.Size(172, 27)
        Me.LbLLoadCellmV_V_S1.TabIndex = 53
        Me.LbLLoadCellmV_V_S1.Text = "Load Cell Output  . . . ."
        Me.LbLLoadCellmV_V_S1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLLoadCellmV_V_S1.Visible = False
        '
        'LbLLoadCellmV_V_S1_D
        '
        Me.LbLLoadCellmV_V_S1_D.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLoadCellmV_V_S1_D.Location = New System.Drawing.Point(234, 279)
        Me.LbLLoadCellmV_V_S1_D.Name = "LbLLoadCellmV_V_S1_D"
        Me.LbLLoadCellmV_V_S1_D.Size = New System.Drawing.Size(142, 27)
        Me.LbLLoadCellmV_V_S1_D.TabIndex = 52
        Me.LbLLoadCellmV_V_S1_D.Text = "100%"
        Me.LbLLoadCellmV_V_S1_D.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LbLLoadCellmV_V_S1_D.Visible = False
        '
        'LbLResolution_S1
        '
        Me.LbLResolution_S1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLResolution_S1.Location = New System.Drawing.Point(17, 253)
        Me.LbLResolution_S1.Name = "LbLResolution_S1"
        Me.LbLResolution_S1.Size = New System.Drawing.Size(180, 20)
        Me.LbLResolution_S1.TabIndex = 51
        Me.LbLResolution_S1.Text = "Display Resolution"
        Me.LbLResolution_S1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLResolution_S1.Visible = False
        '
        'LbLResolution_S1_D_unit
        '
        Me.LbLResolution_S1_D_unit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLResolution_S1_D_unit.Location = New System.Drawing.Point(257, 253)
        Me.LbLResolution_S1_D_unit.Name = "LbLResolution_S1_D_unit"
        Me.LbLResolution_S1_D_unit.Size = New System.Drawing.Size(119, 20)
        Me.LbLResolution_S1_D_unit.TabIndex = 50
        Me.LbLResolution_S1_D_unit.Text = "100%"
        Me.LbLResolution_S1_D_unit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LbLResolution_S1_D_unit.Visible = False
        '
        'LbLCalibTime
        '
        Me.LbLCalibTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCalibTime.Location = New System.Drawing.Point(17, 91)
        Me.LbLCalibTime.Name = "LbLCalibTime"
        Me.LbLCalibTime.Size = New System.Drawing.Size(170, 21)
        Me.LbLCalibTime.TabIndex = cA_WIM_AUTOZERO_WGT_UP_N
        Me.LbLCalibTime.Text = "Calibration Time..."
        Me.LbLCalibTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLCalibDate
        '
        Me.LbLCalibDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCalibDate.Location = New System.Drawing.Point(17, 59)
        Me.LbLCalibDate.Name = "LbLCalibDate"
        Me.LbLCalibDate.Size = New System.Drawing.Size(163, 21)
        Me.LbLCalibDate.TabIndex = cA_WIM_AUTOZERO_WGT_LO_N
        Me.LbLCalibDate.Text = "Calibration Date..."
        Me.LbLCalibDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLCalibEfficiencyOld
        '
        Me.LbLCalibEfficiencyOld.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCalibEfficiencyOld.Location = New System.Drawing.Point(17, 220)
        Me.LbLCalibEfficiencyOld.Name = "LbLCalibEfficiencyOld"
        Me.LbLCalibEfficiencyOld.Size = New System.Drawing.Size(168, 21)
        Me.LbLCalibEfficiencyOld.TabIndex = 47
        Me.LbLCalibEfficiencyOld.Text = "Calibration Efficiency"
        Me.LbLCalibEfficiencyOld.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbLCalib_EfficiencyDold
        '
        Me.lbLCalib_EfficiencyDold.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbLCalib_EfficiencyDold.Location = New System.Drawing.Point(271, 220)
        Me.lbLCalib_EfficiencyDold.Name = "lbLCalib_EfficiencyDold"
        Me.lbLCalib_EfficiencyDold.Size = New System.Drawing.Size(105, 21)
        Me.lbLCalib_EfficiencyDold.TabIndex = 46
        Me.lbLCalib_EfficiencyDold.Text = "100%"
        Me.lbLCalib_EfficiencyDold.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLCounter
        '
        Me.LbLCounter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCounter.Location = New System.Drawing.Point(16, 123)
        Me.LbLCounter.Name = "LbLCounter"
        Me.LbLCounter.Size = New System.Drawing.Size(178, 21)
        Me.LbLCounter.TabIndex = 41
        Me.LbLCounter.Text = "Calibration Counter . . . "
        Me.LbLCounter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLCounterD
        '
        Me.LbLCounterD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCounterD.Location = New System.Drawing.Point(234, 123)
        Me.LbLCounterD.Name = "LbLCounterD"
        Me.LbLCounterD.Size = New System.Drawing.Size(142, 21)
        Me.LbLCounterD.TabIndex = 40
        Me.LbLCounterD.Text = "1"
        Me.LbLCounterD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLZeroA2D_C_LC
        '
        Me.LbLZeroA2D_C_LC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLZeroA2D_C_LC.Location = New System.Drawing.Point(17, 156)
        Me.LbLZeroA2D_C_LC.Name = "LbLZeroA2D_C_LC"
        Me.LbLZeroA2D_C_LC.Size = New System.Drawing.Size(149, 21)
        Me.LbLZeroA2D_C_LC.TabIndex = 39
        Me.LbLZeroA2D_C_LC.Text = "Zero A / D  . . . . . . "
        Me.LbLZeroA2D_C_LC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLZeroA2D_LC
        '
        Me.LbLZeroA2D_LC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLZeroA2D_LC.Location = New System.Drawing.Point(235, 156)
        Me.LbLZeroA2D_LC.Name = "LbLZeroA2D_LC"
        Me.LbLZeroA2D_LC.Size = New System.Drawing.Size(cA_NLC_GainPoints, 21)
        Me.LbLZeroA2D_LC.TabIndex = 38
        Me.LbLZeroA2D_LC.Text = "--------"
        Me.LbLZeroA2D_LC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLGainStep1Capt
        '
        Me.LbLGainStep1Capt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLGainStep1Capt.Location = New System.Drawing.Point(17, 188)
        Me.LbLGainStep1Capt.Name = "LbLGainStep1Capt"
        Me.LbLGainStep1Capt.Size = New System.Drawing.Size(99, 23)
        Me.LbLGainStep1Capt.TabIndex = 63
        '
        'LbLGainStep1Val
        '
        Me.LbLGainStep1Val.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLGainStep1Val.Location = New System.Drawing.Point(233, 188)
        Me.LbLGainStep1Val.Name = "LbLGainStep1Val"
        Me.LbLGainStep1Val.Size = New System.Drawing.Size(143, 21)
        Me.LbLGainStep1Val.TabIndex = 36
        Me.LbLGainStep1Val.Text = "--------"
        Me.LbLGainStep1Val.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLTime
        '
        Me.LbLTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLTime.Location = New System.Drawing.Point(208, 91)
        Me.LbLTime.Name = "LbLTime"
        Me.LbLTime.Size = New System.Drawing.Size(168, 21)
        Me.LbLTime.TabIndex = 34
        Me.LbLTime.Text = "Calibration Time"
        Me.LbLTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLDate
        '
        Me.LbLDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLDate.Location = New System.Drawing.Point(180, 59)
        Me.LbLDate.Name = "LbLDate"
        Me.LbLDate.Size = New System.Drawing.Size(196, 21)
        Me.LbLDate.TabIndex = 30
        Me.LbLDate.Text = "Date"
        Me.LbLDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GrNewCalibration
        '
        Me.GrNewCalibration.Controls.Add(Me.LbLCalibEfficiency)
        Me.GrNewCalibration.Controls.Add(Me.lbLCalib_EfficiencyD)
        Me.GrNewCalibration.Controls.Add(Me.LbLGainC_NC)
        Me.GrNewCalibration.Controls.Add(Me.LbLGain_NC)
        Me.GrNewCalibration.Controls.Add(Me.LbLZeroA2DC)
        Me.GrNewCalibration.Controls.Add(Me.LbLZeroA2D)
        Me.GrNewCalibration.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrNewCalibration.Location = New System.Drawing.Point(19, 512)
        Me.GrNewCalibration.Name = "GrNewCalibration"
        Me.GrNewCalibration.Size = New System.Drawing.Size(334, 126)
        Me.GrNewCalibration.TabIndex = 22
        Me.GrNewCalibration.TabStop = False
        Me.GrNewCalibration.Text = "New Calibration"
        '
        'LbLCalibEfficiency
        '
        Me.LbLCalibEfficiency.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCalibEfficiency.Location = New System.Drawing.Point(12, 88)
        Me.LbLCalibEfficiency.Name = "LbLCalibEfficiency"
        Me.LbLCalibEfficiency.Size = New System.Drawing.Size(168, 26)
        Me.LbLCalibEfficiency.TabIndex = cA_WIM_AUTOZERO_WGT_UP_N
        Me.LbLCalibEfficiency.Text = "Calibration Efficiency"
        Me.LbLCalibEfficiency.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbLCalib_EfficiencyD
        '
        Me.lbLCalib_EfficiencyD.Enabled = False
        Me.lbLCalib_EfficiencyD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbLCalib_EfficiencyD.Location = New System.Drawing.Point(216, 88)
        Me.lbLCalib_EfficiencyD.Name = "lbLCalib_EfficiencyD"
        Me.lbLCalib_EfficiencyD.Size = New System.Drawing.Size(88, 26)
        Me.lbLCalib_EfficiencyD.TabIndex = cA_WIM_AUTOZERO_WGT_LO_N
        Me.lbLCalib_EfficiencyD.Text = "100%"
        Me.lbLCalib_EfficiencyD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLGainC_NC
        '
        Me.LbLGainC_NC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLGainC_NC.Location = New System.Drawing.Point(14, 55)
        Me.LbLGainC_NC.Name = "LbLGainC_NC"
        Me.LbLGainC_NC.Size = New System.Drawing.Size(96, 23)
        Me.LbLGainC_NC.TabIndex = 24
        Me.LbLGainC_NC.Text = "Gain"
        Me.LbLGainC_NC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLGain_NC
        '
        Me.LbLGain_NC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLGain_NC.Location = New System.Drawing.Point(187, 60)
        Me.LbLGain_NC.Name = "LbLGain_NC"
        Me.LbLGain_NC.Size = New System.Drawing.Size(120, 23)
        Me.LbLGain_NC.TabIndex = 23
        Me.LbLGain_NC.Text = "--------"
        Me.LbLGain_NC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLZeroA2DC
        '
        Me.LbLZeroA2DC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLZeroA2DC.Location = New System.Drawing.Point(14, 23)
        Me.LbLZeroA2DC.Name = "LbLZeroA2DC"
        Me.LbLZeroA2DC.Size = New System.Drawing.Size(96, 23)
        Me.LbLZeroA2DC.TabIndex = 22
        Me.LbLZeroA2DC.Text = "Zero A / D"
        Me.LbLZeroA2DC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLZeroA2D
        '
        Me.LbLZeroA2D.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLZeroA2D.Location = New System.Drawing.Point(187, 28)
        Me.LbLZeroA2D.Name = "LbLZeroA2D"
        Me.LbLZeroA2D.Size = New System.Drawing.Size(120, 23)
        Me.LbLZeroA2D.TabIndex = 21
        Me.LbLZeroA2D.Text = "--------"
        Me.LbLZeroA2D.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GrCurrentReading
        '
        Me.GrCurrentReading.ContextMenu = Me.cmShowAllChannalsWgt
        Me.GrCurrentReading.Controls.Add(Me.lblErrMessage)
        Me.GrCurrentReading.Controls.Add(Me.btnSuspendResume)
        Me.GrCurrentReading.Controls.Add(Me.txtA2D_Fast)
        Me.GrCurrentReading.Controls.Add(Me.DLED_A2D)
        Me.GrCurrentReading.Controls.Add(Me.LbLA2DPoints)
        Me.GrCurrentReading.Controls.Add(Me.ProgressBar1)
        Me.GrCurrentReading.Controls.Add(Me.LbLStability)
        Me.GrCurrentReading.Controls.Add(Me.LbLUnitWgt)
        Me.GrCurrentReading.Controls.Add(Me.LbLWeight_C)
        Me.GrCurrentReading.Controls.Add(Me.LbLStabilityComments)
        Me.GrCurrentReading.Controls.Add(Me.DLED_Weight)
        Me.GrCurrentReading.Controls.Add(Me.LbLWeight)
        Me.GrCurrentReading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrCurrentReading.Location = New System.Drawing.Point(16, 15)
        Me.GrCurrentReading.Name = "GrCurrentReading"
        Me.GrCurrentReading.Size = New System.Drawing.Size(814, 155)
        Me.GrCurrentReading.TabIndex = 23
        Me.GrCurrentReading.TabStop = False
        Me.GrCurrentReading.Text = "Current Reading"
        '
        'lblErrMessage
        '
        Me.lblErrMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblErrMessage.Location = New System.Drawing.Point(382, -3)
        Me.lblErrMessage.Name = "lblErrMessage"
        Me.lblErrMessage.Size = New System.Drawing.Size(166, 25)
        Me.lblErrMessage.TabIndex = 103
        Me.lblErrMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblErrMessage.Visible = False
        '
        'btnSuspendResume
        '
        Me.btnSuspendResume.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSuspendResume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSuspendResume.Location = New System.Drawing.Point(725, 13)
        Me.btnSuspendResume.Name = "btnSuspendResume"
        Me.btnSuspendResume.Size = New System.Drawing.Size(80, 33)
        Me.btnSuspendResume.TabIndex = 104
        Me.btnSuspendResume.Text = "Suspend"
        Me.btnSuspendResume.Visible = False
        '
        'txtA2D_Fast
        '
        Me.txtA2D_Fast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtA2D_Fast.Location = New System.Drawing.Point(16, 23)
        Me.txtA2D_Fast.Name = "txtA2D_Fast"
        Me.txtA2D_Fast.Size = New System.Drawing.Size(91, 26)
        Me.txtA2D_Fast.TabIndex = 92
        Me.txtA2D_Fast.Text = "123456"
        Me.txtA2D_Fast.Visible = False
        '
        'DLED_A2D
        '
        Me.DLED_A2D.Anchor = CType(0, System.Windows.Forms.AnchorStyles)
        Me.DLED_A2D.BackColor = System.Drawing.Color.Black
        Me.DLED_A2D.Bevel.InnerBorder = True
        Me.DLED_A2D.Bevel.OutterBorder = True
        Me.DLED_A2D.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Hardware
        Me.DLED_A2D.Digits.ActiveColor = System.Drawing.Color.Red
        Me.DLED_A2D.Digits.AntiAlias = True
        Me.DLED_A2D.Digits.DigitSpace = 4
        Me.DLED_A2D.Digits.InactiveColor = System.Drawing.Color.Black
        Me.DLED_A2D.Digits.SegmentSpace = 0
        Me.DLED_A2D.Digits.SegmentThickness = 4
        Me.DLED_A2D.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DLED_A2D.ForeColor = System.Drawing.Color.Black
        Me.DLED_A2D.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DLED_A2D.Location = New System.Drawing.Point(634, 91)
        Me.DLED_A2D.Name = "DLED_A2D"
        Me.DLED_A2D.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DLED_A2D.Size = New System.Drawing.Size(165, 38)
        Me.DLED_A2D.TabIndex = 88
        Me.DLED_A2D.Text = "7899543"
        '
        'LbLA2DPoints
        '
        Me.LbLA2DPoints.Enabled = False
        Me.LbLA2DPoints.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLA2DPoints.Location = New System.Drawing.Point(533, 93)
        Me.LbLA2DPoints.Name = "LbLA2DPoints"
        Me.LbLA2DPoints.Size = New System.Drawing.Size(84, 34)
        Me.LbLA2DPoints.TabIndex = 29
        Me.LbLA2DPoints.Text = "A / D"
        Me.LbLA2DPoints.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(25, 129)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(737, 16)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 29
        Me.ProgressBar1.Visible = False
        '
        'LbLStability
        '
        Me.LbLStability.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStability.Location = New System.Drawing.Point(522, 21)
        Me.LbLStability.Name = "LbLStability"
        Me.LbLStability.Size = New System.Drawing.Size(196, 25)
        Me.LbLStability.TabIndex = 90
        Me.LbLStability.Text = "Stability 100 %"
        Me.LbLStability.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLStability.Visible = False
        '
        'LbLUnitWgt
        '
        Me.LbLUnitWgt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLUnitWgt.Location = New System.Drawing.Point(456, 66)
        Me.LbLUnitWgt.Name = "LbLUnitWgt"
        Me.LbLUnitWgt.Size = New System.Drawing.Size(70, 40)
        Me.LbLUnitWgt.TabIndex = 30
        Me.LbLUnitWgt.Text = "kg"
        Me.LbLUnitWgt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLWeight_C
        '
        Me.LbLWeight_C.Enabled = False
        Me.LbLWeight_C.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWeight_C.Location = New System.Drawing.Point(8, 60)
        Me.LbLWeight_C.Name = "LbLWeight_C"
        Me.LbLWeight_C.Size = New System.Drawing.Size(162, A2D_Stability_buffer)
        Me.LbLWeight_C.TabIndex = 31
        Me.LbLWeight_C.Text = "Weight"
        Me.LbLWeight_C.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLStabilityComments
        '
        Me.LbLStabilityComments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStabilityComments.Location = New System.Drawing.Point(524, 52)
        Me.LbLStabilityComments.Name = "LbLStabilityComments"
        Me.LbLStabilityComments.Size = New System.Drawing.Size(208, 28)
        Me.LbLStabilityComments.TabIndex = 91
        Me.LbLStabilityComments.Text = "(100% = Best Stability)"
        Me.LbLStabilityComments.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLStabilityComments.Visible = False
        '
        'DLED_Weight
        '
        Me.DLED_Weight.Anchor = CType(0, System.Windows.Forms.AnchorStyles)
        Me.DLED_Weight.BackColor = System.Drawing.Color.Black
        Me.DLED_Weight.Bevel.InnerBorder = True
        Me.DLED_Weight.Bevel.OutterBorder = True
        Me.DLED_Weight.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Hardware
        Me.DLED_Weight.Digits.ActiveColor = System.Drawing.Color.GreenYellow
        Me.DLED_Weight.Digits.AntiAlias = True
        Me.DLED_Weight.Digits.DigitHeight = 45
        Me.DLED_Weight.Digits.DigitSpace = 5
        Me.DLED_Weight.Digits.DigitWidth = 20
        Me.DLED_Weight.Digits.InactiveColor = System.Drawing.Color.Black
        Me.DLED_Weight.Digits.SegmentSpace = 0
        Me.DLED_Weight.Digits.SegmentThickness = 6
        Me.DLED_Weight.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DLED_Weight.ForeColor = System.Drawing.Color.Black
        Me.DLED_Weight.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DLED_Weight.Location = New System.Drawing.Point(196, 32)
        Me.DLED_Weight.Name = "DLED_Weight"
        Me.DLED_Weight.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DLED_Weight.Size = New System.Drawing.Size(254, 79)
        Me.DLED_Weight.TabIndex = 89
        Me.DLED_Weight.Text = "      7899"
        '
        'LbLWeight
        '
        Me.LbLWeight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLWeight.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LbLWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 25.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLWeight.Location = New System.Drawing.Point(180, cA_WIM_AUTOZERO_WGT_LO_N)
        Me.LbLWeight.Name = "LbLWeight"
        Me.LbLWeight.Size = New System.Drawing.Size(257, 57)
        Me.LbLWeight.TabIndex = 28
        Me.LbLWeight.Text = "LbLWgt_PC"
        Me.LbLWeight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLWeight.Visible = False
        '
        'GrZero
        '
        Me.GrZero.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrZero.Controls.Add(Me.lblNewZero)
        Me.GrZero.Controls.Add(Me.LbLZeroZeroA2D)
        Me.GrZero.Controls.Add(Me.btnZero)
        Me.GrZero.Controls.Add(Me.LbLClickZero)
        Me.GrZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrZero.Location = New System.Drawing.Point(22, 339)
        Me.GrZero.Name = "GrZero"
        Me.GrZero.Size = New System.Drawing.Size(454, 147)
        Me.GrZero.TabIndex = 24
        Me.GrZero.TabStop = False
        Me.GrZero.Text = "  Zero"
        '
        'lblNewZero
        '
        Me.lblNewZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblNewZero.Location = New System.Drawing.Point(17, 92)
        Me.lblNewZero.Name = "lblNewZero"
        Me.lblNewZero.Size = New System.Drawing.Size(133, 34)
        Me.lblNewZero.TabIndex = 94
        Me.lblNewZero.Text = "New Zero A / D"
        Me.lblNewZero.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNewZero.Visible = False
        '
        'LbLZeroZeroA2D
        '
        Me.LbLZeroZeroA2D.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLZeroZeroA2D.Enabled = False
        Me.LbLZeroZeroA2D.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLZeroZeroA2D.Location = New System.Drawing.Point(149, 92)
        Me.LbLZeroZeroA2D.Name = "LbLZeroZeroA2D"
        Me.LbLZeroZeroA2D.Size = New System.Drawing.Size(174, 34)
        Me.LbLZeroZeroA2D.TabIndex = 28
        Me.LbLZeroZeroA2D.Text = "0"
        Me.LbLZeroZeroA2D.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLZeroZeroA2D.Visible = False
        '
        'btnZero
        '
        Me.btnZero.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnZero.Enabled = False
        Me.btnZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnZero.Location = New System.Drawing.Point(324, 65)
        Me.btnZero.Name = "btnZero"
        Me.btnZero.Size = New System.Drawing.Size(115, 64)
        Me.btnZero.TabIndex = 19
        Me.btnZero.Text = "Zero"
        '
        'LbLClickZero
        '
        Me.LbLClickZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLClickZero.Location = New System.Drawing.Point(20, 24)
        Me.LbLClickZero.Name = "LbLClickZero"
        Me.LbLClickZero.Size = New System.Drawing.Size(308, 63)
        Me.LbLClickZero.TabIndex = 18
        Me.LbLClickZero.Text = "Click the Zero button below when the scale is empty && stable"
        Me.LbLClickZero.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GrSteps
        '
        Me.GrSteps.Controls.Add(Me.ProgressBarLC)
        Me.GrSteps.Controls.Add(Me.ChkSave2Library)
        Me.GrSteps.Controls.Add(Me.btnSkip)
        Me.GrSteps.Controls.Add(Me.btnCancel)
        Me.GrSteps.Controls.Add(Me.btnBack)
        Me.GrSteps.Controls.Add(Me.btnNext)
        Me.GrSteps.Location = New System.Drawing.Point(506, 160)
        Me.GrSteps.Name = "GrSteps"
        Me.GrSteps.Size = New System.Drawing.Size(326, 108)
        Me.GrSteps.TabIndex = 25
        Me.GrSteps.TabStop = False
        Me.GrSteps.Text = "Step 1 of 5"
        '
        'ProgressBarLC
        '
        Me.ProgressBarLC.Location = New System.Drawing.Point(11, 88)
        Me.ProgressBarLC.Name = "ProgressBarLC"
        Me.ProgressBarLC.Size = New System.Drawing.Size(302, 11)
        Me.ProgressBarLC.Step = 1
        Me.ProgressBarLC.TabIndex = 30
        Me.ProgressBarLC.Visible = False
        '
        'ChkSave2Library
        '
        Me.ChkSave2Library.Checked = True
        Me.ChkSave2Library.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSave2Library.Location = New System.Drawing.Point(178, 18)
        Me.ChkSave2Library.Name = "ChkSave2Library"
        Me.ChkSave2Library.Size = New System.Drawing.Size(134, 22)
        Me.ChkSave2Library.TabIndex = 16
        Me.ChkSave2Library.Text = "Save to Library"
        Me.ChkSave2Library.Visible = False
        '
        'btnSkip
        '
        Me.btnSkip.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSkip.Enabled = False
        Me.btnSkip.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSkip.Location = New System.Drawing.Point(82, 46)
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.Size = New System.Drawing.Size(61, cA_WIM_THRESHOLD_N)
        Me.btnSkip.TabIndex = 15
        Me.btnSkip.Text = "Skip"
        '
        'btnCancel
        '
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(244, 46)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, cA_WIM_THRESHOLD_N)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Exit"
        '
        'btnBack
        '
        Me.btnBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnBack.Location = New System.Drawing.Point(19, 46)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(63, cA_WIM_THRESHOLD_N)
        Me.btnBack.TabIndex = 13
        Me.btnBack.Text = "Back"
        '
        'btnNext
        '
        Me.btnNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnNext.Location = New System.Drawing.Point(144, 46)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(99, cA_WIM_THRESHOLD_N)
        Me.btnNext.TabIndex = 12
        Me.btnNext.Text = "Next"
        '
        'GrWeight
        '
        Me.GrWeight.Controls.Add(Me.txtA2D_Wgt_Aver)
        Me.GrWeight.Controls.Add(Me.LbLUnitZero)
        Me.GrWeight.Controls.Add(Me.txtSpecifyWeight)
        Me.GrWeight.Controls.Add(Me.btnReady)
        Me.GrWeight.Controls.Add(Me.LbLClickWeight)
        Me.GrWeight.Controls.Add(Me.LbLSpecifyWeight)
        Me.GrWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrWeight.Location = New System.Drawing.Point(24, 145)
        Me.GrWeight.Name = "GrWeight"
        Me.GrWeight.Size = New System.Drawing.Size(438, 186)
        Me.GrWeight.TabIndex = 25
        Me.GrWeight.TabStop = False
        Me.GrWeight.Text = "Weight"
        Me.GrWeight.Visible = False
        '
        'txtA2D_Wgt_Aver
        '
        Me.txtA2D_Wgt_Aver.Enabled = False
        Me.txtA2D_Wgt_Aver.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtA2D_Wgt_Aver.Location = New System.Drawing.Point(278, 74)
        Me.txtA2D_Wgt_Aver.Name = "txtA2D_Wgt_Aver"
        Me.txtA2D_Wgt_Aver.Size = New System.Drawing.Size(92, 26)
        Me.txtA2D_Wgt_Aver.TabIndex = 93
        Me.txtA2D_Wgt_Aver.Text = "123456"
        Me.txtA2D_Wgt_Aver.Visible = False
        '
        'LbLUnitZero
        '
        Me.LbLUnitZero.Location = New System.Drawing.Point(365, 46)
        Me.LbLUnitZero.Name = "LbLUnitZero"
        Me.LbLUnitZero.Size = New System.Drawing.Size(cA_WIM_AUTOZERO_WGT_LO_N, 27)
        Me.LbLUnitZero.TabIndex = 31
        Me.LbLUnitZero.Text = "kg"
        Me.LbLUnitZero.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSpecifyWeight
        '
        Me.txtSpecifyWeight.Enabled = False
        Me.txtSpecifyWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtSpecifyWeight.Location = New System.Drawing.Point(278, cA_WIM_THRESHOLD_N)
        Me.txtSpecifyWeight.Name = "txtSpecifyWeight"
        Me.txtSpecifyWeight.Size = New System.Drawing.Size(80, 30)
        Me.txtSpecifyWeight.TabIndex = 27
        Me.txtSpecifyWeight.Text = ""
        '
        'btnReady
        '
        Me.btnReady.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReady.Enabled = False
        Me.btnReady.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnReady.Location = New System.Drawing.Point(250, 113)
        Me.btnReady.Name = "btnReady"
        Me.btnReady.Size = New System.Drawing.Size(164, 62)
        Me.btnReady.TabIndex = 26
        Me.btnReady.Text = "Ready"
        '
        'LbLClickWeight
        '
        Me.LbLClickWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLClickWeight.Location = New System.Drawing.Point(14, 117)
        Me.LbLClickWeight.Name = "LbLClickWeight"
        Me.LbLClickWeight.Size = New System.Drawing.Size(218, 56)
        Me.LbLClickWeight.TabIndex = 25
        Me.LbLClickWeight.Text = "Click ‘Weight’ when the weight is on the scale"
        Me.LbLClickWeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLClickWeight.Visible = False
        '
        'LbLSpecifyWeight
        '
        Me.LbLSpecifyWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLSpecifyWeight.Location = New System.Drawing.Point(14, 32)
        Me.LbLSpecifyWeight.Name = "LbLSpecifyWeight"
        Me.LbLSpecifyWeight.Size = New System.Drawing.Size(257, 68)
        Me.LbLSpecifyWeight.TabIndex = 24
        Me.LbLSpecifyWeight.Text = "Specify ‘Weight’  on the scale"
        Me.LbLSpecifyWeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLNext
        '
        Me.LbLNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLNext.Location = New System.Drawing.Point(451, 512)
        Me.LbLNext.Name = "LbLNext"
        Me.LbLNext.Size = New System.Drawing.Size(321, 81)
        Me.LbLNext.TabIndex = 26
        Me.LbLNext.Text = "cLblNext2"
        Me.LbLNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLWarning
        '
        Me.LbLWarning.BackColor = System.Drawing.Color.White
        Me.LbLWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWarning.ForeColor = System.Drawing.SystemColors.Desktop
        Me.LbLWarning.Location = New System.Drawing.Point(506, 282)
        Me.LbLWarning.Name = "LbLWarning"
        Me.LbLWarning.Size = New System.Drawing.Size(328, 63)
        Me.LbLWarning.TabIndex = 28
        Me.LbLWarning.Text = "Warning"
        Me.LbLWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtStatus
        '
        Me.txtStatus.AccessibleDescription = "TextBox to display information and status."
        Me.txtStatus.AccessibleName = "Status TextBox"
        Me.txtStatus.Location = New System.Drawing.Point(977, 329)
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtStatus.Size = New System.Drawing.Size(115, 84)
        Me.txtStatus.TabIndex = 91
        Me.txtStatus.Text = ""
        '
        'clstPorts
        '
        Me.clstPorts.AccessibleDescription = "Checked ListBox to display the 4 main COM ports."
        Me.clstPorts.AccessibleName = "ComPorts CheckedListBox"
        Me.clstPorts.Enabled = False
        Me.clstPorts.Location = New System.Drawing.Point(1002, 278)
        Me.clstPorts.Name = "clstPorts"
        Me.clstPorts.Size = New System.Drawing.Size(88, 4)
        Me.clstPorts.TabIndex = 90
        Me.clstPorts.TabStop = False
        '
        'LbLNext2
        '
        Me.LbLNext2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLNext2.Location = New System.Drawing.Point(796, 549)
        Me.LbLNext2.Name = "LbLNext2"
        Me.LbLNext2.Size = New System.Drawing.Size(320, 66)
        Me.LbLNext2.TabIndex = 92
        Me.LbLNext2.Text = "Put a known weight on the scale"
        Me.LbLNext2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LBLWork
        '
        Me.LBLWork.Location = New System.Drawing.Point(367, 528)
        Me.LBLWork.Name = "LBLWork"
        Me.LBLWork.Size = New System.Drawing.Size(70, 27)
        Me.LBLWork.TabIndex = 93
        Me.LBLWork.Text = "Work"
        Me.LBLWork.Visible = False
        '
        'btnLibrary
        '
        Me.btnLibrary.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnLibrary.Location = New System.Drawing.Point(710, 67)
        Me.btnLibrary.Name = "btnLibrary"
        Me.btnLibrary.Size = New System.Drawing.Size(146, 51)
        Me.btnLibrary.TabIndex = 95
        Me.btnLibrary.Text = "Library"
        Me.btnLibrary.Visible = False
        '
        'Gr_SerialNumber
        '
        Me.Gr_SerialNumber.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Gr_SerialNumber.Controls.Add(Me.LlblCC)
        Me.Gr_SerialNumber.Controls.Add(Me.txtLoadCellOutput_SIM)
        Me.Gr_SerialNumber.Controls.Add(Me.LbLLoadCellOutput_SIM)
        Me.Gr_SerialNumber.Controls.Add(Me.ChkSIM_CALIB)
        Me.Gr_SerialNumber.Controls.Add(Me.txtCalibCounter)
        Me.Gr_SerialNumber.Controls.Add(Me.btnSerialNumber)
        Me.Gr_SerialNumber.Controls.Add(Me.txtSerialNumber)
        Me.Gr_SerialNumber.Location = New System.Drawing.Point(96, 0)
        Me.Gr_SerialNumber.Name = "Gr_SerialNumber"
        Me.Gr_SerialNumber.Size = New System.Drawing.Size(452, 85)
        Me.Gr_SerialNumber.TabIndex = 99
        Me.Gr_SerialNumber.TabStop = False
        Me.Gr_SerialNumber.Text = "Serial Number"
        Me.Gr_SerialNumber.Visible = False
        '
        'LlblCC
        '
        Me.LlblCC.BackColor = System.Drawing.SystemColors.Control
        Me.LlblCC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LlblCC.Location = New System.Drawing.Point(173, 23)
        Me.LlblCC.Name = "LlblCC"
        Me.LlblCC.Size = New System.Drawing.Size(169, 19)
        Me.LlblCC.TabIndex = 104
        Me.LlblCC.Text = "Calibration Counter:  "
        Me.LlblCC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLoadCellOutput_SIM
        '
        Me.txtLoadCellOutput_SIM.Location = New System.Drawing.Point(389, 52)
        Me.txtLoadCellOutput_SIM.Name = "txtLoadCellOutput_SIM"
        Me.txtLoadCellOutput_SIM.Size = New System.Drawing.Size(cA_WIM_AUTOZERO_WGT_LO_N, 22)
        Me.txtLoadCellOutput_SIM.TabIndex = 103
        Me.txtLoadCellOutput_SIM.Text = "1"
        Me.txtLoadCellOutput_SIM.Visible = False
        '
        'LbLLoadCellOutput_SIM
        '
        Me.LbLLoadCellOutput_SIM.BackColor = System.Drawing.SystemColors.Control
        Me.LbLLoadCellOutput_SIM.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLoadCellOutput_SIM.Location = New System.Drawing.Point(204, 55)
        Me.LbLLoadCellOutput_SIM.Name = "LbLLoadCellOutput_SIM"
        Me.LbLLoadCellOutput_SIM.Size = New System.Drawing.Size(188, 19)
        Me.LbLLoadCellOutput_SIM.TabIndex = 102
        Me.LbLLoadCellOutput_SIM.Text = "Load Cell Output, mV/V:"
        Me.LbLLoadCellOutput_SIM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLLoadCellOutput_SIM.Visible = False
        '
        'ChkSIM_CALIB
        '
        Me.ChkSIM_CALIB.BackColor = System.Drawing.SystemColors.Control
        Me.ChkSIM_CALIB.Location = New System.Drawing.Point(14, 55)
        Me.ChkSIM_CALIB.Name = "ChkSIM_CALIB"
        Me.ChkSIM_CALIB.Size = New System.Drawing.Size(166, 19)
        Me.ChkSIM_CALIB.TabIndex = 101
        Me.ChkSIM_CALIB.Text = "Reference Calibration"
        '
        'txtCalibCounter
        '
        Me.txtCalibCounter.Location = New System.Drawing.Point(343, 20)
        Me.txtCalibCounter.MaxLength = 32
        Me.txtCalibCounter.Name = "txtCalibCounter"
        Me.txtCalibCounter.Size = New System.Drawing.Size(31, 22)
        Me.txtCalibCounter.TabIndex = 100
        Me.txtCalibCounter.Text = "0"
        '
        'btnSerialNumber
        '
        Me.btnSerialNumber.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSerialNumber.Enabled = False
        Me.btnSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSerialNumber.Location = New System.Drawing.Point(389, 18)
        Me.btnSerialNumber.Name = "btnSerialNumber"
        Me.btnSerialNumber.Size = New System.Drawing.Size(cA_WIM_AUTOZERO_WGT_UP_N, 28)
        Me.btnSerialNumber.TabIndex = 99
        Me.btnSerialNumber.Text = "Ok"
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Location = New System.Drawing.Point(10, 18)
        Me.txtSerialNumber.MaxLength = 32
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(128, 22)
        Me.txtSerialNumber.TabIndex = 98
        Me.txtSerialNumber.Text = "SerialNumber"
        '
        'GrPortName
        '
        Me.GrPortName.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrPortName.Controls.Add(Me.LbLShortPortName)
        Me.GrPortName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrPortName.Location = New System.Drawing.Point(480, 396)
        Me.GrPortName.Name = "GrPortName"
        Me.GrPortName.Size = New System.Drawing.Size(197, 60)
        Me.GrPortName.TabIndex = 101
        Me.GrPortName.TabStop = False
        Me.GrPortName.Text = "Communication type"
        Me.GrPortName.Visible = False
        '
        'LbLShortPortName
        '
        Me.LbLShortPortName.BackColor = System.Drawing.SystemColors.Control
        Me.LbLShortPortName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLShortPortName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLShortPortName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLShortPortName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLShortPortName.Location = New System.Drawing.Point(10, 23)
        Me.LbLShortPortName.Name = "LbLShortPortName"
        Me.LbLShortPortName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLShortPortName.Size = New System.Drawing.Size(172, 23)
        Me.LbLShortPortName.TabIndex = 99
        Me.LbLShortPortName.Text = "USB port COM254"
        Me.LbLShortPortName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLAutoSize
        '
        Me.LbLAutoSize.AutoSize = True
        Me.LbLAutoSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLAutoSize.Location = New System.Drawing.Point(367, 573)
        Me.LbLAutoSize.Name = "LbLAutoSize"
        Me.LbLAutoSize.Size = New System.Drawing.Size(76, 22)
        Me.LbLAutoSize.TabIndex = 102
        Me.LbLAutoSize.Text = "AutoSize"
        Me.LbLAutoSize.Visible = False
        '
        'GrBaudrate
        '
        Me.GrBaudrate.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrBaudrate.Controls.Add(Me.LbLBaudRate)
        Me.GrBaudrate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrBaudrate.Location = New System.Drawing.Point(484, 466)
        Me.GrBaudrate.Name = "GrBaudrate"
        Me.GrBaudrate.Size = New System.Drawing.Size(196, 50)
        Me.GrBaudrate.TabIndex = 127
        Me.GrBaudrate.TabStop = False
        Me.GrBaudrate.Text = "Baud Rate"
        '
        'LbLBaudRate
        '
        Me.LbLBaudRate.BackColor = System.Drawing.SystemColors.Control
        Me.LbLBaudRate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLBaudRate.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLBaudRate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLBaudRate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLBaudRate.Location = New System.Drawing.Point(82, 18)
        Me.LbLBaudRate.Name = "LbLBaudRate"
        Me.LbLBaudRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLBaudRate.Size = New System.Drawing.Size(76, 24)
        Me.LbLBaudRate.TabIndex = 99
        Me.LbLBaudRate.Text = "115200"
        Me.LbLBaudRate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TxtBoardResetByInp4
        '
        Me.TxtBoardResetByInp4.AcceptsReturn = True
        Me.TxtBoardResetByInp4.AutoSize = False
        Me.TxtBoardResetByInp4.BackColor = System.Drawing.SystemColors.Window
        Me.TxtBoardResetByInp4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtBoardResetByInp4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TxtBoardResetByInp4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtBoardResetByInp4.Location = New System.Drawing.Point(437, 592)
        Me.TxtBoardResetByInp4.MaxLength = 6
        Me.TxtBoardResetByInp4.Name = "TxtBoardResetByInp4"
        Me.TxtBoardResetByInp4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtBoardResetByInp4.Size = New System.Drawing.Size(43, 22)
        Me.TxtBoardResetByInp4.TabIndex = 143
        Me.TxtBoardResetByInp4.Text = "0"
        Me.TxtBoardResetByInp4.Visible = False
        '
        'TimerPasswordTimeout
        '
        Me.TimerPasswordTimeout.Interval = 1000
        '
        'LbLTimeoutMessage
        '
        Me.LbLTimeoutMessage.Anchor = CType(0, System.Windows.Forms.AnchorStyles)
        Me.LbLTimeoutMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLTimeoutMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLTimeoutMessage.Location = New System.Drawing.Point(30, 486)
        Me.LbLTimeoutMessage.Name = "LbLTimeoutMessage"
        Me.LbLTimeoutMessage.Size = New System.Drawing.Size(407, 22)
        Me.LbLTimeoutMessage.TabIndex = 203
        Me.LbLTimeoutMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TimerFastDigCalib
        '
        Me.TimerFastDigCalib.Interval = 500
        '
        'btnLang
        '
        Me.btnLang.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLang.BackColor = System.Drawing.Color.Blue
        Me.btnLang.ContextMenu = Me.CMLang
        Me.btnLang.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLang.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnLang.ForeColor = System.Drawing.Color.White
        Me.btnLang.Location = New System.Drawing.Point(919, 573)
        Me.btnLang.Name = "btnLang"
        Me.btnLang.Size = New System.Drawing.Size(47, A2D_Stability_buffer)
        Me.btnLang.TabIndex = 204
        Me.btnLang.Text = "EN"
        Me.btnLang.Visible = False
        '
        'CMLang
        '
        Me.CMLang.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'txtWork
        '
        Me.txtWork.AcceptsReturn = True
        Me.txtWork.AutoSize = False
        Me.txtWork.BackColor = System.Drawing.SystemColors.Window
        Me.txtWork.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWork.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtWork.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWork.Location = New System.Drawing.Point(901, 12)
        Me.txtWork.MaxLength = 6
        Me.txtWork.Name = "txtWork"
        Me.txtWork.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWork.Size = New System.Drawing.Size(43, 21)
        Me.txtWork.TabIndex = 205
        Me.txtWork.Text = "0"
        Me.txtWork.Visible = False
        '
        'btnNLAdjustment
        '
        Me.btnNLAdjustment.Enabled = False
        Me.btnNLAdjustment.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnNLAdjustment.Location = New System.Drawing.Point(442, 287)
        Me.btnNLAdjustment.Name = "btnNLAdjustment"
        Me.btnNLAdjustment.Size = New System.Drawing.Size(146, 132)
        Me.btnNLAdjustment.TabIndex = 206
        Me.btnNLAdjustment.Text = "Non-Linear Scale Adjustment"
        '
        'LbLbtnNLAdjustment
        '
        Me.LbLbtnNLAdjustment.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LbLbtnNLAdjustment.Location = New System.Drawing.Point(415, 288)
        Me.LbLbtnNLAdjustment.Name = "LbLbtnNLAdjustment"
        Me.LbLbtnNLAdjustment.Size = New System.Drawing.Size(163, 124)
        Me.LbLbtnNLAdjustment.TabIndex = 207
        Me.LbLbtnNLAdjustment.Text = "forTooltip"
        Me.LbLbtnNLAdjustment.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrShowAllChannels
        '
        Me.GrShowAllChannels.Controls.Add(Me.GrChannel2)
        Me.GrShowAllChannels.Controls.Add(Me.GrChannel1)
        Me.GrShowAllChannels.Location = New System.Drawing.Point(0, 24)
        Me.GrShowAllChannels.Name = "GrShowAllChannels"
        Me.GrShowAllChannels.Size = New System.Drawing.Size(824, 120)
        Me.GrShowAllChannels.TabIndex = 208
        Me.GrShowAllChannels.TabStop = False
        Me.GrShowAllChannels.Text = "All Channels Weights"
        '
        'GrChannel2
        '
        Me.GrChannel2.Controls.Add(Me.LED_Chan2Wgt)
        Me.GrChannel2.Location = New System.Drawing.Point(322, 24)
        Me.GrChannel2.Name = "GrChannel2"
        Me.GrChannel2.Size = New System.Drawing.Size(181, 72)
        Me.GrChannel2.TabIndex = 91
        Me.GrChannel2.TabStop = False
        Me.GrChannel2.Text = "Channel"
        '
        'LED_Chan2Wgt
        '
        Me.LED_Chan2Wgt.Anchor = CType(0, System.Windows.Forms.AnchorStyles)
        Me.LED_Chan2Wgt.BackColor = System.Drawing.Color.Black
        Me.LED_Chan2Wgt.Bevel.InnerBorder = True
        Me.LED_Chan2Wgt.Bevel.OutterBorder = True
        Me.LED_Chan2Wgt.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Hardware
        Me.LED_Chan2Wgt.Digits.ActiveColor = System.Drawing.Color.Red
        Me.LED_Chan2Wgt.Digits.AntiAlias = True
        Me.LED_Chan2Wgt.Digits.DigitSpace = 4
        Me.LED_Chan2Wgt.Digits.InactiveColor = System.Drawing.Color.Black
        Me.LED_Chan2Wgt.Digits.SegmentSpace = 0
        Me.LED_Chan2Wgt.Digits.SegmentThickness = 4
        Me.LED_Chan2Wgt.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LED_Chan2Wgt.ForeColor = System.Drawing.Color.Black
        Me.LED_Chan2Wgt.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.LED_Chan2Wgt.Location = New System.Drawing.Point(22, 20)
        Me.LED_Chan2Wgt.Name = "LED_Chan2Wgt"
        Me.LED_Chan2Wgt.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LED_Chan2Wgt.Size = New System.Drawing.Size(136, 38)
        Me.LED_Chan2Wgt.TabIndex = 89
        Me.LED_Chan2Wgt.Text = "7899543"
        '
        'GrChannel1
        '
        Me.GrChannel1.Controls.Add(Me.LED_Chan1Wgt)
        Me.GrChannel1.Location = New System.Drawing.Point(24, 24)
        Me.GrChannel1.Name = "GrChannel1"
        Me.GrChannel1.Size = New System.Drawing.Size(181, 72)
        Me.GrChannel1.TabIndex = 0
        Me.GrChannel1.TabStop = False
        Me.GrChannel1.Text = "Channel"
        '
        'LED_Chan1Wgt
        '
        Me.LED_Chan1Wgt.Anchor = CType(0, System.Windows.Forms.AnchorStyles)
        Me.LED_Chan1Wgt.BackColor = System.Drawing.Color.Black
        Me.LED_Chan1Wgt.Bevel.InnerBorder = True
        Me.LED_Chan1Wgt.Bevel.OutterBorder = True
        Me.LED_Chan1Wgt.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Hardware
        Me.LED_Chan1Wgt.Digits.ActiveColor = System.Drawing.Color.Red
        Me.LED_Chan1Wgt.Digits.AntiAlias = True
        Me.LED_Chan1Wgt.Digits.DigitSpace = 4
        Me.LED_Chan1Wgt.Digits.InactiveColor = System.Drawing.Color.Black
        Me.LED_Chan1Wgt.Digits.SegmentSpace = 0
        Me.LED_Chan1Wgt.Digits.SegmentThickness = 4
        Me.LED_Chan1Wgt.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LED_Chan1Wgt.ForeColor = System.Drawing.Color.Black
        Me.LED_Chan1Wgt.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.LED_Chan1Wgt.Location = New System.Drawing.Point(22, 20)
        Me.LED_Chan1Wgt.Name = "LED_Chan1Wgt"
        Me.LED_Chan1Wgt.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LED_Chan1Wgt.Size = New System.Drawing.Size(136, 38)
        Me.LED_Chan1Wgt.TabIndex = 89
        Me.LED_Chan1Wgt.Text = "7899543"
        '
        'TimerMainLoop
        '
        Me.TimerMainLoop.Interval = 200
        '
        'frm_LCIC_4CH_CALIB
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(964, 616)
        Me.ContextMenu = Me.ContextMenuSelectAddress
        Me.Controls.Add(Me.btnNLAdjustment)
        Me.Controls.Add(Me.txtWork)
        Me.Controls.Add(Me.TxtBoardResetByInp4)
        Me.Controls.Add(Me.LbLAutoSize)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.btnLang)
        Me.Controls.Add(Me.GrSteps)
        Me.Controls.Add(Me.GrBoxParameters)
        Me.Controls.Add(Me.LbLTimeoutMessage)
        Me.Controls.Add(Me.GrCurrentReading)
        Me.Controls.Add(Me.GrBaudrate)
        Me.Controls.Add(Me.GrPortName)
        Me.Controls.Add(Me.btnLibrary)
        Me.Controls.Add(Me.LbLNext)
        Me.Controls.Add(Me.LBLWork)
        Me.Controls.Add(Me.LbLNext2)
        Me.Controls.Add(Me.clstPorts)
        Me.Controls.Add(Me.LbLWarning)
        Me.Controls.Add(Me.GrZero)
        Me.Controls.Add(Me.GrNewCalibration)
        Me.Controls.Add(Me.GrWeight)
        Me.Controls.Add(Me.GrLastCalibration)
        Me.Controls.Add(Me.LbLbtnNLAdjustment)
        Me.Controls.Add(Me.Gr_SerialNumber)
        Me.Controls.Add(Me.GrShowAllChannels)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frm_LCIC_4CH_CALIB"
        Me.Text = "LCIC-4CH-CALIBRATION-WIZARD"
        Me.GrBoxParameters.ResumeLayout(False)
        Me.GrLastCalibration.ResumeLayout(False)
        Me.GrNewCalibration.ResumeLayout(False)
        Me.GrCurrentReading.ResumeLayout(False)
        Me.GrZero.ResumeLayout(False)
        Me.GrSteps.ResumeLayout(False)
        Me.GrWeight.ResumeLayout(False)
        Me.Gr_SerialNumber.ResumeLayout(False)
        Me.GrPortName.ResumeLayout(False)
        Me.GrBaudrate.ResumeLayout(False)
        Me.GrShowAllChannels.ResumeLayout(False)
        Me.GrChannel2.ResumeLayout(False)
        Me.GrChannel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
