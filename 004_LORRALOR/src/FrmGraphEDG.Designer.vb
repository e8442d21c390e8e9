Partial Class frmGraph
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LbLLast_sample As System.Windows.Forms.Label
    Public WithEvents LblLeftIndex As System.Windows.Forms.Label
    Friend WithEvents pctGraph As System.Windows.Forms.Panel
    Public WithEvents pctXscale As System.Windows.Forms.PictureBox
    Public WithEvents lblMinTime As System.Windows.Forms.Label
    Friend WithEvents tmrGraph As System.Windows.Forms.Timer
    Friend WithEvents LbLamp As System.Windows.Forms.Label
    Friend WithEvents LbLSPstateD As System.Windows.Forms.Label
    Friend WithEvents LbLUnit As System.Windows.Forms.Label
    Friend WithEvents LbLTimeUnit As System.Windows.Forms.Label
    Friend WithEvents OscGraph As NineRays.Win.Widgets.Oscilloscope
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Public WithEvents lblLeftpct As System.Windows.Forms.Label
    Friend WithEvents btnMaximize As System.Windows.Forms.Button
    Friend WithEvents LBLAutosize As System.Windows.Forms.Label
    Friend WithEvents BtnCopyLogFile As System.Windows.Forms.Button
    Friend WithEvents TmrCopyMsg As System.Windows.Forms.Timer
    Friend WithEvents LbLNextSample As System.Windows.Forms.Label
    Friend WithEvents LbLWgtSamplingRate As System.Windows.Forms.Label
    Friend WithEvents LbLNextSampleValue As System.Windows.Forms.Label
    Friend WithEvents LbLNextSampleUnit As System.Windows.Forms.Label
    Friend WithEvents LbLLast_sampleUnit As System.Windows.Forms.Label
    Friend WithEvents LbLLast_sampleValue As System.Windows.Forms.Label
    Public WithEvents lblAutoSz As System.Windows.Forms.Label
    Public WithEvents ShpPoint2 As System.Windows.Forms.Label
    Public WithEvents lblMinmaxCouner As System.Windows.Forms.Label
    Public WithEvents LbLMinGraphWgt_Limit As System.Windows.Forms.Label
    Public WithEvents LbLMaxGraphWgt_Limit As System.Windows.Forms.Label
    Public WithEvents LblErr_Msg As System.Windows.Forms.Label
    Friend WithEvents lblMsg_text As System.Windows.Forms.Label
    Public WithEvents lblRightIndex As System.Windows.Forms.Label
    Public WithEvents txtMaxRange As System.Windows.Forms.TextBox
    Public WithEvents txtMinRange As System.Windows.Forms.TextBox
    Public WithEvents pctYscale As System.Windows.Forms.PictureBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtMinDif As System.Windows.Forms.TextBox
    Public WithEvents TxtMaxTime As System.Windows.Forms.TextBox
    Public WithEvents TxtMinTime As System.Windows.Forms.TextBox
    Public WithEvents lblCurIndex As System.Windows.Forms.Label
    Public WithEvents lblMaxTime As System.Windows.Forms.Label
    Public WithEvents txtCurIndex As System.Windows.Forms.TextBox
    Public WithEvents txtMinMaxCouner As System.Windows.Forms.TextBox
    Public WithEvents txtLeftpct As System.Windows.Forms.TextBox
    Public WithEvents txtRightIndex As System.Windows.Forms.TextBox
    Public WithEvents txtLeftIndex As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGraph))
        Me.txtMaxRange = New System.Windows.Forms.TextBox
        Me.txtMinRange = New System.Windows.Forms.TextBox
        Me.pctYscale = New System.Windows.Forms.PictureBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.LbLMinGraphWgt_Limit = New System.Windows.Forms.Label
        Me.pctGraph = New System.Windows.Forms.Panel
        Me.ShpPoint2 = New System.Windows.Forms.Label
        Me.lblAutoSz = New System.Windows.Forms.Label
        Me.OscGraph = New NineRays.Win.Widgets.Oscilloscope
        Me.LbLMaxGraphWgt_Limit = New System.Windows.Forms.Label
        Me.txtMinDif = New System.Windows.Forms.TextBox
        Me.TxtMaxTime = New System.Windows.Forms.TextBox
        Me.TxtMinTime = New System.Windows.Forms.TextBox
        Me.lblMaxTime = New System.Windows.Forms.Label
        Me.txtCurIndex = New System.Windows.Forms.TextBox
        Me.txtMinMaxCouner = New System.Windows.Forms.TextBox
        Me.txtLeftpct = New System.Windows.Forms.TextBox
        Me.txtRightIndex = New System.Windows.Forms.TextBox
        Me.txtLeftIndex = New System.Windows.Forms.TextBox
        Me.lblCurIndex = New System.Windows.Forms.Label
        Me.lblMinmaxCouner = New System.Windows.Forms.Label
        Me.lblLeftpct = New System.Windows.Forms.Label
        Me.lblRightIndex = New System.Windows.Forms.Label
        Me.LblLeftIndex = New System.Windows.Forms.Label
        Me.pctXscale = New System.Windows.Forms.PictureBox
        Me.lblMinTime = New System.Windows.Forms.Label
        Me.tmrGraph = New System.Windows.Forms.Timer(Me.components)
        Me.LbLamp = New System.Windows.Forms.Label
        Me.LbLSPstateD = New System.Windows.Forms.Label
        Me.LbLUnit = New System.Windows.Forms.Label
        Me.LbLTimeUnit = New System.Windows.Forms.Label
        Me.btnRestore = New System.Windows.Forms.Button
        Me.btnMaximize = New System.Windows.Forms.Button
        Me.LBLAutosize = New System.Windows.Forms.Label
        Me.BtnCopyLogFile = New System.Windows.Forms.Button
        Me.LblErr_Msg = New System.Windows.Forms.Label
        Me.TmrCopyMsg = New System.Windows.Forms.Timer(Me.components)
        Me.LbLNextSample = New System.Windows.Forms.Label
        Me.LbLWgtSamplingRate = New System.Windows.Forms.Label
        Me.LbLNextSampleValue = New System.Windows.Forms.Label
        Me.LbLNextSampleUnit = New System.Windows.Forms.Label
        Me.LbLLast_sampleValue = New System.Windows.Forms.Label
        Me.LbLLast_sampleUnit = New System.Windows.Forms.Label
        Me.lblMsg_text = New System.Windows.Forms.Label
        Me.LbLLast_sample = New System.Windows.Forms.Label
        Me.Frame1.SuspendLayout()
        Me.pctGraph.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtMaxRange
        '
        Me.txtMaxRange.AcceptsReturn = True
        Me.txtMaxRange.AutoSize = False
        Me.txtMaxRange.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxRange.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxRange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxRange.Location = New System.Drawing.Point(6, 10)
        Me.txtMaxRange.MaxLength = 0
        Me.txtMaxRange.Name = "txtMaxRange"
        Me.txtMaxRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxRange.Size = New System.Drawing.Size(40, 21)
        Me.txtMaxRange.TabIndex = 10
        Me.txtMaxRange.Text = "300"
        Me.txtMaxRange.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMinRange
        '
        Me.txtMinRange.AcceptsReturn = True
        Me.txtMinRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMinRange.AutoSize = False
        Me.txtMinRange.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinRange.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinRange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinRange.Location = New System.Drawing.Point(34, 391)
        Me.txtMinRange.MaxLength = 0
        Me.txtMinRange.Name = "txtMinRange"
        Me.txtMinRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinRange.Size = New System.Drawing.Size(39, 20)
        Me.txtMinRange.TabIndex = 9
        Me.txtMinRange.Text = "100"
        '
        'pctYscale
        '
        Me.pctYscale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pctYscale.BackColor = System.Drawing.SystemColors.Control
        Me.pctYscale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctYscale.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctYscale.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pctYscale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pctYscale.Location = New System.Drawing.Point(0, 35)
        Me.pctYscale.Name = "pctYscale"
        Me.pctYscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctYscale.Size = New System.Drawing.Size(59, 353)
        Me.pctYscale.TabIndex = 8
        Me.pctYscale.TabStop = False
        '
        'Frame1
        '
        Me.Frame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame1.BackColor = System.Drawing.Color.Lime
        Me.Frame1.Controls.Add(Me.LbLMinGraphWgt_Limit)
        Me.Frame1.Controls.Add(Me.pctGraph)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(67, 32)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(658, 352)
        Me.Frame1.TabIndex = 7
        Me.Frame1.TabStop = False
        '
        'LbLMinGraphWgt_Limit
        '
        Me.LbLMinGraphWgt_Limit.BackColor = System.Drawing.Color.Yellow
        Me.LbLMinGraphWgt_Limit.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLMinGraphWgt_Limit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbLMinGraphWgt_Limit.ForeColor = System.Drawing.Color.Red
        Me.LbLMinGraphWgt_Limit.Location = New System.Drawing.Point(30, 168)
        Me.LbLMinGraphWgt_Limit.Name = "LbLMinGraphWgt_Limit"
        Me.LbLMinGraphWgt_Limit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLMinGraphWgt_Limit.Size = New System.Drawing.Size(323, 7)
        Me.LbLMinGraphWgt_Limit.TabIndex = 34
        Me.LbLMinGraphWgt_Limit.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pctGraph
        '
        Me.pctGraph.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pctGraph.BackColor = System.Drawing.Color.Black
        Me.pctGraph.Controls.Add(Me.ShpPoint2)
        Me.pctGraph.Controls.Add(Me.lblAutoSz)
        Me.pctGraph.Controls.Add(Me.OscGraph)
        Me.pctGraph.Controls.Add(Me.LbLMaxGraphWgt_Limit)
        Me.pctGraph.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctGraph.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pctGraph.ForeColor = System.Drawing.Color.White
        Me.pctGraph.Location = New System.Drawing.Point(0, 8)
        Me.pctGraph.Name = "pctGraph"
        Me.pctGraph.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctGraph.Size = New System.Drawing.Size(1300, 344)
        Me.pctGraph.TabIndex = 1
        Me.pctGraph.TabStop = True
        '
        'ShpPoint2
        '
        Me.ShpPoint2.AutoSize = True
        Me.ShpPoint2.BackColor = System.Drawing.Color.Transparent
        Me.ShpPoint2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShpPoint2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShpPoint2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShpPoint2.Location = New System.Drawing.Point(175, 12)
        Me.ShpPoint2.Name = "ShpPoint2"
        Me.ShpPoint2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShpPoint2.Size = New System.Drawing.Size(13, 19)
        Me.ShpPoint2.TabIndex = 43
        Me.ShpPoint2.Text = "o"
        Me.ShpPoint2.Visible = False
        '
        'lblAutoSz
        '
        Me.lblAutoSz.AutoSize = True
        Me.lblAutoSz.BackColor = System.Drawing.SystemColors.Control
        Me.lblAutoSz.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAutoSz.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAutoSz.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAutoSz.Location = New System.Drawing.Point(103, 48)
        Me.lblAutoSz.Name = "lblAutoSz"
        Me.lblAutoSz.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAutoSz.Size = New System.Drawing.Size(63, 19)
        Me.lblAutoSz.TabIndex = 33
        Me.lblAutoSz.Text = "lblAutoSz"
        Me.lblAutoSz.Visible = False
        '
        'OscGraph
        '
        Me.OscGraph.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OscGraph.BackColor = System.Drawing.Color.Black
        Me.OscGraph.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Lowered
        Me.OscGraph.EnableSecondRay = True
        Me.OscGraph.ForeColor = System.Drawing.Color.MistyRose
        Me.OscGraph.GridStepX = 40
        Me.OscGraph.GridStepY = 40
        Me.OscGraph.Location = New System.Drawing.Point(10, 24)
        Me.OscGraph.Maximum = 200
        Me.OscGraph.Name = "OscGraph"
        Me.OscGraph.Size = New System.Drawing.Size(710, 180)
        Me.OscGraph.TabIndex = 45
        Me.OscGraph.Text = "Oscilloscope1"
        Me.OscGraph.Visible = False
        '
        'LbLMaxGraphWgt_Limit
        '
        Me.LbLMaxGraphWgt_Limit.BackColor = System.Drawing.Color.Yellow
        Me.LbLMaxGraphWgt_Limit.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLMaxGraphWgt_Limit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbLMaxGraphWgt_Limit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLMaxGraphWgt_Limit.Location = New System.Drawing.Point(30, 69)
        Me.LbLMaxGraphWgt_Limit.Name = "LbLMaxGraphWgt_Limit"
        Me.LbLMaxGraphWgt_Limit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLMaxGraphWgt_Limit.Size = New System.Drawing.Size(323, 7)
        Me.LbLMaxGraphWgt_Limit.TabIndex = 35
        Me.LbLMaxGraphWgt_Limit.Text = "Label2"
        '
        'txtMinDif
        '
        Me.txtMinDif.AcceptsReturn = True
        Me.txtMinDif.AutoSize = False
        Me.txtMinDif.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinDif.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinDif.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinDif.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinDif.Location = New System.Drawing.Point(25, 222)
        Me.txtMinDif.MaxLength = 0
        Me.txtMinDif.Name = "txtMinDif"
        Me.txtMinDif.ReadOnly = True
        Me.txtMinDif.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinDif.Size = New System.Drawing.Size(52, 24)
        Me.txtMinDif.TabIndex = 58
        Me.txtMinDif.Text = "0"
        Me.txtMinDif.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtMinDif.Visible = False
        '
        'TxtMaxTime
        '
        Me.TxtMaxTime.AcceptsReturn = True
        Me.TxtMaxTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtMaxTime.AutoSize = False
        Me.TxtMaxTime.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMaxTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtMaxTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtMaxTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtMaxTime.Location = New System.Drawing.Point(670, 400)
        Me.TxtMaxTime.MaxLength = 0
        Me.TxtMaxTime.Name = "TxtMaxTime"
        Me.TxtMaxTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtMaxTime.Size = New System.Drawing.Size(62, 21)
        Me.TxtMaxTime.TabIndex = 54
        Me.TxtMaxTime.Text = "0"
        Me.TxtMaxTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtMinTime
        '
        Me.TxtMinTime.AcceptsReturn = True
        Me.TxtMinTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TxtMinTime.AutoSize = False
        Me.TxtMinTime.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMinTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtMinTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtMinTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtMinTime.Location = New System.Drawing.Point(79, 400)
        Me.TxtMinTime.MaxLength = 0
        Me.TxtMinTime.Name = "TxtMinTime"
        Me.TxtMinTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtMinTime.Size = New System.Drawing.Size(63, 20)
        Me.TxtMinTime.TabIndex = 50
        Me.TxtMinTime.Text = "0"
        Me.TxtMinTime.Visible = False
        '
        'lblMaxTime
        '
        Me.lblMaxTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxTime.Location = New System.Drawing.Point(319, 13)
        Me.lblMaxTime.Name = "lblMaxTime"
        Me.lblMaxTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxTime.Size = New System.Drawing.Size(57, 14)
        Me.lblMaxTime.TabIndex = 56
        Me.lblMaxTime.Text = "Time(ms)"
        Me.lblMaxTime.Visible = False
        '
        'txtCurIndex
        '
        Me.txtCurIndex.AcceptsReturn = True
        Me.txtCurIndex.AutoSize = False
        Me.txtCurIndex.BackColor = System.Drawing.SystemColors.Window
        Me.txtCurIndex.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCurIndex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCurIndex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCurIndex.Location = New System.Drawing.Point(284, 397)
        Me.txtCurIndex.MaxLength = 0
        Me.txtCurIndex.Name = "txtCurIndex"
        Me.txtCurIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCurIndex.Size = New System.Drawing.Size(74, 24)
        Me.txtCurIndex.TabIndex = 74
        Me.txtCurIndex.Text = "0"
        Me.txtCurIndex.Visible = False
        '
        'txtMinMaxCouner
        '
        Me.txtMinMaxCouner.AcceptsReturn = True
        Me.txtMinMaxCouner.AutoSize = False
        Me.txtMinMaxCouner.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinMaxCouner.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinMaxCouner.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinMaxCouner.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinMaxCouner.Location = New System.Drawing.Point(469, 402)
        Me.txtMinMaxCouner.MaxLength = 0
        Me.txtMinMaxCouner.Name = "txtMinMaxCouner"
        Me.txtMinMaxCouner.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinMaxCouner.Size = New System.Drawing.Size(25, 24)
        Me.txtMinMaxCouner.TabIndex = 72
        Me.txtMinMaxCouner.Text = "0"
        Me.txtMinMaxCouner.Visible = False
        '
        'txtLeftpct
        '
        Me.txtLeftpct.AcceptsReturn = True
        Me.txtLeftpct.AutoSize = False
        Me.txtLeftpct.BackColor = System.Drawing.SystemColors.Window
        Me.txtLeftpct.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLeftpct.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLeftpct.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLeftpct.Location = New System.Drawing.Point(414, 434)
        Me.txtLeftpct.MaxLength = 0
        Me.txtLeftpct.Name = "txtLeftpct"
        Me.txtLeftpct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLeftpct.Size = New System.Drawing.Size(80, 24)
        Me.txtLeftpct.TabIndex = 70
        Me.txtLeftpct.Text = "0"
        Me.txtLeftpct.Visible = False
        '
        'txtRightIndex
        '
        Me.txtRightIndex.AcceptsReturn = True
        Me.txtRightIndex.AutoSize = False
        Me.txtRightIndex.BackColor = System.Drawing.SystemColors.Window
        Me.txtRightIndex.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRightIndex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRightIndex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRightIndex.Location = New System.Drawing.Point(592, 434)
        Me.txtRightIndex.MaxLength = 0
        Me.txtRightIndex.Name = "txtRightIndex"
        Me.txtRightIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRightIndex.Size = New System.Drawing.Size(51, 24)
        Me.txtRightIndex.TabIndex = 68
        Me.txtRightIndex.Text = "0"
        Me.txtRightIndex.Visible = False
        '
        'txtLeftIndex
        '
        Me.txtLeftIndex.AcceptsReturn = True
        Me.txtLeftIndex.AutoSize = False
        Me.txtLeftIndex.BackColor = System.Drawing.SystemColors.Window
        Me.txtLeftIndex.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLeftIndex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLeftIndex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLeftIndex.Location = New System.Drawing.Point(301, 434)
        Me.txtLeftIndex.MaxLength = 0
        Me.txtLeftIndex.Name = "txtLeftIndex"
        Me.txtLeftIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLeftIndex.Size = New System.Drawing.Size(52, 24)
        Me.txtLeftIndex.TabIndex = 66
        Me.txtLeftIndex.Text = "0"
        Me.txtLeftIndex.Visible = False
        '
        'lblCurIndex
        '
        Me.lblCurIndex.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCurIndex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurIndex.Location = New System.Drawing.Point(198, 402)
        Me.lblCurIndex.Name = "lblCurIndex"
        Me.lblCurIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCurIndex.Size = New System.Drawing.Size(76, 17)
        Me.lblCurIndex.TabIndex = 75
        Me.lblCurIndex.Text = "CurrentIndex"
        Me.lblCurIndex.Visible = False
        '
        'lblMinmaxCouner
        '
        Me.lblMinmaxCouner.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinmaxCouner.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinmaxCouner.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinmaxCouner.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinmaxCouner.Location = New System.Drawing.Point(373, 402)
        Me.lblMinmaxCouner.Name = "lblMinmaxCouner"
        Me.lblMinmaxCouner.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinmaxCouner.Size = New System.Drawing.Size(95, 24)
        Me.lblMinmaxCouner.TabIndex = 73
        Me.lblMinmaxCouner.Text = "MinMaxCounter"
        Me.lblMinmaxCouner.Visible = False
        '
        'lblLeftpct
        '
        Me.lblLeftpct.BackColor = System.Drawing.SystemColors.Control
        Me.lblLeftpct.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLeftpct.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLeftpct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLeftpct.Location = New System.Drawing.Point(366, 434)
        Me.lblLeftpct.Name = "lblLeftpct"
        Me.lblLeftpct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLeftpct.Size = New System.Drawing.Size(42, 24)
        Me.lblLeftpct.TabIndex = 71
        Me.lblLeftpct.Text = "Leftpct"
        Me.lblLeftpct.Visible = False
        '
        'lblRightIndex
        '
        Me.lblRightIndex.BackColor = System.Drawing.SystemColors.Control
        Me.lblRightIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRightIndex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRightIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRightIndex.Location = New System.Drawing.Point(515, 434)
        Me.lblRightIndex.Name = "lblRightIndex"
        Me.lblRightIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRightIndex.Size = New System.Drawing.Size(61, 15)
        Me.lblRightIndex.TabIndex = 69
        Me.lblRightIndex.Text = "RightIndex"
        Me.lblRightIndex.Visible = False
        '
        'LblLeftIndex
        '
        Me.LblLeftIndex.BackColor = System.Drawing.SystemColors.Control
        Me.LblLeftIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblLeftIndex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLeftIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblLeftIndex.Location = New System.Drawing.Point(234, 434)
        Me.LblLeftIndex.Name = "LblLeftIndex"
        Me.LblLeftIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblLeftIndex.Size = New System.Drawing.Size(61, 15)
        Me.LblLeftIndex.TabIndex = 67
        Me.LblLeftIndex.Text = "LeftIndex"
        Me.LblLeftIndex.Visible = False
        '
        'pctXscale
        '
        Me.pctXscale.AccessibleRole = System.Windows.Forms.AccessibleRole.Default
        Me.pctXscale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pctXscale.BackColor = System.Drawing.SystemColors.Control
        Me.pctXscale.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pctXscale.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctXscale.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pctXscale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pctXscale.Location = New System.Drawing.Point(77, 385)
        Me.pctXscale.Name = "pctXscale"
        Me.pctXscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctXscale.Size = New System.Drawing.Size(658, 17)
        Me.pctXscale.TabIndex = 76
        Me.pctXscale.TabStop = False
        '
        'lblMinTime
        '
        Me.lblMinTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinTime.Location = New System.Drawing.Point(102, 12)
        Me.lblMinTime.Name = "lblMinTime"
        Me.lblMinTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinTime.Size = New System.Drawing.Size(62, 15)
        Me.lblMinTime.TabIndex = 77
        Me.lblMinTime.Text = "Time(ms)"
        Me.lblMinTime.Visible = False
        '
        'tmrGraph
        '
        Me.tmrGraph.Interval = 1000
        '
        'LbLamp
        '
        Me.LbLamp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbLamp.AutoSize = True
        Me.LbLamp.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbLamp.Location = New System.Drawing.Point(398, 5)
        Me.LbLamp.Name = "LbLamp"
        Me.LbLamp.Size = New System.Drawing.Size(30, 35)
        Me.LbLamp.TabIndex = 78
        Me.LbLamp.Text = "O"
        Me.LbLamp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLamp.Visible = False
        '
        'LbLSPstateD
        '
        Me.LbLSPstateD.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbLSPstateD.Location = New System.Drawing.Point(575, 5)
        Me.LbLSPstateD.Name = "LbLSPstateD"
        Me.LbLSPstateD.Size = New System.Drawing.Size(69, 26)
        Me.LbLSPstateD.TabIndex = 80
        Me.LbLSPstateD.Text = "0"
        Me.LbLSPstateD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLSPstateD.Visible = False
        '
        'LbLUnit
        '
        Me.LbLUnit.Location = New System.Drawing.Point(59, 8)
        Me.LbLUnit.Name = "LbLUnit"
        Me.LbLUnit.Size = New System.Drawing.Size(27, 27)
        Me.LbLUnit.TabIndex = 81
        Me.LbLUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLTimeUnit
        '
        Me.LbLTimeUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbLTimeUnit.AutoSize = True
        Me.LbLTimeUnit.Location = New System.Drawing.Point(626, 402)
        Me.LbLTimeUnit.Name = "LbLTimeUnit"
        Me.LbLTimeUnit.Size = New System.Drawing.Size(32, 18)
        Me.LbLTimeUnit.TabIndex = 82
        Me.LbLTimeUnit.Text = "Sec."
        Me.LbLTimeUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRestore
        '
        Me.btnRestore.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRestore.Image = CType(resources.GetObject("btnRestore.Image"), System.Drawing.Image)
        Me.btnRestore.Location = New System.Drawing.Point(250, 9)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(30, 29)
        Me.btnRestore.TabIndex = 86
        '
        'btnMaximize
        '
        Me.btnMaximize.Image = CType(resources.GetObject("btnMaximize.Image"), System.Drawing.Image)
        Me.btnMaximize.Location = New System.Drawing.Point(224, 0)
        Me.btnMaximize.Name = "btnMaximize"
        Me.btnMaximize.Size = New System.Drawing.Size(30, 29)
        Me.btnMaximize.TabIndex = 85
        '
        'LBLAutosize
        '
        Me.LBLAutosize.AutoSize = True
        Me.LBLAutosize.Location = New System.Drawing.Point(10, 46)
        Me.LBLAutosize.Name = "LBLAutosize"
        Me.LBLAutosize.Size = New System.Drawing.Size(56, 18)
        Me.LBLAutosize.TabIndex = 88
        Me.LBLAutosize.Text = "Autosize"
        '
        'BtnCopyLogFile
        '
        Me.BtnCopyLogFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCopyLogFile.Image = CType(resources.GetObject("BtnCopyLogFile.Image"), System.Drawing.Image)
        Me.BtnCopyLogFile.Location = New System.Drawing.Point(283, 9)
        Me.BtnCopyLogFile.Name = "BtnCopyLogFile"
        Me.BtnCopyLogFile.Size = New System.Drawing.Size(30, 29)
        Me.BtnCopyLogFile.TabIndex = 89
        Me.BtnCopyLogFile.Text = "CLF"
        '
        'LblErr_Msg
        '
        Me.LblErr_Msg.BackColor = System.Drawing.SystemColors.HighlightText
        Me.LblErr_Msg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblErr_Msg.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblErr_Msg.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblErr_Msg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblErr_Msg.Location = New System.Drawing.Point(174, 13)
        Me.LblErr_Msg.Name = "LblErr_Msg"
        Me.LblErr_Msg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblErr_Msg.Size = New System.Drawing.Size(62, 19)
        Me.LblErr_Msg.TabIndex = 90
        Me.LblErr_Msg.Text = "LblErr_Msg"
        Me.LblErr_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblErr_Msg.Visible = False
        '
        'TmrCopyMsg
        '
        Me.TmrCopyMsg.Interval = 500
        '
        'LbLNextSample
        '
        Me.LbLNextSample.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LbLNextSample.AutoSize = True
        Me.LbLNextSample.BackColor = System.Drawing.SystemColors.Control
        Me.LbLNextSample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLNextSample.UseCompatibleTextRendering = True
        Me.LbLNextSample.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLNextSample.Location = New System.Drawing.Point(80, 408)
        Me.LbLNextSample.Name = "LbLNextSample"
        Me.LbLNextSample.Size = New System.Drawing.Size(104, 25)
        Me.LbLNextSample.TabIndex = 92
        Me.LbLNextSample.Text = "Next Sample"
        Me.LbLNextSample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLWgtSamplingRate
        '
        Me.LbLWgtSamplingRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LbLWgtSamplingRate.AutoSize = True
        Me.LbLWgtSamplingRate.BackColor = System.Drawing.SystemColors.Control
        Me.LbLWgtSamplingRate.Location = New System.Drawing.Point(77, 380)
        Me.LbLWgtSamplingRate.Name = "LbLWgtSamplingRate"
        Me.LbLWgtSamplingRate.Size = New System.Drawing.Size(113, 18)
        Me.LbLWgtSamplingRate.TabIndex = 94
        Me.LbLWgtSamplingRate.Text = "WgtSamplingRate"
        Me.LbLWgtSamplingRate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLNextSampleValue
        '
        Me.LbLNextSampleValue.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LbLNextSampleValue.BackColor = System.Drawing.SystemColors.Control
        Me.LbLNextSampleValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLNextSampleValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLNextSampleValue.Location = New System.Drawing.Point(331, 407)
        Me.LbLNextSampleValue.Name = "LbLNextSampleValue"
        Me.LbLNextSampleValue.Size = New System.Drawing.Size(39, 19)
        Me.LbLNextSampleValue.TabIndex = 95
        Me.LbLNextSampleValue.Text = "WgtSamplingRate"
        Me.LbLNextSampleValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLNextSampleUnit
        '
        Me.LbLNextSampleUnit.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LbLNextSampleUnit.BackColor = System.Drawing.SystemColors.Control
        Me.LbLNextSampleUnit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLNextSampleUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLNextSampleUnit.Location = New System.Drawing.Point(382, 407)
        Me.LbLNextSampleUnit.Name = "LbLNextSampleUnit"
        Me.LbLNextSampleUnit.Size = New System.Drawing.Size(40, 19)
        Me.LbLNextSampleUnit.TabIndex = 96
        Me.LbLNextSampleUnit.Text = "WgtSamplingRate"
        Me.LbLNextSampleUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLLast_sampleValue
        '
        Me.LbLLast_sampleValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbLLast_sampleValue.AutoSize = True
        Me.LbLLast_sampleValue.BackColor = System.Drawing.Color.White
        Me.LbLLast_sampleValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLLast_sampleValue.UseCompatibleTextRendering = True
        Me.LbLLast_sampleValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLast_sampleValue.Location = New System.Drawing.Point(623, 405)
        Me.LbLLast_sampleValue.Name = "LbLLast_sampleValue"
        Me.LbLLast_sampleValue.Size = New System.Drawing.Size(40, 25)
        Me.LbLLast_sampleValue.TabIndex = 97
        Me.LbLLast_sampleValue.Text = "0.00"
        Me.LbLLast_sampleValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLLast_sampleUnit
        '
        Me.LbLLast_sampleUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbLLast_sampleUnit.AutoSize = True
        Me.LbLLast_sampleUnit.BackColor = System.Drawing.Color.White
        Me.LbLLast_sampleUnit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLLast_sampleUnit.UseCompatibleTextRendering = True
        Me.LbLLast_sampleUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLast_sampleUnit.Location = New System.Drawing.Point(693, 405)
        Me.LbLLast_sampleUnit.Name = "LbLLast_sampleUnit"
        Me.LbLLast_sampleUnit.Size = New System.Drawing.Size(31, 25)
        Me.LbLLast_sampleUnit.TabIndex = 98
        Me.LbLLast_sampleUnit.Text = "ton"
        Me.LbLLast_sampleUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMsg_text
        '
        Me.lblMsg_text.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMsg_text.BackColor = System.Drawing.Color.White
        Me.lblMsg_text.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMsg_text.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblMsg_text.ForeColor = System.Drawing.Color.Black
        Me.lblMsg_text.Location = New System.Drawing.Point(560, 369)
        Me.lblMsg_text.Name = "lblMsg_text"
        Me.lblMsg_text.Size = New System.Drawing.Size(170, 24)
        Me.lblMsg_text.TabIndex = 101
        Me.lblMsg_text.Text = "message text"
        Me.lblMsg_text.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLLast_sample
        '
        Me.LbLLast_sample.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LbLLast_sample.AutoSize = True
        Me.LbLLast_sample.BackColor = System.Drawing.Color.White
        Me.LbLLast_sample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLLast_sample.UseCompatibleTextRendering = True
        Me.LbLLast_sample.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLLast_sample.Location = New System.Drawing.Point(460, 397)
        Me.LbLLast_sample.Name = "LbLLast_sample"
        Me.LbLLast_sample.Size = New System.Drawing.Size(143, 25)
        Me.LbLLast_sample.TabIndex = 102
        Me.LbLLast_sample.Text = "WgtSamplingRate"
        Me.LbLLast_sample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmGraph
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(746, 426)
        Me.Controls.Add(Me.LbLLast_sample)
        Me.Controls.Add(Me.lblMsg_text)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.LbLLast_sampleUnit)
        Me.Controls.Add(Me.LbLLast_sampleValue)
        Me.Controls.Add(Me.LbLWgtSamplingRate)
        Me.Controls.Add(Me.LbLNextSample)
        Me.Controls.Add(Me.LBLAutosize)
        Me.Controls.Add(Me.LbLTimeUnit)
        Me.Controls.Add(Me.LbLamp)
        Me.Controls.Add(Me.txtCurIndex)
        Me.Controls.Add(Me.txtMinMaxCouner)
        Me.Controls.Add(Me.txtLeftpct)
        Me.Controls.Add(Me.txtRightIndex)
        Me.Controls.Add(Me.txtLeftIndex)
        Me.Controls.Add(Me.txtMinDif)
        Me.Controls.Add(Me.TxtMaxTime)
        Me.Controls.Add(Me.txtMaxRange)
        Me.Controls.Add(Me.txtMinRange)
        Me.Controls.Add(Me.TxtMinTime)
        Me.Controls.Add(Me.LbLNextSampleUnit)
        Me.Controls.Add(Me.LbLNextSampleValue)
        Me.Controls.Add(Me.LblErr_Msg)
        Me.Controls.Add(Me.BtnCopyLogFile)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnMaximize)
        Me.Controls.Add(Me.LbLUnit)
        Me.Controls.Add(Me.LbLSPstateD)
        Me.Controls.Add(Me.lblMinTime)
        Me.Controls.Add(Me.pctXscale)
        Me.Controls.Add(Me.lblCurIndex)
        Me.Controls.Add(Me.lblMinmaxCouner)
        Me.Controls.Add(Me.lblLeftpct)
        Me.Controls.Add(Me.lblRightIndex)
        Me.Controls.Add(Me.LblLeftIndex)
        Me.Controls.Add(Me.lblMaxTime)
        Me.Controls.Add(Me.pctYscale)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(150, 150)
        Me.Name = "frmGraph"
        Me.Text = "frmGraph"
        Me.Frame1.ResumeLayout(False)
        Me.pctGraph.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
