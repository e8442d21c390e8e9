<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStaticMode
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
    Friend WithEvents txtStability_duration_ms As System.Windows.Forms.TextBox
    Friend WithEvents LbLStability_duration_ms As System.Windows.Forms.Label
    Friend WithEvents txtStability_timeout_ms As System.Windows.Forms.TextBox
    Friend WithEvents LbLStability_timeout_ms As System.Windows.Forms.Label
    Friend WithEvents txtStability_deviation_limit_perc As System.Windows.Forms.TextBox
    Friend WithEvents LbLStability_deviation_limit_perc As System.Windows.Forms.Label
    Friend WithEvents btnSaveToBoard As System.Windows.Forms.Button
    Friend WithEvents ToolTipStatiMode As System.Windows.Forms.ToolTip
    Friend WithEvents lblErrMessage As System.Windows.Forms.Label
    Friend WithEvents GrStaticModeParameters As System.Windows.Forms.GroupBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.GrStaticModeParameters = New System.Windows.Forms.GroupBox
        Me.txtStability_deviation_limit_perc = New System.Windows.Forms.TextBox
        Me.LbLStability_deviation_limit_perc = New System.Windows.Forms.Label
        Me.txtStability_duration_ms = New System.Windows.Forms.TextBox
        Me.LbLStability_duration_ms = New System.Windows.Forms.Label
        Me.txtStability_timeout_ms = New System.Windows.Forms.TextBox
        Me.LbLStability_timeout_ms = New System.Windows.Forms.Label
        Me.btnSaveToBoard = New System.Windows.Forms.Button
        Me.ToolTipStatiMode = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblErrMessage = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GrStaticModeParameters.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrStaticModeParameters
        '
        Me.GrStaticModeParameters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrStaticModeParameters.Controls.Add(Me.txtStability_deviation_limit_perc)
        Me.GrStaticModeParameters.Controls.Add(Me.LbLStability_deviation_limit_perc)
        Me.GrStaticModeParameters.Controls.Add(Me.txtStability_duration_ms)
        Me.GrStaticModeParameters.Controls.Add(Me.LbLStability_duration_ms)
        Me.GrStaticModeParameters.Controls.Add(Me.txtStability_timeout_ms)
        Me.GrStaticModeParameters.Controls.Add(Me.LbLStability_timeout_ms)
        Me.GrStaticModeParameters.Location = New System.Drawing.Point(17, 34)
        Me.GrStaticModeParameters.Name = "GrStaticModeParameters"
        Me.GrStaticModeParameters.Size = New System.Drawing.Size(351, 168)
        Me.GrStaticModeParameters.TabIndex = 0
        Me.GrStaticModeParameters.TabStop = False
        Me.GrStaticModeParameters.Text = "sStaticModeParameters"
        '
        'txtStability_deviation_limit_perc
        '
        Me.txtStability_deviation_limit_perc.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtStability_deviation_limit_perc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtStability_deviation_limit_perc.Location = New System.Drawing.Point(235, 115)
        Me.txtStability_deviation_limit_perc.Name = "txtStability_deviation_limit_perc"
        Me.txtStability_deviation_limit_perc.Size = New System.Drawing.Size(41, 26)
        Me.txtStability_deviation_limit_perc.TabIndex = 153
        Me.txtStability_deviation_limit_perc.Tag = "trre"
        Me.txtStability_deviation_limit_perc.Text = "5"
        '
        'LbLStability_deviation_limit_perc
        '
        Me.LbLStability_deviation_limit_perc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStability_deviation_limit_perc.Location = New System.Drawing.Point(14, 122)
        Me.LbLStability_deviation_limit_perc.Name = "LbLStability_deviation_limit_perc"
        Me.LbLStability_deviation_limit_perc.Size = New System.Drawing.Size(208, 20)
        Me.LbLStability_deviation_limit_perc.TabIndex = 151
        Me.LbLStability_deviation_limit_perc.Text = "Stability_deviation_limit_perc"
        Me.LbLStability_deviation_limit_perc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtStability_duration_ms
        '
        Me.txtStability_duration_ms.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtStability_duration_ms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtStability_duration_ms.Location = New System.Drawing.Point(235, 32)
        Me.txtStability_duration_ms.Name = "txtStability_duration_ms"
        Me.txtStability_duration_ms.Size = New System.Drawing.Size(60, 26)
        Me.txtStability_duration_ms.TabIndex = 150
        Me.txtStability_duration_ms.Tag = "trre"
        Me.txtStability_duration_ms.Text = "30"
        '
        'LbLStability_duration_ms
        '
        Me.LbLStability_duration_ms.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStability_duration_ms.Location = New System.Drawing.Point(16, 37)
        Me.LbLStability_duration_ms.Name = "LbLStability_duration_ms"
        Me.LbLStability_duration_ms.Size = New System.Drawing.Size(208, 20)
        Me.LbLStability_duration_ms.TabIndex = 148
        Me.LbLStability_duration_ms.Text = "Stability_duration"
        Me.LbLStability_duration_ms.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtStability_timeout_ms
        '
        Me.txtStability_timeout_ms.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtStability_timeout_ms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtStability_timeout_ms.Location = New System.Drawing.Point(235, 73)
        Me.txtStability_timeout_ms.Name = "txtStability_timeout_ms"
        Me.txtStability_timeout_ms.Size = New System.Drawing.Size(60, 26)
        Me.txtStability_timeout_ms.TabIndex = 147
        Me.txtStability_timeout_ms.Tag = "trre"
        Me.txtStability_timeout_ms.Text = csStability_timeout_def_ms
        '
        'LbLStability_timeout_ms
        '
        Me.LbLStability_timeout_ms.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStability_timeout_ms.Location = New System.Drawing.Point(15, 77)
        Me.LbLStability_timeout_ms.Name = "LbLStability_timeout_ms"
        Me.LbLStability_timeout_ms.Size = New System.Drawing.Size(208, 20)
        Me.LbLStability_timeout_ms.TabIndex = 145
        Me.LbLStability_timeout_ms.Text = "Stability_timeout_ms"
        Me.LbLStability_timeout_ms.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSaveToBoard
        '
        Me.btnSaveToBoard.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSaveToBoard.Location = New System.Drawing.Point(63, 216)
        Me.btnSaveToBoard.Name = "btnSaveToBoard"
        Me.btnSaveToBoard.Size = New System.Drawing.Size(256, 32)
        Me.btnSaveToBoard.TabIndex = 1
        Me.btnSaveToBoard.Text = "Save to Cotroller"
        '
        'ToolTipStatiMode
        '
        Me.ToolTipStatiMode.ShowAlways = True
        '
        'lblErrMessage
        '
        Me.lblErrMessage.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblErrMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblErrMessage.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblErrMessage.Location = New System.Drawing.Point(17, 280)
        Me.lblErrMessage.Name = "lblErrMessage"
        Me.lblErrMessage.Size = New System.Drawing.Size(351, 23)
        Me.lblErrMessage.TabIndex = 113
        Me.lblErrMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'FrmStaticMode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(382, 321)
        Me.Controls.Add(Me.lblErrMessage)
        Me.Controls.Add(Me.btnSaveToBoard)
        Me.Controls.Add(Me.GrStaticModeParameters)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "FrmStaticMode"
        Me.Text = "FrmStaticMode"
        Me.GrStaticModeParameters.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
