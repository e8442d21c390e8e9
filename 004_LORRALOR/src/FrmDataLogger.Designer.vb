<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDataLogger
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents clstPorts As System.Windows.Forms.CheckedListBox
    Public WithEvents LbLShortPortName As System.Windows.Forms.Label
    Public WithEvents ContextMenuSelectAddress As System.Windows.Forms.ContextMenu
    Public WithEvents MainMenu As System.Windows.Forms.MainMenu
    Public WithEvents MenuDataLogger As System.Windows.Forms.MenuItem
    Public WithEvents MenuDataLoggerParam As System.Windows.Forms.MenuItem
    Public WithEvents MenuStartLogging As System.Windows.Forms.MenuItem
    Public WithEvents MenuStopLogging As System.Windows.Forms.MenuItem
    Public WithEvents MenuGraph As System.Windows.Forms.MenuItem
    Public WithEvents MenuFinalWeight As System.Windows.Forms.MenuItem
    Public WithEvents PnlA2D As System.Windows.Forms.Panel
    Public WithEvents LBLCurWgt As System.Windows.Forms.Label
    Public WithEvents lblUnitNameWGT As System.Windows.Forms.Label
    Public WithEvents LbLLogState As System.Windows.Forms.Label
    Public WithEvents TmrSampling As System.Windows.Forms.Timer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.clstPorts = New System.Windows.Forms.CheckedListBox
        Me.LbLShortPortName = New System.Windows.Forms.Label
        Me.ContextMenuSelectAddress = New System.Windows.Forms.ContextMenu
        Me.components = New System.ComponentModel.Container
        Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.MenuDataLogger = New System.Windows.Forms.MenuItem
        Me.MenuDataLoggerParam = New System.Windows.Forms.MenuItem
        Me.MenuStartLogging = New System.Windows.Forms.MenuItem
        Me.MenuStopLogging = New System.Windows.Forms.MenuItem
        Me.MenuGraph = New System.Windows.Forms.MenuItem
        Me.MenuFinalWeight = New System.Windows.Forms.MenuItem
        Me.PnlA2D = New System.Windows.Forms.Panel
        Me.LBLCurWgt = New System.Windows.Forms.Label
        Me.lblUnitNameWGT = New System.Windows.Forms.Label
        Me.LbLLogState = New System.Windows.Forms.Label
        Me.TmrSampling = New System.Windows.Forms.Timer(Me.components)
        Me.PnlA2D.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDataLogger})
        '
        'MenuDataLogger
        '
        Me.MenuDataLogger.Index = 0
        Me.MenuDataLogger.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDataLoggerParam, Me.MenuStartLogging, Me.MenuStopLogging, Me.MenuGraph, Me.MenuFinalWeight})
        Me.MenuDataLogger.Text = "&Data Logger"
        '
        'MenuDataLoggerParam
        '
        Me.MenuDataLoggerParam.Index = 0
        Me.MenuDataLoggerParam.Text = "&Parameters..."
        '
        'MenuStartLogging
        '
        Me.MenuStartLogging.Index = 1
        Me.MenuStartLogging.Text = "&Start Logging"
        '
        'MenuStopLogging
        '
        Me.MenuStopLogging.Enabled = False
        Me.MenuStopLogging.Index = 2
        Me.MenuStopLogging.Text = "S&top Logging"
        '
        'MenuGraph
        '
        Me.MenuGraph.Index = 3
        Me.MenuGraph.Text = "Real-Time &Graph"
        '
        'MenuFinalWeight
        '
        Me.MenuFinalWeight.Index = 4
        Me.MenuFinalWeight.Text = "&Final Weight..."
        '
        'PnlA2D
        '
        Me.PnlA2D.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlA2D.Controls.Add(Me.LBLCurWgt)
        Me.PnlA2D.Controls.Add(Me.lblUnitNameWGT)
        Me.PnlA2D.Location = New System.Drawing.Point(330, 40)
        Me.PnlA2D.Name = "PnlA2D"
        Me.PnlA2D.Size = New System.Drawing.Size(300, 94)
        Me.PnlA2D.TabIndex = 2
        '
        'LBLCurWgt
        '
        Me.LBLCurWgt.Font = New System.Drawing.Font("Arial", 36.0!, System.Drawing.FontStyle.Bold)
        Me.LBLCurWgt.Location = New System.Drawing.Point(0, 10)
        Me.LBLCurWgt.Name = "LBLCurWgt"
        Me.LBLCurWgt.Size = New System.Drawing.Size(220, 70)
        Me.LBLCurWgt.TabIndex = 0
        Me.LBLCurWgt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUnitNameWGT
        '
        Me.lblUnitNameWGT.Font = New System.Drawing.Font("Arial", 18.0!)
        Me.lblUnitNameWGT.Location = New System.Drawing.Point(225, 30)
        Me.lblUnitNameWGT.Name = "lblUnitNameWGT"
        Me.lblUnitNameWGT.Size = New System.Drawing.Size(65, 40)
        Me.lblUnitNameWGT.TabIndex = 1
        Me.lblUnitNameWGT.Text = "kg"
        '
        'LbLLogState
        '
        Me.LbLLogState.Location = New System.Drawing.Point(12, 144)
        Me.LbLLogState.Name = "LbLLogState"
        Me.LbLLogState.Size = New System.Drawing.Size(618, 20)
        Me.LbLLogState.TabIndex = 3
        Me.LbLLogState.Text = "Not logging"
        '
        'TmrSampling
        '
        Me.TmrSampling.Interval = 100
        '
        'clstPorts
        '
        Me.clstPorts.Location = New System.Drawing.Point(12, 40)
        Me.clstPorts.Name = "clstPorts"
        Me.clstPorts.Size = New System.Drawing.Size(300, 94)
        Me.clstPorts.TabIndex = 0
        '
        'LbLShortPortName
        '
        Me.LbLShortPortName.Location = New System.Drawing.Point(12, 12)
        Me.LbLShortPortName.Name = "LbLShortPortName"
        Me.LbLShortPortName.Size = New System.Drawing.Size(300, 20)
        Me.LbLShortPortName.TabIndex = 1
        '
        'FrmDataLogger
        '
        Me.ClientSize = New System.Drawing.Size(642, 172)
        Me.ContextMenu = Me.ContextMenuSelectAddress
        Me.Controls.Add(Me.clstPorts)
        Me.Controls.Add(Me.LbLShortPortName)
        Me.Controls.Add(Me.PnlA2D)
        Me.Controls.Add(Me.LbLLogState)
        Me.Menu = Me.MainMenu
        Me.Name = "FrmDataLogger"
        Me.Text = "Data Logger"
        Me.PnlA2D.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
