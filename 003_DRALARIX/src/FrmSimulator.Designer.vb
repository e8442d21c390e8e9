Partial Class FrmSimulator
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GrLeft As System.Windows.Forms.GroupBox
    Friend WithEvents LbLLeft_Weight As System.Windows.Forms.Label
    Friend WithEvents txtLeft_Weight As System.Windows.Forms.TextBox
    Friend WithEvents LbLLeftLeftTimeMs As System.Windows.Forms.Label
    Friend WithEvents txtLeftMidTimeMs As System.Windows.Forms.TextBox
    Friend WithEvents LbLLeftMidTimeMs As System.Windows.Forms.Label
    Friend WithEvents LbLLeftRightTimeMs As System.Windows.Forms.Label
    Friend WithEvents GrRight As System.Windows.Forms.GroupBox
    Friend WithEvents txtRightRightTimeMs As System.Windows.Forms.TextBox
    Friend WithEvents txtRightMidTimeMs As System.Windows.Forms.TextBox
    Friend WithEvents LbLRightMidTimeMs As System.Windows.Forms.Label
    Friend WithEvents txtRightLeftTimeMs As System.Windows.Forms.TextBox
    Friend WithEvents LbLRightLeftTimeMs As System.Windows.Forms.Label
    Friend WithEvents txtRight_Weight As System.Windows.Forms.TextBox
    Friend WithEvents LbLRight_Weight As System.Windows.Forms.Label
    Friend WithEvents LbLRightRightTimeMs As System.Windows.Forms.Label
    Friend WithEvents btmSaveToBoard As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents txtLeftRightTimeMs As System.Windows.Forms.TextBox
    Friend WithEvents txtLeftLeftTimeMs As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.GrLeft = New System.Windows.Forms.GroupBox
        Me.txtLeftRightTimeMs = New System.Windows.Forms.TextBox
        Me.LbLLeftRightTimeMs = New System.Windows.Forms.Label
        Me.txtLeftMidTimeMs = New System.Windows.Forms.TextBox
        Me.LbLLeftMidTimeMs = New System.Windows.Forms.Label
        Me.txtLeftLeftTimeMs = New System.Windows.Forms.TextBox
        Me.LbLLeftLeftTimeMs = New System.Windows.Forms.Label
        Me.txtLeft_Weight = New System.Windows.Forms.TextBox
        Me.LbLLeft_Weight = New System.Windows.Forms.Label
        Me.GrRight = New System.Windows.Forms.GroupBox
        Me.txtRightRightTimeMs = New System.Windows.Forms.TextBox
        Me.LbLRightRightTimeMs = New System.Windows.Forms.Label
        Me.txtRightMidTimeMs = New System.Windows.Forms.TextBox
        Me.LbLRightMidTimeMs = New System.Windows.Forms.Label
        Me.txtRightLeftTimeMs = New System.Windows.Forms.TextBox
        Me.LbLRightLeftTimeMs = New System.Windows.Forms.Label
        Me.txtRight_Weight = New System.Windows.Forms.TextBox
        Me.LbLRight_Weight = New System.Windows.Forms.Label
        Me.btmSaveToBoard = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GrLeft.SuspendLayout()
        Me.GrRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrLeft
        '
        Me.GrLeft.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrLeft.Controls.Add(Me.txtLeftRightTimeMs)
        Me.GrLeft.Controls.Add(Me.LbLLeftRightTimeMs)
        Me.GrLeft.Controls.Add(Me.txtLeftMidTimeMs)
        Me.GrLeft.Controls.Add(Me.LbLLeftMidTimeMs)
        Me.GrLeft.Controls.Add(Me.txtLeftLeftTimeMs)
        Me.GrLeft.Controls.Add(Me.LbLLeftLeftTimeMs)
        Me.GrLeft.Controls.Add(Me.txtLeft_Weight)
        Me.GrLeft.Controls.Add(Me.LbLLeft_Weight)
        Me.GrLeft.Location = New System.Drawing.Point(44, 17)
        Me.GrLeft.Name = "GrLeft"
        Me.GrLeft.Size = New System.Drawing.Size(216, 176)
        Me.GrLeft.TabIndex = 2
        Me.GrLeft.TabStop = False
        Me.GrLeft.Text = "Left"
        '
        'txtLeftRightTimeMs
        '
        Me.txtLeftRightTimeMs.Location = New System.Drawing.Point(133, 133)
        Me.txtLeftRightTimeMs.Name = "txtLeftRightTimeMs"
        Me.txtLeftRightTimeMs.Size = New System.Drawing.Size(64, 22)
        Me.txtLeftRightTimeMs.TabIndex = 8
        Me.txtLeftRightTimeMs.Text = "0"
        '
        'LbLLeftRightTimeMs
        '
        Me.LbLLeftRightTimeMs.Location = New System.Drawing.Point(22, 135)
        Me.LbLLeftRightTimeMs.Name = "LbLLeftRightTimeMs"
        Me.LbLLeftRightTimeMs.Size = New System.Drawing.Size(106, 23)
        Me.LbLLeftRightTimeMs.TabIndex = 7
        Me.LbLLeftRightTimeMs.Text = "Right Time (ms)"
        '
        'txtLeftMidTimeMs
        '
        Me.txtLeftMidTimeMs.Location = New System.Drawing.Point(133, 99)
        Me.txtLeftMidTimeMs.Name = "txtLeftMidTimeMs"
        Me.txtLeftMidTimeMs.Size = New System.Drawing.Size(64, 22)
        Me.txtLeftMidTimeMs.TabIndex = 6
        Me.txtLeftMidTimeMs.Text = "0"
        '
        'LbLLeftMidTimeMs
        '
        Me.LbLLeftMidTimeMs.Location = New System.Drawing.Point(22, 101)
        Me.LbLLeftMidTimeMs.Name = "LbLLeftMidTimeMs"
        Me.LbLLeftMidTimeMs.Size = New System.Drawing.Size(92, 23)
        Me.LbLLeftMidTimeMs.TabIndex = 5
        Me.LbLLeftMidTimeMs.Text = "Mid Time (ms)"
        '
        'txtLeftLeftTimeMs
        '
        Me.txtLeftLeftTimeMs.Location = New System.Drawing.Point(133, 60)
        Me.txtLeftLeftTimeMs.Name = "txtLeftLeftTimeMs"
        Me.txtLeftLeftTimeMs.Size = New System.Drawing.Size(64, 22)
        Me.txtLeftLeftTimeMs.TabIndex = 4
        Me.txtLeftLeftTimeMs.Text = "0"
        '
        'LbLLeftLeftTimeMs
        '
        Me.LbLLeftLeftTimeMs.Location = New System.Drawing.Point(22, 62)
        Me.LbLLeftLeftTimeMs.Name = "LbLLeftLeftTimeMs"
        Me.LbLLeftLeftTimeMs.Size = New System.Drawing.Size(92, 23)
        Me.LbLLeftLeftTimeMs.TabIndex = 3
        Me.LbLLeftLeftTimeMs.Text = "Left Time (ms)"
        '
        'txtLeft_Weight
        '
        Me.txtLeft_Weight.Location = New System.Drawing.Point(133, 24)
        Me.txtLeft_Weight.Name = "txtLeft_Weight"
        Me.txtLeft_Weight.Size = New System.Drawing.Size(64, 22)
        Me.txtLeft_Weight.TabIndex = 2
        Me.txtLeft_Weight.Text = "0"
        '
        'LbLLeft_Weight
        '
        Me.LbLLeft_Weight.Location = New System.Drawing.Point(22, 26)
        Me.LbLLeft_Weight.Name = "LbLLeft_Weight"
        Me.LbLLeft_Weight.Size = New System.Drawing.Size(92, 23)
        Me.LbLLeft_Weight.TabIndex = 1
        Me.LbLLeft_Weight.Text = "Weight"
        Me.LbLLeft_Weight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GrRight
        '
        Me.GrRight.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrRight.Controls.Add(Me.txtRightRightTimeMs)
        Me.GrRight.Controls.Add(Me.LbLRightRightTimeMs)
        Me.GrRight.Controls.Add(Me.txtRightMidTimeMs)
        Me.GrRight.Controls.Add(Me.LbLRightMidTimeMs)
        Me.GrRight.Controls.Add(Me.txtRightLeftTimeMs)
        Me.GrRight.Controls.Add(Me.LbLRightLeftTimeMs)
        Me.GrRight.Controls.Add(Me.txtRight_Weight)
        Me.GrRight.Controls.Add(Me.LbLRight_Weight)
        Me.GrRight.Location = New System.Drawing.Point(318, 17)
        Me.GrRight.Name = "GrRight"
        Me.GrRight.Size = New System.Drawing.Size(216, 176)
        Me.GrRight.TabIndex = 3
        Me.GrRight.TabStop = False
        Me.GrRight.Text = "Right"
        '
        'txtRightRightTimeMs
        '
        Me.txtRightRightTimeMs.AcceptsTab = True
        Me.txtRightRightTimeMs.Location = New System.Drawing.Point(133, 133)
        Me.txtRightRightTimeMs.Name = "txtRightRightTimeMs"
        Me.txtRightRightTimeMs.Size = New System.Drawing.Size(64, 22)
        Me.txtRightRightTimeMs.TabIndex = 8
        Me.txtRightRightTimeMs.Text = "0"
        '
        'LbLRightRightTimeMs
        '
        Me.LbLRightRightTimeMs.Location = New System.Drawing.Point(22, 135)
        Me.LbLRightRightTimeMs.Name = "LbLRightRightTimeMs"
        Me.LbLRightRightTimeMs.Size = New System.Drawing.Size(106, 23)
        Me.LbLRightRightTimeMs.TabIndex = 7
        Me.LbLRightRightTimeMs.Text = "Right Time (ms)"
        '
        'txtRightMidTimeMs
        '
        Me.txtRightMidTimeMs.Location = New System.Drawing.Point(133, 99)
        Me.txtRightMidTimeMs.Name = "txtRightMidTimeMs"
        Me.txtRightMidTimeMs.Size = New System.Drawing.Size(64, 22)
        Me.txtRightMidTimeMs.TabIndex = 6
        Me.txtRightMidTimeMs.Text = "0"
        '
        'LbLRightMidTimeMs
        '
        Me.LbLRightMidTimeMs.Location = New System.Drawing.Point(22, 101)
        Me.LbLRightMidTimeMs.Name = "LbLRightMidTimeMs"
        Me.LbLRightMidTimeMs.Size = New System.Drawing.Size(92, 23)
        Me.LbLRightMidTimeMs.TabIndex = 5
        Me.LbLRightMidTimeMs.Text = "Mid Time (ms)"
        '
        'txtRightLeftTimeMs
        '
        Me.txtRightLeftTimeMs.Location = New System.Drawing.Point(133, 60)
        Me.txtRightLeftTimeMs.Name = "txtRightLeftTimeMs"
        Me.txtRightLeftTimeMs.Size = New System.Drawing.Size(64, 22)
        Me.txtRightLeftTimeMs.TabIndex = 4
        Me.txtRightLeftTimeMs.Text = "0"
        '
        'LbLRightLeftTimeMs
        '
        Me.LbLRightLeftTimeMs.Location = New System.Drawing.Point(22, 62)
        Me.LbLRightLeftTimeMs.Name = "LbLRightLeftTimeMs"
        Me.LbLRightLeftTimeMs.Size = New System.Drawing.Size(92, 23)
        Me.LbLRightLeftTimeMs.TabIndex = 3
        Me.LbLRightLeftTimeMs.Text = "Left Time (ms)"
        '
        'txtRight_Weight
        '
        Me.txtRight_Weight.Location = New System.Drawing.Point(133, 24)
        Me.txtRight_Weight.Name = "txtRight_Weight"
        Me.txtRight_Weight.Size = New System.Drawing.Size(64, 22)
        Me.txtRight_Weight.TabIndex = 2
        Me.txtRight_Weight.Text = "0"
        '
        'LbLRight_Weight
        '
        Me.LbLRight_Weight.Location = New System.Drawing.Point(22, 26)
        Me.LbLRight_Weight.Name = "LbLRight_Weight"
        Me.LbLRight_Weight.Size = New System.Drawing.Size(92, 23)
        Me.LbLRight_Weight.TabIndex = 1
        Me.LbLRight_Weight.Text = "Weight"
        Me.LbLRight_Weight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btmSaveToBoard
        '
        Me.btmSaveToBoard.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btmSaveToBoard.Location = New System.Drawing.Point(320, 208)
        Me.btmSaveToBoard.Name = "btmSaveToBoard"
        Me.btmSaveToBoard.Size = New System.Drawing.Size(216, 23)
        Me.btmSaveToBoard.TabIndex = 4
        Me.btmSaveToBoard.Text = "SaveToBoard"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(48, 240)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(488, 16)
        Me.ProgressBar1.TabIndex = 5
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'FrmSimulator
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(598, 297)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btmSaveToBoard)
        Me.Controls.Add(Me.GrRight)
        Me.Controls.Add(Me.GrLeft)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "FrmSimulator"
        Me.Text = "Simulator Parameters"
        Me.GrLeft.ResumeLayout(False)
        Me.GrRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
