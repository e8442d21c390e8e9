<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Lab
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtResolution = New System.Windows.Forms.TextBox
        Me.txtWgt = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.TimerPic = New System.Windows.Forms.Timer(Me.components)
        Me.GrGraph = New System.Windows.Forms.GroupBox
        Me.btnShowGraph = New System.Windows.Forms.Button
        Me.PicXscale = New System.Windows.Forms.PictureBox
        Me.PicYscale = New System.Windows.Forms.PictureBox
        Me.picGraph = New System.Windows.Forms.PictureBox
        Me.txtMaxCap = New System.Windows.Forms.TextBox
        Me.LbLMaxCap = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtWgtMin = New System.Windows.Forms.TextBox
        Me.LblWgtReal = New System.Windows.Forms.Label
        Me.txtWgtReal = New System.Windows.Forms.TextBox
        Me.LbLWgtCard = New System.Windows.Forms.Label
        Me.txtWgtCard = New System.Windows.Forms.TextBox
        Me.btnWgtR = New System.Windows.Forms.Button
        Me.txtTableSizeUser = New System.Windows.Forms.TextBox
        Me.ToolTipGraph = New System.Windows.Forms.ToolTip(Me.components)
        Me.LbLAutoSize = New System.Windows.Forms.Label
        Me.GrGraph.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtResolution
        '
        Me.txtResolution.Location = New System.Drawing.Point(98, 9)
        Me.txtResolution.Name = "txtResolution"
        Me.txtResolution.Size = New System.Drawing.Size(48, 22)
        Me.txtResolution.TabIndex = 0
        Me.txtResolution.Text = "0.5"
        '
        'txtWgt
        '
        Me.txtWgt.Location = New System.Drawing.Point(10, 9)
        Me.txtWgt.Name = "txtWgt"
        Me.txtWgt.Size = New System.Drawing.Size(76, 22)
        Me.txtWgt.TabIndex = 1
        Me.txtWgt.Text = "123.4567"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(157, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(41, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Button1"
        '
        'GrGraph
        '
        Me.GrGraph.Controls.Add(Me.LbLAutoSize)
        Me.GrGraph.Controls.Add(Me.btnShowGraph)
        Me.GrGraph.Controls.Add(Me.PicXscale)
        Me.GrGraph.Controls.Add(Me.PicYscale)
        Me.GrGraph.Controls.Add(Me.picGraph)
        Me.GrGraph.Location = New System.Drawing.Point(16, 48)
        Me.GrGraph.Name = "GrGraph"
        Me.GrGraph.Size = New System.Drawing.Size(342, 378)
        Me.GrGraph.TabIndex = 7
        Me.GrGraph.TabStop = False
        Me.GrGraph.Text = "GroupBox1"
        '
        'btnShowGraph
        '
        Me.btnShowGraph.Location = New System.Drawing.Point(14, 340)
        Me.btnShowGraph.Name = "btnShowGraph"
        Me.btnShowGraph.Size = New System.Drawing.Size(74, 23)
        Me.btnShowGraph.TabIndex = 10
        Me.btnShowGraph.Text = "Graph"
        '
        'PicXscale
        '
        Me.PicXscale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicXscale.Location = New System.Drawing.Point(90, 333)
        Me.PicXscale.Name = "PicXscale"
        Me.PicXscale.Size = New System.Drawing.Size(308, 29)
        Me.PicXscale.TabIndex = 9
        Me.PicXscale.TabStop = False
        '
        'PicYscale
        '
        Me.PicYscale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicYscale.Location = New System.Drawing.Point(12, 30)
        Me.PicYscale.Name = "PicYscale"
        Me.PicYscale.Size = New System.Drawing.Size(77, 303)
        Me.PicYscale.TabIndex = 8
        Me.PicYscale.TabStop = False
        '
        'picGraph
        '
        Me.picGraph.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picGraph.Location = New System.Drawing.Point(90, 30)
        Me.picGraph.Name = "picGraph"
        Me.picGraph.Size = New System.Drawing.Size(308, 303)
        Me.picGraph.TabIndex = 7
        Me.picGraph.TabStop = False
        '
        'txtMaxCap
        '
        Me.txtMaxCap.Location = New System.Drawing.Point(540, 33)
        Me.txtMaxCap.Name = "txtMaxCap"
        Me.txtMaxCap.Size = New System.Drawing.Size(48, 22)
        Me.txtMaxCap.TabIndex = 8
        Me.txtMaxCap.Text = "1000"
        '
        'LbLMaxCap
        '
        Me.LbLMaxCap.Location = New System.Drawing.Point(468, 35)
        Me.LbLMaxCap.Name = "LbLMaxCap"
        Me.LbLMaxCap.Size = New System.Drawing.Size(68, 23)
        Me.LbLMaxCap.TabIndex = 9
        Me.LbLMaxCap.Text = "MaxCap"
        Me.LbLMaxCap.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(470, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 23)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Zero"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWgtMin
        '
        Me.txtWgtMin.Location = New System.Drawing.Point(542, 74)
        Me.txtWgtMin.Name = "txtWgtMin"
        Me.txtWgtMin.Size = New System.Drawing.Size(48, 22)
        Me.txtWgtMin.TabIndex = 10
        Me.txtWgtMin.Text = "0"
        '
        'LblWgtReal
        '
        Me.LblWgtReal.Location = New System.Drawing.Point(474, 153)
        Me.LblWgtReal.Name = "LblWgtReal"
        Me.LblWgtReal.Size = New System.Drawing.Size(68, 24)
        Me.LblWgtReal.TabIndex = 13
        Me.LblWgtReal.Text = "WgtReal"
        Me.LblWgtReal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWgtReal
        '
        Me.txtWgtReal.Location = New System.Drawing.Point(480, 182)
        Me.txtWgtReal.Name = "txtWgtReal"
        Me.txtWgtReal.Size = New System.Drawing.Size(48, 22)
        Me.txtWgtReal.TabIndex = 12
        Me.txtWgtReal.Text = "500"
        '
        'LbLWgtCard
        '
        Me.LbLWgtCard.Location = New System.Drawing.Point(546, 153)
        Me.LbLWgtCard.Name = "LbLWgtCard"
        Me.LbLWgtCard.Size = New System.Drawing.Size(68, 24)
        Me.LbLWgtCard.TabIndex = 15
        Me.LbLWgtCard.Text = "WgtCard"
        Me.LbLWgtCard.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWgtCard
        '
        Me.txtWgtCard.Location = New System.Drawing.Point(552, 183)
        Me.txtWgtCard.Name = "txtWgtCard"
        Me.txtWgtCard.Size = New System.Drawing.Size(48, 22)
        Me.txtWgtCard.TabIndex = 14
        Me.txtWgtCard.Text = "530"
        '
        'btnWgtR
        '
        Me.btnWgtR.Location = New System.Drawing.Point(252, 12)
        Me.btnWgtR.Name = "btnWgtR"
        Me.btnWgtR.Size = New System.Drawing.Size(72, 23)
        Me.btnWgtR.TabIndex = 16
        Me.btnWgtR.Text = "WgtR"
        '
        'txtTableSizeUser
        '
        Me.txtTableSizeUser.Location = New System.Drawing.Point(630, 18)
        Me.txtTableSizeUser.Name = "txtTableSizeUser"
        Me.txtTableSizeUser.Size = New System.Drawing.Size(32, 22)
        Me.txtTableSizeUser.TabIndex = 99
        Me.txtTableSizeUser.Text = "6"
        Me.txtTableSizeUser.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolTipGraph
        '
        Me.ToolTipGraph.ShowAlways = True
        '
        'LbLAutoSize
        '
        Me.LbLAutoSize.AutoSize = True
        Me.LbLAutoSize.BackColor = System.Drawing.Color.Yellow
        Me.LbLAutoSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LbLAutoSize.Location = New System.Drawing.Point(312, 6)
        Me.LbLAutoSize.Name = "LbLAutoSize"
        Me.LbLAutoSize.Size = New System.Drawing.Size(14, 21)
        Me.LbLAutoSize.TabIndex = 21
        Me.LbLAutoSize.Text = "0"
        Me.LbLAutoSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LbLAutoSize.Visible = False
        '
        'Lab
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(748, 452)
        Me.Controls.Add(Me.txtTableSizeUser)
        Me.Controls.Add(Me.btnWgtR)
        Me.Controls.Add(Me.LbLWgtCard)
        Me.Controls.Add(Me.txtWgtCard)
        Me.Controls.Add(Me.LblWgtReal)
        Me.Controls.Add(Me.txtWgtReal)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtWgtMin)
        Me.Controls.Add(Me.LbLMaxCap)
        Me.Controls.Add(Me.txtMaxCap)
        Me.Controls.Add(Me.GrGraph)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtWgt)
        Me.Controls.Add(Me.txtResolution)
        Me.Name = "Lab"
        Me.Text = "0"
        Me.GrGraph.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txtResolution As System.Windows.Forms.TextBox
    Friend WithEvents txtWgt As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents picGraph As System.Windows.Forms.PictureBox
    Friend WithEvents PicXscale As System.Windows.Forms.PictureBox
    Friend WithEvents PicYscale As System.Windows.Forms.PictureBox
    Friend WithEvents GrGraph As System.Windows.Forms.GroupBox
    Friend WithEvents btnShowGraph As System.Windows.Forms.Button
    Friend WithEvents txtMaxCap As System.Windows.Forms.TextBox
    Friend WithEvents LbLMaxCap As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblWgtReal As System.Windows.Forms.Label
    Friend WithEvents txtWgtReal As System.Windows.Forms.TextBox
    Friend WithEvents LbLWgtCard As System.Windows.Forms.Label
    Friend WithEvents txtWgtCard As System.Windows.Forms.TextBox
    Friend WithEvents txtWgtMin As System.Windows.Forms.TextBox
    Friend WithEvents btnWgtR As System.Windows.Forms.Button
    Friend WithEvents txtTableSizeUser As System.Windows.Forms.TextBox
    Friend WithEvents ToolTipGraph As System.Windows.Forms.ToolTip
    Friend WithEvents TimerPic As System.Windows.Forms.Timer
    Friend WithEvents LbLAutoSize As System.Windows.Forms.Label
End Class
