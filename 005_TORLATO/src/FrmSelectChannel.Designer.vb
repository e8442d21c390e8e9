<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelectChannel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnChannelBase As System.Windows.Forms.Button
    Friend WithEvents GrChannelBase As System.Windows.Forms.GroupBox
    Friend WithEvents LbLLastCalibBase As System.Windows.Forms.Label
    Friend WithEvents LbLDateBase As System.Windows.Forms.Label
    Friend WithEvents LbLTimeBase As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GrChannelBase = New System.Windows.Forms.GroupBox
        Me.LbLTimeBase = New System.Windows.Forms.Label
        Me.LbLDateBase = New System.Windows.Forms.Label
        Me.LbLLastCalibBase = New System.Windows.Forms.Label
        Me.btnChannelBase = New System.Windows.Forms.Button
        Me.GrChannelBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrChannelBase
        '
        Me.GrChannelBase.Controls.Add(Me.LbLTimeBase)
        Me.GrChannelBase.Controls.Add(Me.LbLDateBase)
        Me.GrChannelBase.Controls.Add(Me.LbLLastCalibBase)
        Me.GrChannelBase.Controls.Add(Me.btnChannelBase)
        Me.GrChannelBase.Location = New System.Drawing.Point(18, 17)
        Me.GrChannelBase.Name = "GrChannelBase"
        Me.GrChannelBase.Size = New System.Drawing.Size(118, 207)
        Me.GrChannelBase.TabIndex = 5
        Me.GrChannelBase.TabStop = False
        Me.GrChannelBase.Text = "Channel Data"
        Me.GrChannelBase.Visible = False
        '
        'LbLTimeBase
        '
        Me.LbLTimeBase.Location = New System.Drawing.Point(13, 164)
        Me.LbLTimeBase.Name = "LbLTimeBase"
        Me.LbLTimeBase.Size = New System.Drawing.Size(91, 23)
        Me.LbLTimeBase.TabIndex = 8
        Me.LbLTimeBase.Text = "Time"
        '
        'LbLDateBase
        '
        Me.LbLDateBase.Location = New System.Drawing.Point(13, 128)
        Me.LbLDateBase.Name = "LbLDateBase"
        Me.LbLDateBase.Size = New System.Drawing.Size(99, 23)
        Me.LbLDateBase.TabIndex = 7
        Me.LbLDateBase.Text = " Date"
        '
        'LbLLastCalibBase
        '
        Me.LbLLastCalibBase.Location = New System.Drawing.Point(6, 72)
        Me.LbLLastCalibBase.Name = "LbLLastCalibBase"
        Me.LbLLastCalibBase.Size = New System.Drawing.Size(106, 40)
        Me.LbLLastCalibBase.TabIndex = 6
        Me.LbLLastCalibBase.Text = "Calibration Date"
        '
        'btnChannelBase
        '
        Me.btnChannelBase.Location = New System.Drawing.Point(11, 16)
        Me.btnChannelBase.Name = "btnChannelBase"
        Me.btnChannelBase.Size = New System.Drawing.Size(96, 40)
        Me.btnChannelBase.TabIndex = 4
        Me.btnChannelBase.Text = "CH2"
        Me.btnChannelBase.Visible = False
        '
        'FrmSelectChannel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(558, 249)
        Me.Controls.Add(Me.GrChannelBase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "FrmSelectChannel"
        Me.Text = "Select Channel"
        Me.GrChannelBase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
