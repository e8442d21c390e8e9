Imports System.Threading 
Imports System.Net.Sockets
Imports System.Windows.Forms 
Imports NineRays.Win.Widgets ' For DigitalLED...
Imports libWighingMachineInterfaces
Imports System.IO.Ports
Imports LanroBex

Imports System.Xml.Serialization 
Imports System

Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' required method - Do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(A2d_Weight))
        Me.CMnuSave2BrdEffectRate = New System.Windows.Forms.ContextMenu()
        Me.CMenuSave2Board = New System.Windows.Forms.MenuItem()
        Me.CMenuReject = New System.Windows.Forms.MenuItem()
        Me.CMenuSetMaxValue = New System.Windows.Forms.MenuItem()
        Me.MenuDoGraphFile = New System.Windows.Forms.MenuItem()
        Me.GrCurrentReading = New System.Windows.Forms.GroupBox()
        Me.LbLSerialNumberD = New System.Windows.Forms.Label()
        Me.LbLStability = New System.Windows.Forms.Label()
        Me.LbLStabilityComments = New System.Windows.Forms.Label()
        Me.GrLoopTime = New System.Windows.Forms.GroupBox()
        Me.LbLLoopTime_ms = New System.Windows.Forms.Label()
        Me.LbLReadingCounter = New System.Windows.Forms.Label()
        Me.LbLCounterD = New System.Windows.Forms.Label()
        Me.LbLWeight2 = New System.Windows.Forms.Label()
        Me.LBLCurA2D = New System.Windows.Forms.Label()
        Me.DLED_A2D = New NineRays.Win.Widgets.DigitalLED()
        Me.lblUnitNameWGT = New System.Windows.Forms.Label()
        Me.DLED_Weight = New NineRays.Win.Widgets.DigitalLED()
        Me.LbLWeight = New System.Windows.Forms.Label()
        Me.ProgressBar0 = New NineRays.Win.Widgets.ProgressBar()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuExit = New System.Windows.Forms.MenuItem()
        Me.clstPorts = New System.Windows.Forms.CheckedListBox()
        Me.LBLWork = New System.Windows.Forms.Label()
        Me.Cbx_Unit = New System.Windows.Forms.ComboBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Gr_In_Out = New System.Windows.Forms.GroupBox()
        Me.Gr_Outputs = New System.Windows.Forms.GroupBox()
        Me.LanroBexOUT = New LanroBex.LanroBex()
        Me.Gr_Inputs = New System.Windows.Forms.GroupBox()
        Me.LBL_In = New System.Windows.Forms.Label()
        Me.Light_In = New NineRays.Win.Widgets.Light()
        Me.LbLErrorMessage = New System.Windows.Forms.Label()
        Me.ProgressBar_0 = New System.Windows.Forms.ProgressBar()
        Me.LblWelcome = New System.Windows.Forms.Label()
        Me.ContextMenuSelectAddress = New System.Windows.Forms.ContextMenu()
        Me.txtZeroMax = New System.Windows.Forms.TextBox()
        Me.txtZeroMin = New System.Windows.Forms.TextBox()
        Me.TxtBoardResetByInp4 = New System.Windows.Forms.TextBox()
        Me.GrHuntingControl = New System.Windows.Forms.GroupBox()
        Me.btnLED = New NineRays.Win.Widgets.MultimediaButton()
        Me.GrTruckID = New System.Windows.Forms.GroupBox()
        Me.txtTruckID = New System.Windows.Forms.TextBox()
        Me.btnChangeTruckID = New System.Windows.Forms.Button()
        Me.GrStatus = New System.Windows.Forms.GroupBox()
        Me.LbLStatus = New System.Windows.Forms.Label()
        Me.btnStart = New NineRays.Win.Widgets.MultimediaButton()
        Me.btnStop = New NineRays.Win.Widgets.MultimediaButton()
        Me.GrAxlesAll = New System.Windows.Forms.GroupBox()
        Me.btnShowTruckSummary = New System.Windows.Forms.Button()
        Me.VScrollBarAxlesAll = New System.Windows.Forms.VScrollBar()
        Me.GrAxlesLineBase = New System.Windows.Forms.GroupBox()
        Me.LbLAxlesHelpBase = New System.Windows.Forms.Label()
        Me.LbLAxlesErrorBase = New System.Windows.Forms.Label()
        Me.LbLWheelRightBase = New System.Windows.Forms.Label()
        Me.LbLWheelLeftBase = New System.Windows.Forms.Label()
        Me.LbLAxlesSerNumberBase = New System.Windows.Forms.Label()
        Me.btnDoAxle = New System.Windows.Forms.Button()
        Me.GrScaleLeft = New System.Windows.Forms.GroupBox()
        Me.GrSetZeroWgtToLeft = New System.Windows.Forms.GroupBox()
        Me.btnZeroManualBase = New System.Windows.Forms.Button()
        Me.picZeroFromBase = New System.Windows.Forms.PictureBox()
        Me.btnZeroCalibBase = New System.Windows.Forms.Button()
        Me.GrCurrWgtLeft = New System.Windows.Forms.GroupBox()
        Me.DLedCurWgtLeft = New NineRays.Win.Widgets.DigitalLED()
        Me.btnDeleteAxle = New System.Windows.Forms.Button()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnShowLastAxle = New System.Windows.Forms.Button()
        Me.LbLToolTip = New System.Windows.Forms.Label()
        Me.LbLAutoSize = New System.Windows.Forms.Label()
        Me.GrPortName = New System.Windows.Forms.GroupBox()
        Me.btnSuspendResume = New System.Windows.Forms.Button()
        Me.LbLShortPortName = New System.Windows.Forms.Label()
        Me.TimerMainLoop = New System.Windows.Forms.Timer(Me.components)
        Me.txt329AllowChangeAZlinits = New System.Windows.Forms.TextBox()
        Me.txt312AllowChangeAZlinits = New System.Windows.Forms.TextBox()
        Me.GrCurrentReading.SuspendLayout()
        Me.GrLoopTime.SuspendLayout()
        Me.Gr_In_Out.SuspendLayout()
        Me.Gr_Outputs.SuspendLayout()
        Me.Gr_Inputs.SuspendLayout()
        Me.GrHuntingControl.SuspendLayout()
        Me.GrTruckID.SuspendLayout()
        Me.GrStatus.SuspendLayout()
        Me.GrAxlesAll.SuspendLayout()
        Me.GrAxlesLineBase.SuspendLayout()
        Me.GrScaleLeft.SuspendLayout()
        Me.GrSetZeroWgtToLeft.SuspendLayout()
        Me.GrCurrWgtLeft.SuspendLayout()
        Me.GrPortName.SuspendLayout()
        Me.SuspendLayout()
        '
        'CMnuSave2BrdEffectRate
        '
        Me.CMnuSave2BrdEffectRate.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CMenuSave2Board, Me.CMenuReject, Me.CMenuSetMaxValue, Me.MenuDoGraphFile})
        '
        'CMenuSave2Board
        '
        Me.CMenuSave2Board.Index = 0
        Me.CMenuSave2Board.Text = "Confirm"
        '
        'CMenuReject
        '
        Me.CMenuReject.Index = 1
        Me.CMenuReject.Text = "Reject"
        '
        'CMenuSetMaxValue
        '
        Me.CMenuSetMaxValue.Index = 2
        Me.CMenuSetMaxValue.Text = "Set to Maximal"
        '
        'MenuDoGraphFile
        '
        Me.MenuDoGraphFile.Index = 3
        Me.MenuDoGraphFile.Text = "DoGraphFile"
        '
        'GrCurrentReading
        '
        Me.GrCurrentReading.BackColor = System.Drawing.SystemColors.Control
        Me.GrCurrentReading.Controls.Add(Me.LbLSerialNumberD)
        Me.GrCurrentReading.Controls.Add(Me.LbLStability)
        Me.GrCurrentReading.Controls.Add(Me.LbLStabilityComments)
        Me.GrCurrentReading.Controls.Add(Me.GrLoopTime)
        Me.GrCurrentReading.Controls.Add(Me.LbLReadingCounter)
        Me.GrCurrentReading.Controls.Add(Me.LbLCounterD)
        Me.GrCurrentReading.Controls.Add(Me.LbLWeight2)
        Me.GrCurrentReading.Controls.Add(Me.LBLCurA2D)
        Me.GrCurrentReading.Controls.Add(Me.DLED_A2D)
        Me.GrCurrentReading.Controls.Add(Me.lblUnitNameWGT)
        Me.GrCurrentReading.Controls.Add(Me.DLED_Weight)
        Me.GrCurrentReading.Controls.Add(Me.LbLWeight)
        Me.GrCurrentReading.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrCurrentReading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GrCurrentReading.Location = New System.Drawing.Point(12, 10)
        Me.GrCurrentReading.Name = "GrCurrentReading"
        Me.GrCurrentReading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GrCurrentReading.Size = New System.Drawing.Size(804, 152)
        Me.GrCurrentReading.TabIndex = 82
        Me.GrCurrentReading.TabStop = False
        Me.GrCurrentReading.Text = " Current Reading "
        Me.GrCurrentReading.Visible = False
        '
        'LbLSerialNumberD
        '
        Me.LbLSerialNumberD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLSerialNumberD.Location = New System.Drawing.Point(461, 51)
        Me.LbLSerialNumberD.Name = "LbLSerialNumberD"
        Me.LbLSerialNumberD.Size = New System.Drawing.Size(143, 27)
        Me.LbLSerialNumberD.TabIndex = 104
        Me.LbLSerialNumberD.Text = "Ser.N"
        Me.LbLSerialNumberD.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLSerialNumberD.Visible = False
        '
        'LbLStability
        '
        Me.LbLStability.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStability.Location = New System.Drawing.Point(460, 20)
        Me.LbLStability.Name = "LbLStability"
        Me.LbLStability.Size = New System.Drawing.Size(152, 25)
        Me.LbLStability.TabIndex = 102
        Me.LbLStability.Text = "Stability 100 %"
        Me.LbLStability.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLStability.Visible = False
        '
        'LbLStabilityComments
        '
        Me.LbLStabilityComments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStabilityComments.Location = New System.Drawing.Point(458, 51)
        Me.LbLStabilityComments.Name = "LbLStabilityComments"
        Me.LbLStabilityComments.Size = New System.Drawing.Size(208, 27)
        Me.LbLStabilityComments.TabIndex = 103
        Me.LbLStabilityComments.Text = "(100% = Best Stability)"
        Me.LbLStabilityComments.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLStabilityComments.Visible = False
        '
        'GrLoopTime
        '
        Me.GrLoopTime.Controls.Add(Me.LbLLoopTime_ms)
        Me.GrLoopTime.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GrLoopTime.Location = New System.Drawing.Point(394, ERR_ST_CARD_N_READY_GET_EXLE)
        Me.GrLoopTime.Name = "GrLoopTime"
        Me.GrLoopTime.Size = New System.Drawing.Size(130, ciTruckStatusCorrect)
        Me.GrLoopTime.TabIndex = 101
        Me.GrLoopTime.TabStop = False
        Me.GrLoopTime.Text = "Loop Time, (ms.)"
        '
        'LbLLoopTime_ms
        '
        Me.LbLLoopTime_ms.BackColor = System.Drawing.SystemColors.Control
        Me.LbLLoopTime_ms.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLLoopTime_ms.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLLoopTime_ms.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLoopTime_ms.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLLoopTime_ms.Location = New System.Drawing.Point(24, 18)
        Me.LbLLoopTime_ms.Name = "LbLLoopTime_ms"
        Me.LbLLoopTime_ms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLLoopTime_ms.Size = New System.Drawing.Size(ciMainLed_Axle_Accepted, 20)
        Me.LbLLoopTime_ms.TabIndex = ERR_ST_START_WGT_L_THRESHOLD
        Me.LbLLoopTime_ms.Text = "0"
        Me.LbLLoopTime_ms.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLReadingCounter
        '
        Me.LbLReadingCounter.BackColor = System.Drawing.SystemColors.Control
        Me.LbLReadingCounter.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLReadingCounter.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLReadingCounter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLReadingCounter.Location = New System.Drawing.Point(13, 115)
        Me.LbLReadingCounter.Name = "LbLReadingCounter"
        Me.LbLReadingCounter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLReadingCounter.Size = New System.Drawing.Size(210, 26)
        Me.LbLReadingCounter.TabIndex = 92
        Me.LbLReadingCounter.Text = "Reading Counter"
        Me.LbLReadingCounter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LbLCounterD
        '
        Me.LbLCounterD.BackColor = System.Drawing.SystemColors.Control
        Me.LbLCounterD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLCounterD.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLCounterD.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCounterD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLCounterD.Location = New System.Drawing.Point(230, 115)
        Me.LbLCounterD.Name = "LbLCounterD"
        Me.LbLCounterD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLCounterD.Size = New System.Drawing.Size(135, ciA23_Filter1)
        Me.LbLCounterD.TabIndex = 91
        Me.LbLCounterD.Text = "0"
        Me.LbLCounterD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLWeight2
        '
        Me.LbLWeight2.BackColor = System.Drawing.SystemColors.Control
        Me.LbLWeight2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLWeight2.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWeight2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLWeight2.Location = New System.Drawing.Point(11, 29)
        Me.LbLWeight2.Name = "LbLWeight2"
        Me.LbLWeight2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLWeight2.Size = New System.Drawing.Size(134, 66)
        Me.LbLWeight2.TabIndex = 88
        Me.LbLWeight2.Text = "Weight"
        Me.LbLWeight2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBLCurA2D
        '
        Me.LBLCurA2D.BackColor = System.Drawing.SystemColors.Control
        Me.LBLCurA2D.Cursor = System.Windows.Forms.Cursors.Default
        Me.LBLCurA2D.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LBLCurA2D.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LBLCurA2D.Location = New System.Drawing.Point(528, 106)
        Me.LBLCurA2D.Name = "LBLCurA2D"
        Me.LBLCurA2D.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LBLCurA2D.Size = New System.Drawing.Size(79, 29)
        Me.LBLCurA2D.TabIndex = 86
        Me.LBLCurA2D.Text = " A / D"
        Me.LBLCurA2D.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DLED_A2D
        '
        Me.DLED_A2D.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DLED_A2D.BackColor = System.Drawing.Color.Black
        Me.DLED_A2D.Bevel.InnerBorder = True
        Me.DLED_A2D.Bevel.OutterBorder = True
        Me.DLED_A2D.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Etched
        Me.DLED_A2D.Digits.ActiveColor = System.Drawing.Color.Red
        Me.DLED_A2D.Digits.AntiAlias = True
        Me.DLED_A2D.Digits.DigitSpace = 4
        Me.DLED_A2D.Digits.InactiveColor = System.Drawing.Color.Black
        Me.DLED_A2D.Digits.SegmentSpace = 0
        Me.DLED_A2D.Digits.SegmentThickness = 4
        Me.DLED_A2D.Enabled = False
        Me.DLED_A2D.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DLED_A2D.ForeColor = System.Drawing.Color.Black
        Me.DLED_A2D.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DLED_A2D.Location = New System.Drawing.Point(610, 103)
        Me.DLED_A2D.Name = "DLED_A2D"
        Me.DLED_A2D.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DLED_A2D.Size = New System.Drawing.Size(177, 35)
        Me.DLED_A2D.TabIndex = 84
        Me.DLED_A2D.Text = "7899543"
        '
        'lblUnitNameWGT
        '
        Me.lblUnitNameWGT.BackColor = System.Drawing.SystemColors.Control
        Me.lblUnitNameWGT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUnitNameWGT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUnitNameWGT.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblUnitNameWGT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnitNameWGT.Location = New System.Drawing.Point(418, 51)
        Me.lblUnitNameWGT.Name = "lblUnitNameWGT"
        Me.lblUnitNameWGT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUnitNameWGT.Size = New System.Drawing.Size(66, 34)
        Me.lblUnitNameWGT.TabIndex = 41
        Me.lblUnitNameWGT.Text = "ton"
        Me.lblUnitNameWGT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DLED_Weight
        '
        Me.DLED_Weight.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DLED_Weight.BackColor = System.Drawing.Color.Black
        Me.DLED_Weight.Bevel.InnerBorder = True
        Me.DLED_Weight.Bevel.OutterBorder = True
        Me.DLED_Weight.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Etched
        Me.DLED_Weight.Digits.ActiveColor = System.Drawing.Color.GreenYellow
        Me.DLED_Weight.Digits.AntiAlias = True
        Me.DLED_Weight.Digits.DigitHeight = 48
        Me.DLED_Weight.Digits.DigitSpace = 5
        Me.DLED_Weight.Digits.DigitWidth = 20
        Me.DLED_Weight.Digits.InactiveColor = System.Drawing.Color.Black
        Me.DLED_Weight.Digits.SegmentThickness = 7
        Me.DLED_Weight.Enabled = False
        Me.DLED_Weight.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DLED_Weight.ForeColor = System.Drawing.Color.Black
        Me.DLED_Weight.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DLED_Weight.Location = New System.Drawing.Point(149, ciTruckStatusStop)
        Me.DLED_Weight.Name = "DLED_Weight"
        Me.DLED_Weight.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DLED_Weight.Size = New System.Drawing.Size(261, 75)
        Me.DLED_Weight.TabIndex = 87
        Me.DLED_Weight.Text = "-7899.1234"
        '
        'LbLWeight
        '
        Me.LbLWeight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLWeight.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LbLWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLWeight.Location = New System.Drawing.Point(150, 38)
        Me.LbLWeight.Name = "LbLWeight"
        Me.LbLWeight.Size = New System.Drawing.Size(256, 45)
        Me.LbLWeight.TabIndex = ERR_ST_CARD_N_READY_GET_EXLE
        Me.LbLWeight.Text = csOverflow
        Me.LbLWeight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLWeight.Visible = False
        '
        'ProgressBar0
        '
        Me.ProgressBar0.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Plain
        Me.ProgressBar0.EndColor = System.Drawing.Color.LightSkyBlue
        Me.ProgressBar0.Location = New System.Drawing.Point(188, 411)
        Me.ProgressBar0.Name = "ProgressBar0"
        Me.ProgressBar0.Size = New System.Drawing.Size(623, 18)
        Me.ProgressBar0.Smooth = True
        Me.ProgressBar0.TabIndex = 87
        Me.ProgressBar0.Visible = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuExit})
        '
        'MenuExit
        '
        Me.MenuExit.Index = 0
        Me.MenuExit.Text = "&Exit"
        '
        'clstPorts
        '
        Me.clstPorts.AccessibleDescription = "Checked ListBox to display the 4 main COM ports."
        Me.clstPorts.AccessibleName = "ComPorts CheckedListBox"
        Me.clstPorts.Enabled = False
        Me.clstPorts.Location = New System.Drawing.Point(896, 20)
        Me.clstPorts.Name = "clstPorts"
        Me.clstPorts.Size = New System.Drawing.Size(110, 89)
        Me.clstPorts.TabIndex = 88
        Me.clstPorts.TabStop = False
        Me.clstPorts.Visible = False
        '
        'LBLWork
        '
        Me.LBLWork.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LBLWork.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBLWork.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LBLWork.ForeColor = System.Drawing.Color.RosyBrown
        Me.LBLWork.Location = New System.Drawing.Point(839, 412)
        Me.LBLWork.Name = "LBLWork"
        Me.LBLWork.Size = New System.Drawing.Size(69, 26)
        Me.LBLWork.TabIndex = 118
        Me.LBLWork.Text = "Work"
        Me.LBLWork.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LBLWork.Visible = False
        '
        'Cbx_Unit
        '
        Me.Cbx_Unit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Cbx_Unit.Items.AddRange(New Object() {"g", "kg", "ton", "oz", "lb"})
        Me.Cbx_Unit.Location = New System.Drawing.Point(848, 445)
        Me.Cbx_Unit.Name = "Cbx_Unit"
        Me.Cbx_Unit.Size = New System.Drawing.Size(57, 28)
        Me.Cbx_Unit.TabIndex = 119
        Me.Cbx_Unit.Text = "kg"
        Me.Cbx_Unit.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'Gr_In_Out
        '
        Me.Gr_In_Out.Controls.Add(Me.Gr_Outputs)
        Me.Gr_In_Out.Controls.Add(Me.Gr_Inputs)
        Me.Gr_In_Out.Location = New System.Drawing.Point(28, 520)
        Me.Gr_In_Out.Name = "Gr_In_Out"
        Me.Gr_In_Out.Size = New System.Drawing.Size(881, 83)
        Me.Gr_In_Out.TabIndex = 121
        Me.Gr_In_Out.TabStop = False
        '
        'Gr_Outputs
        '
        Me.Gr_Outputs.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Gr_Outputs.Controls.Add(Me.LanroBexOUT)
        Me.Gr_Outputs.Location = New System.Drawing.Point(12, 8)
        Me.Gr_Outputs.Name = "Gr_Outputs"
        Me.Gr_Outputs.Size = New System.Drawing.Size(439, 68)
        Me.Gr_Outputs.TabIndex = 123
        Me.Gr_Outputs.TabStop = False
        Me.Gr_Outputs.Text = " Outputs"
        '
        'LanroBexOUT
        '
        Me.LanroBexOUT.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Plain
        Me.LanroBexOUT.Location = New System.Drawing.Point(58, 20)
        Me.LanroBexOUT.Name = "LanroBexOUT"
        Me.LanroBexOUT.Size = New System.Drawing.Size(29, 39)
        Me.LanroBexOUT.TabIndex = 124
        Me.LanroBexOUT.Text = "LanroBex2"
        '
        'Gr_Inputs
        '
        Me.Gr_Inputs.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Gr_Inputs.Controls.Add(Me.LBL_In)
        Me.Gr_Inputs.Controls.Add(Me.Light_In)
        Me.Gr_Inputs.Location = New System.Drawing.Point(472, 8)
        Me.Gr_Inputs.Name = "Gr_Inputs"
        Me.Gr_Inputs.Size = New System.Drawing.Size(392, 68)
        Me.Gr_Inputs.TabIndex = 122
        Me.Gr_Inputs.TabStop = False
        Me.Gr_Inputs.Text = " Inputs "
        '
        'LBL_In
        '
        Me.LBL_In.BackColor = System.Drawing.Color.LightCyan
        Me.LBL_In.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBL_In.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LBL_In.Location = New System.Drawing.Point(52, 36)
        Me.LBL_In.Name = "LBL_In"
        Me.LBL_In.Size = New System.Drawing.Size(32, 24)
        Me.LBL_In.TabIndex = 1
        Me.LBL_In.Text = "0"
        Me.LBL_In.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Light_In
        '
        Me.Light_In.BackColor = System.Drawing.Color.Red
        Me.Light_In.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Sunken
        Me.Light_In.ForeColor = System.Drawing.Color.Yellow
        Me.Light_In.Increment = 100
        Me.Light_In.Location = New System.Drawing.Point(52, 12)
        Me.Light_In.Name = "Light_In"
        Me.Light_In.Size = New System.Drawing.Size(ciTruckStatusCheck, 24)
        Me.Light_In.TabIndex = 0
        Me.Light_In.Value = 100
        '
        'LbLErrorMessage
        '
        Me.LbLErrorMessage.BackColor = System.Drawing.SystemColors.Control
        Me.LbLErrorMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLErrorMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLErrorMessage.Location = New System.Drawing.Point(166, 608)
        Me.LbLErrorMessage.Name = "LbLErrorMessage"
        Me.LbLErrorMessage.Size = New System.Drawing.Size(621, 24)
        Me.LbLErrorMessage.TabIndex = 128
        Me.LbLErrorMessage.Text = "Err"
        Me.LbLErrorMessage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProgressBar_0
        '
        Me.ProgressBar_0.Location = New System.Drawing.Point(403, 411)
        Me.ProgressBar_0.Maximum = 10000
        Me.ProgressBar_0.Name = "ProgressBar_0"
        Me.ProgressBar_0.Size = New System.Drawing.Size(ciTruckStStatusShowFinalResult, 14)
        Me.ProgressBar_0.Step = 1
        Me.ProgressBar_0.TabIndex = 136
        Me.ProgressBar_0.Value = 234
        '
        'LblWelcome
        '
        Me.LblWelcome.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblWelcome.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LblWelcome.ForeColor = System.Drawing.Color.RosyBrown
        Me.LblWelcome.Location = New System.Drawing.Point(873, 220)
        Me.LblWelcome.Name = "LblWelcome"
        Me.LblWelcome.Size = New System.Drawing.Size(70, 27)
        Me.LblWelcome.TabIndex = 137
        Me.LblWelcome.Text = "Work"
        Me.LblWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblWelcome.Visible = False
        '
        'txtZeroMax
        '
        Me.txtZeroMax.AcceptsReturn = True
        Me.txtZeroMax.AutoSize = False
        Me.txtZeroMax.BackColor = System.Drawing.SystemColors.Window
        Me.txtZeroMax.ContextMenu = Me.CMnuSave2BrdEffectRate
        Me.txtZeroMax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtZeroMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtZeroMax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtZeroMax.Location = New System.Drawing.Point(24, 602)
        Me.txtZeroMax.MaxLength = 6
        Me.txtZeroMax.Name = "txtZeroMax"
        Me.txtZeroMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtZeroMax.Size = New System.Drawing.Size(30, ciTruckStatusStop)
        Me.txtZeroMax.TabIndex = 140
        Me.txtZeroMax.Text = "0"
        Me.txtZeroMax.Visible = False
        '
        'txtZeroMin
        '
        Me.txtZeroMin.AcceptsReturn = True
        Me.txtZeroMin.AutoSize = False
        Me.txtZeroMin.BackColor = System.Drawing.SystemColors.Window
        Me.txtZeroMin.ContextMenu = Me.CMnuSave2BrdEffectRate
        Me.txtZeroMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtZeroMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtZeroMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtZeroMin.Location = New System.Drawing.Point(56, 585)
        Me.txtZeroMin.MaxLength = 6
        Me.txtZeroMin.Name = "txtZeroMin"
        Me.txtZeroMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtZeroMin.Size = New System.Drawing.Size(ciTruckStatusCorrect, ciTruckStatusStop)
        Me.txtZeroMin.TabIndex = 141
        Me.txtZeroMin.Text = "0"
        Me.txtZeroMin.Visible = False
        '
        'TxtBoardResetByInp4
        '
        Me.TxtBoardResetByInp4.AcceptsReturn = True
        Me.TxtBoardResetByInp4.AutoSize = False
        Me.TxtBoardResetByInp4.BackColor = System.Drawing.SystemColors.Window
        Me.TxtBoardResetByInp4.ContextMenu = Me.CMnuSave2BrdEffectRate
        Me.TxtBoardResetByInp4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtBoardResetByInp4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TxtBoardResetByInp4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtBoardResetByInp4.Location = New System.Drawing.Point(101, 609)
        Me.TxtBoardResetByInp4.MaxLength = 6
        Me.TxtBoardResetByInp4.Name = "TxtBoardResetByInp4"
        Me.TxtBoardResetByInp4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtBoardResetByInp4.Size = New System.Drawing.Size(43, ciTruckStatusStop)
        Me.TxtBoardResetByInp4.TabIndex = 142
        Me.TxtBoardResetByInp4.Text = "0"
        Me.TxtBoardResetByInp4.Visible = False
        '
        'GrHuntingControl
        '
        Me.GrHuntingControl.Controls.Add(Me.btnLED)
        Me.GrHuntingControl.Controls.Add(Me.GrTruckID)
        Me.GrHuntingControl.Controls.Add(Me.GrStatus)
        Me.GrHuntingControl.Controls.Add(Me.btnStart)
        Me.GrHuntingControl.Controls.Add(Me.btnStop)
        Me.GrHuntingControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrHuntingControl.Location = New System.Drawing.Point(237, 144)
        Me.GrHuntingControl.Name = "GrHuntingControl"
        Me.GrHuntingControl.Size = New System.Drawing.Size(666, 92)
        Me.GrHuntingControl.TabIndex = 144
        Me.GrHuntingControl.TabStop = False
        Me.GrHuntingControl.Text = "Hunting Control"
        Me.GrHuntingControl.Visible = False
        '
        'btnLED
        '
        Me.btnLED.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLED.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Plain
        Me.btnLED.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLED.Enabled = False
        Me.btnLED.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnLED.Location = New System.Drawing.Point(557, 31)
        Me.btnLED.Name = "btnLED"
        Me.btnLED.Shape = NineRays.Win.Widgets.ShapeKinds.Diamond
        Me.btnLED.Size = New System.Drawing.Size(ERR_ST_START_WGT_L_THRESHOLD, 60)
        Me.btnLED.TabIndex = 89
        Me.btnLED.Text = "Led"
        Me.btnLED.Visible = False
        '
        'GrTruckID
        '
        Me.GrTruckID.Controls.Add(Me.txtTruckID)
        Me.GrTruckID.Controls.Add(Me.btnChangeTruckID)
        Me.GrTruckID.Location = New System.Drawing.Point(8, 24)
        Me.GrTruckID.Name = "GrTruckID"
        Me.GrTruckID.Size = New System.Drawing.Size(174, 64)
        Me.GrTruckID.TabIndex = 88
        Me.GrTruckID.TabStop = False
        Me.GrTruckID.Text = "Truck ID"
        '
        'txtTruckID
        '
        Me.txtTruckID.Location = New System.Drawing.Point(16, ciA23_Filter1)
        Me.txtTruckID.MaxLength = 16
        Me.txtTruckID.Name = "txtTruckID"
        Me.txtTruckID.Size = New System.Drawing.Size(146, 27)
        Me.txtTruckID.TabIndex = 0
        Me.txtTruckID.Text = "TruckID"
        '
        'btnChangeTruckID
        '
        Me.btnChangeTruckID.Location = New System.Drawing.Point(144, 20)
        Me.btnChangeTruckID.Name = "btnChangeTruckID"
        Me.btnChangeTruckID.Size = New System.Drawing.Size(ciTruckStatusStartZero2, ciTruckStatusCheck)
        Me.btnChangeTruckID.TabIndex = 1
        Me.btnChangeTruckID.Text = "Change"
        Me.btnChangeTruckID.Visible = False
        '
        'GrStatus
        '
        Me.GrStatus.Controls.Add(Me.LbLStatus)
        Me.GrStatus.Location = New System.Drawing.Point(324, 16)
        Me.GrStatus.Name = "GrStatus"
        Me.GrStatus.Size = New System.Drawing.Size(230, 72)
        Me.GrStatus.TabIndex = 87
        Me.GrStatus.TabStop = False
        Me.GrStatus.Text = "Status"
        '
        'LbLStatus
        '
        Me.LbLStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbLStatus.Location = New System.Drawing.Point(68, 28)
        Me.LbLStatus.Name = "LbLStatus"
        Me.LbLStatus.Size = New System.Drawing.Size(150, 25)
        Me.LbLStatus.TabIndex = 0
        Me.LbLStatus.Text = "HUNTING / IDLE"
        Me.LbLStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnStart
        '
        Me.btnStart.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Plain
        Me.btnStart.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnStart.Location = New System.Drawing.Point(198, 24)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.PushDepth = 3
        Me.btnStart.Shape = NineRays.Win.Widgets.ShapeKinds.Oval
        Me.btnStart.Size = New System.Drawing.Size(ciTruckStStatusShowFinalResult, 60)
        Me.btnStart.TabIndex = 86
        Me.btnStart.Text = "Start "
        '
        'btnStop
        '
        Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStop.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Plain
        Me.btnStop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStop.Enabled = False
        Me.btnStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnStop.Location = New System.Drawing.Point(557, 24)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Shape = NineRays.Win.Widgets.ShapeKinds.Diamond
        Me.btnStop.Size = New System.Drawing.Size(ERR_ST_START_WGT_L_THRESHOLD, 60)
        Me.btnStop.TabIndex = 85
        Me.btnStop.Text = "Stop"
        '
        'GrAxlesAll
        '
        Me.GrAxlesAll.Controls.Add(Me.btnShowTruckSummary)
        Me.GrAxlesAll.Controls.Add(Me.VScrollBarAxlesAll)
        Me.GrAxlesAll.Controls.Add(Me.GrAxlesLineBase)
        Me.GrAxlesAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrAxlesAll.Location = New System.Drawing.Point(19, 236)
        Me.GrAxlesAll.Name = "GrAxlesAll"
        Me.GrAxlesAll.Size = New System.Drawing.Size(848, 128)
        Me.GrAxlesAll.TabIndex = 145
        Me.GrAxlesAll.TabStop = False
        Me.GrAxlesAll.Text = "Axles"
        '
        'btnShowTruckSummary
        '
        Me.btnShowTruckSummary.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnShowTruckSummary.Location = New System.Drawing.Point(96, 92)
        Me.btnShowTruckSummary.Name = "btnShowTruckSummary"
        Me.btnShowTruckSummary.Size = New System.Drawing.Size(605, 29)
        Me.btnShowTruckSummary.TabIndex = 6
        Me.btnShowTruckSummary.Text = "Show Truck Summary"
        Me.btnShowTruckSummary.Visible = False
        '
        'VScrollBarAxlesAll
        '
        Me.VScrollBarAxlesAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VScrollBarAxlesAll.Location = New System.Drawing.Point(821, 24)
        Me.VScrollBarAxlesAll.Name = "VScrollBarAxlesAll"
        Me.VScrollBarAxlesAll.Size = New System.Drawing.Size(21, 92)
        Me.VScrollBarAxlesAll.TabIndex = 5
        Me.VScrollBarAxlesAll.Visible = False
        '
        'GrAxlesLineBase
        '
        Me.GrAxlesLineBase.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrAxlesLineBase.Controls.Add(Me.LbLAxlesHelpBase)
        Me.GrAxlesLineBase.Controls.Add(Me.LbLAxlesErrorBase)
        Me.GrAxlesLineBase.Controls.Add(Me.LbLWheelRightBase)
        Me.GrAxlesLineBase.Controls.Add(Me.LbLWheelLeftBase)
        Me.GrAxlesLineBase.Controls.Add(Me.LbLAxlesSerNumberBase)
        Me.GrAxlesLineBase.Location = New System.Drawing.Point(20, 24)
        Me.GrAxlesLineBase.Name = "GrAxlesLineBase"
        Me.GrAxlesLineBase.Size = New System.Drawing.Size(790, 40)
        Me.GrAxlesLineBase.TabIndex = 4
        Me.GrAxlesLineBase.TabStop = False
        '
        'LbLAxlesHelpBase
        '
        Me.LbLAxlesHelpBase.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LbLAxlesHelpBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLAxlesHelpBase.Font = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLAxlesHelpBase.Location = New System.Drawing.Point(748, 12)
        Me.LbLAxlesHelpBase.Name = "LbLAxlesHelpBase"
        Me.LbLAxlesHelpBase.Size = New System.Drawing.Size(28, ciA23_Filter1)
        Me.LbLAxlesHelpBase.TabIndex = 8
        Me.LbLAxlesHelpBase.Text = "?"
        Me.LbLAxlesHelpBase.Visible = False
        '
        'LbLAxlesErrorBase
        '
        Me.LbLAxlesErrorBase.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LbLAxlesErrorBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLAxlesErrorBase.Font = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLAxlesErrorBase.Location = New System.Drawing.Point(612, 12)
        Me.LbLAxlesErrorBase.Name = "LbLAxlesErrorBase"
        Me.LbLAxlesErrorBase.Size = New System.Drawing.Size(128, ciA23_Filter1)
        Me.LbLAxlesErrorBase.TabIndex = 7
        Me.LbLAxlesErrorBase.Text = "Axles#"
        '
        'LbLWheelRightBase
        '
        Me.LbLWheelRightBase.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LbLWheelRightBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLWheelRightBase.Font = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWheelRightBase.Location = New System.Drawing.Point(348, 12)
        Me.LbLWheelRightBase.Name = "LbLWheelRightBase"
        Me.LbLWheelRightBase.Size = New System.Drawing.Size(248, ciA23_Filter1)
        Me.LbLWheelRightBase.TabIndex = 6
        Me.LbLWheelRightBase.Text = "Axles#"
        '
        'LbLWheelLeftBase
        '
        Me.LbLWheelLeftBase.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LbLWheelLeftBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLWheelLeftBase.Font = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWheelLeftBase.Location = New System.Drawing.Point(92, 12)
        Me.LbLWheelLeftBase.Name = "LbLWheelLeftBase"
        Me.LbLWheelLeftBase.Size = New System.Drawing.Size(240, ciA23_Filter1)
        Me.LbLWheelLeftBase.TabIndex = 5
        Me.LbLWheelLeftBase.Text = "Axles#"
        '
        'LbLAxlesSerNumberBase
        '
        Me.LbLAxlesSerNumberBase.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LbLAxlesSerNumberBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLAxlesSerNumberBase.Font = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLAxlesSerNumberBase.Location = New System.Drawing.Point(8, 12)
        Me.LbLAxlesSerNumberBase.Name = "LbLAxlesSerNumberBase"
        Me.LbLAxlesSerNumberBase.Size = New System.Drawing.Size(76, ciA23_Filter1)
        Me.LbLAxlesSerNumberBase.TabIndex = 4
        Me.LbLAxlesSerNumberBase.Text = "Axle #"
        '
        'btnDoAxle
        '
        Me.btnDoAxle.Location = New System.Drawing.Point(859, 276)
        Me.btnDoAxle.Name = "btnDoAxle"
        Me.btnDoAxle.Size = New System.Drawing.Size(87, ciA23_Filter1)
        Me.btnDoAxle.TabIndex = 146
        Me.btnDoAxle.Text = "DoAxle"
        Me.btnDoAxle.Visible = False
        '
        'GrScaleLeft
        '
        Me.GrScaleLeft.Controls.Add(Me.GrSetZeroWgtToLeft)
        Me.GrScaleLeft.Controls.Add(Me.GrCurrWgtLeft)
        Me.GrScaleLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrScaleLeft.Location = New System.Drawing.Point(263, 376)
        Me.GrScaleLeft.Name = "GrScaleLeft"
        Me.GrScaleLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GrScaleLeft.Size = New System.Drawing.Size(425, 110)
        Me.GrScaleLeft.TabIndex = 147
        Me.GrScaleLeft.TabStop = False
        Me.GrScaleLeft.Text = "ScaleLeft"
        Me.GrScaleLeft.Visible = False
        '
        'GrSetZeroWgtToLeft
        '
        Me.GrSetZeroWgtToLeft.Controls.Add(Me.btnZeroManualBase)
        Me.GrSetZeroWgtToLeft.Controls.Add(Me.picZeroFromBase)
        Me.GrSetZeroWgtToLeft.Controls.Add(Me.btnZeroCalibBase)
        Me.GrSetZeroWgtToLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrSetZeroWgtToLeft.Location = New System.Drawing.Point(201, 24)
        Me.GrSetZeroWgtToLeft.Name = "GrSetZeroWgtToLeft"
        Me.GrSetZeroWgtToLeft.Size = New System.Drawing.Size(217, 80)
        Me.GrSetZeroWgtToLeft.TabIndex = 1
        Me.GrSetZeroWgtToLeft.TabStop = False
        Me.GrSetZeroWgtToLeft.Text = "Set Zero weight to:"
        '
        'btnZeroManualBase
        '
        Me.btnZeroManualBase.Location = New System.Drawing.Point(7, 48)
        Me.btnZeroManualBase.Name = "btnZeroManualBase"
        Me.btnZeroManualBase.Size = New System.Drawing.Size(85, 29)
        Me.btnZeroManualBase.TabIndex = 3
        Me.btnZeroManualBase.Text = "Manual"
        '
        'picZeroFromBase
        '
        Me.picZeroFromBase.Image = CType(resources.GetObject("picZeroFromBase.Image"), System.Drawing.Image)
        Me.picZeroFromBase.Location = New System.Drawing.Point(20, 24)
        Me.picZeroFromBase.Name = "picZeroFromBase"
        Me.picZeroFromBase.Size = New System.Drawing.Size(61, 26)
        Me.picZeroFromBase.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picZeroFromBase.TabIndex = 2
        Me.picZeroFromBase.TabStop = False
        '
        'btnZeroCalibBase
        '
        Me.btnZeroCalibBase.Location = New System.Drawing.Point(ERR_ST_CARD_N_READY_GET_EXLE, 48)
        Me.btnZeroCalibBase.Name = "btnZeroCalibBase"
        Me.btnZeroCalibBase.Size = New System.Drawing.Size(115, 29)
        Me.btnZeroCalibBase.TabIndex = 1
        Me.btnZeroCalibBase.Text = csCalibrationZero
        '
        'GrCurrWgtLeft
        '
        Me.GrCurrWgtLeft.Controls.Add(Me.DLedCurWgtLeft)
        Me.GrCurrWgtLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrCurrWgtLeft.Location = New System.Drawing.Point(8, 24)
        Me.GrCurrWgtLeft.Name = "GrCurrWgtLeft"
        Me.GrCurrWgtLeft.Size = New System.Drawing.Size(187, 80)
        Me.GrCurrWgtLeft.TabIndex = 0
        Me.GrCurrWgtLeft.TabStop = False
        Me.GrCurrWgtLeft.Text = "GrCurrWgt"
        '
        'DLedCurWgtLeft
        '
        Me.DLedCurWgtLeft.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DLedCurWgtLeft.BackColor = System.Drawing.Color.Black
        Me.DLedCurWgtLeft.Bevel.InnerBorder = True
        Me.DLedCurWgtLeft.Bevel.OutterBorder = True
        Me.DLedCurWgtLeft.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Etched
        Me.DLedCurWgtLeft.Digits.ActiveColor = System.Drawing.Color.GreenYellow
        Me.DLedCurWgtLeft.Digits.AntiAlias = True
        Me.DLedCurWgtLeft.Digits.DigitHeight = 36
        Me.DLedCurWgtLeft.Digits.DigitSpace = 5
        Me.DLedCurWgtLeft.Digits.DigitWidth = 18
        Me.DLedCurWgtLeft.Digits.InactiveColor = System.Drawing.Color.Black
        Me.DLedCurWgtLeft.Digits.SegmentThickness = 5
        Me.DLedCurWgtLeft.Enabled = False
        Me.DLedCurWgtLeft.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DLedCurWgtLeft.ForeColor = System.Drawing.Color.Black
        Me.DLedCurWgtLeft.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DLedCurWgtLeft.Location = New System.Drawing.Point(8, 26)
        Me.DLedCurWgtLeft.Name = "DLedCurWgtLeft"
        Me.DLedCurWgtLeft.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DLedCurWgtLeft.Size = New System.Drawing.Size(167, 48)
        Me.DLedCurWgtLeft.TabIndex = 145
        Me.DLedCurWgtLeft.Text = "-7899.1234"
        Me.ToolTip2.SetToolTip(Me.DLedCurWgtLeft, "lklkl")
        '
        'btnDeleteAxle
        '
        Me.btnDeleteAxle.Location = New System.Drawing.Point(861, 313)
        Me.btnDeleteAxle.Name = "btnDeleteAxle"
        Me.btnDeleteAxle.Size = New System.Drawing.Size(84, ciA23_Filter1)
        Me.btnDeleteAxle.TabIndex = 148
        Me.btnDeleteAxle.Text = "DeleteAxle"
        Me.btnDeleteAxle.Visible = False
        '
        'ToolTip2
        '
        Me.ToolTip2.ShowAlways = True
        '
        'btnShowLastAxle
        '
        Me.btnShowLastAxle.Location = New System.Drawing.Point(859, 354)
        Me.btnShowLastAxle.Name = "btnShowLastAxle"
        Me.btnShowLastAxle.Size = New System.Drawing.Size(87, 40)
        Me.btnShowLastAxle.TabIndex = 149
        Me.btnShowLastAxle.Text = "Show Last Axle"
        Me.btnShowLastAxle.Visible = False
        '
        'LbLToolTip
        '
        Me.LbLToolTip.BackColor = System.Drawing.SystemColors.Info
        Me.LbLToolTip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LbLToolTip.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLToolTip.ForeColor = System.Drawing.Color.DarkBlue
        Me.LbLToolTip.Location = New System.Drawing.Point(720, 450)
        Me.LbLToolTip.Name = "LbLToolTip"
        Me.LbLToolTip.Size = New System.Drawing.Size(220, 50)
        Me.LbLToolTip.TabIndex = 150
        Me.LbLToolTip.Text = "ToolTip"
        Me.LbLToolTip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLToolTip.Visible = False
        '
        'LbLAutoSize
        '
        Me.LbLAutoSize.AutoSize = True
        Me.LbLAutoSize.BackColor = System.Drawing.SystemColors.Info
        Me.LbLAutoSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LbLAutoSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLAutoSize.ForeColor = System.Drawing.Color.DarkBlue
        Me.LbLAutoSize.Location = New System.Drawing.Point(25, 381)
        Me.LbLAutoSize.Name = "LbLAutoSize"
        Me.LbLAutoSize.Size = New System.Drawing.Size(67, 26)
        Me.LbLAutoSize.TabIndex = 151
        Me.LbLAutoSize.Text = "ToolTip"
        Me.LbLAutoSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLAutoSize.Visible = False
        '
        'GrPortName
        '
        Me.GrPortName.Controls.Add(Me.btnSuspendResume)
        Me.GrPortName.Controls.Add(Me.LbLShortPortName)
        Me.GrPortName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrPortName.Location = New System.Drawing.Point(20, 144)
        Me.GrPortName.Name = "GrPortName"
        Me.GrPortName.Size = New System.Drawing.Size(208, 92)
        Me.GrPortName.TabIndex = 152
        Me.GrPortName.TabStop = False
        Me.GrPortName.Text = "Communication type"
        Me.GrPortName.Visible = False
        '
        'btnSuspendResume
        '
        Me.btnSuspendResume.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSuspendResume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSuspendResume.Location = New System.Drawing.Point(66, 58)
        Me.btnSuspendResume.Name = "btnSuspendResume"
        Me.btnSuspendResume.Size = New System.Drawing.Size(84, 30)
        Me.btnSuspendResume.TabIndex = 139
        Me.btnSuspendResume.Text = csSuspend
        Me.btnSuspendResume.Visible = False
        '
        'LbLShortPortName
        '
        Me.LbLShortPortName.BackColor = System.Drawing.SystemColors.Control
        Me.LbLShortPortName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLShortPortName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLShortPortName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLShortPortName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLShortPortName.Location = New System.Drawing.Point(16, 28)
        Me.LbLShortPortName.Name = "LbLShortPortName"
        Me.LbLShortPortName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLShortPortName.Size = New System.Drawing.Size(176, 26)
        Me.LbLShortPortName.TabIndex = ERR_ST_START_WGT_L_THRESHOLD
        Me.LbLShortPortName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TimerMainLoop
        '
        Me.TimerMainLoop.Interval = 200
        '
        'txt329AllowChangeAZlinits
        '
        Me.txt329AllowChangeAZlinits.AcceptsReturn = True
        Me.txt329AllowChangeAZlinits.AutoSize = False
        Me.txt329AllowChangeAZlinits.BackColor = System.Drawing.SystemColors.Window
        Me.txt329AllowChangeAZlinits.ContextMenu = Me.CMnuSave2BrdEffectRate
        Me.txt329AllowChangeAZlinits.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txt329AllowChangeAZlinits.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txt329AllowChangeAZlinits.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt329AllowChangeAZlinits.Location = New System.Drawing.Point(32, 446)
        Me.txt329AllowChangeAZlinits.MaxLength = 6
        Me.txt329AllowChangeAZlinits.Name = "txt329AllowChangeAZlinits"
        Me.txt329AllowChangeAZlinits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt329AllowChangeAZlinits.Size = New System.Drawing.Size(ciTruckStatusCorrect, ciTruckStatusStop)
        Me.txt329AllowChangeAZlinits.TabIndex = 153
        Me.txt329AllowChangeAZlinits.Text = "329"
        Me.txt329AllowChangeAZlinits.Visible = False
        '
        'txt312AllowChangeAZlinits
        '
        Me.txt312AllowChangeAZlinits.AcceptsReturn = True
        Me.txt312AllowChangeAZlinits.AutoSize = False
        Me.txt312AllowChangeAZlinits.BackColor = System.Drawing.SystemColors.Window
        Me.txt312AllowChangeAZlinits.ContextMenu = Me.CMnuSave2BrdEffectRate
        Me.txt312AllowChangeAZlinits.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txt312AllowChangeAZlinits.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txt312AllowChangeAZlinits.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt312AllowChangeAZlinits.Location = New System.Drawing.Point(115, 454)
        Me.txt312AllowChangeAZlinits.MaxLength = 6
        Me.txt312AllowChangeAZlinits.Name = "txt312AllowChangeAZlinits"
        Me.txt312AllowChangeAZlinits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt312AllowChangeAZlinits.Size = New System.Drawing.Size(ciTruckStatusCorrect, ciTruckStatusStop)
        Me.txt312AllowChangeAZlinits.TabIndex = 154
        Me.txt312AllowChangeAZlinits.Text = "312"
        Me.txt312AllowChangeAZlinits.Visible = False
        '
        'A2d_Weight
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, ciTruckStatusReady)
        Me.ClientSize = New System.Drawing.Size(950, 640)
        Me.Controls.Add(Me.txt312AllowChangeAZlinits)
        Me.Controls.Add(Me.txt329AllowChangeAZlinits)
        Me.Controls.Add(Me.GrPortName)
        Me.Controls.Add(Me.LbLAutoSize)
        Me.Controls.Add(Me.LbLToolTip)
        Me.Controls.Add(Me.btnShowLastAxle)
        Me.Controls.Add(Me.btnDeleteAxle)
        Me.Controls.Add(Me.GrScaleLeft)
        Me.Controls.Add(Me.btnDoAxle)
        Me.Controls.Add(Me.GrAxlesAll)
        Me.Controls.Add(Me.GrHuntingControl)
        Me.Controls.Add(Me.GrCurrentReading)
        Me.Controls.Add(Me.TxtBoardResetByInp4)
        Me.Controls.Add(Me.txtZeroMin)
        Me.Controls.Add(Me.txtZeroMax)
        Me.Controls.Add(Me.LblWelcome)
        Me.Controls.Add(Me.ProgressBar_0)
        Me.Controls.Add(Me.LbLErrorMessage)
        Me.Controls.Add(Me.Gr_In_Out)
        Me.Controls.Add(Me.Cbx_Unit)
        Me.Controls.Add(Me.LBLWork)
        Me.Controls.Add(Me.clstPorts)
        Me.Controls.Add(Me.ProgressBar0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.ContextMenu = Me.ContextMenuSelectAddress
        Me.Name = "A2d_Weight"
        Me.Text = "ELRELIO-4CH-TRUCK-HUNTER"
        Me.GrCurrentReading.ResumeLayout(False)
        Me.GrLoopTime.ResumeLayout(False)
        Me.Gr_In_Out.ResumeLayout(False)
        Me.Gr_Outputs.ResumeLayout(False)
        Me.Gr_Inputs.ResumeLayout(False)
        Me.GrHuntingControl.ResumeLayout(False)
        Me.GrTruckID.ResumeLayout(False)
        Me.GrStatus.ResumeLayout(False)
        Me.GrAxlesAll.ResumeLayout(False)
        Me.GrAxlesLineBase.ResumeLayout(False)
        Me.GrScaleLeft.ResumeLayout(False)
        Me.GrSetZeroWgtToLeft.ResumeLayout(False)
        Me.GrCurrWgtLeft.ResumeLayout(False)
        Me.GrPortName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub ' InitializeComponent

End Class ' A2d_Weight
