<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmWimSimulator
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

    Friend WithEvents txtSpeed_Sim_km_h As System.Windows.Forms.TextBox
    Friend WithEvents LbLSpeed_Sim_km_h As System.Windows.Forms.Label
    Friend WithEvents txtWeight0 As System.Windows.Forms.TextBox
    Friend WithEvents LBLWeight0 As System.Windows.Forms.Label
    Friend WithEvents LbLPoint0 As System.Windows.Forms.Label
    Friend WithEvents LbLTime0_1_ms As System.Windows.Forms.Label
    Friend WithEvents txtTime0_1_ms As System.Windows.Forms.TextBox
    Friend WithEvents LbLPoint1 As System.Windows.Forms.Label
    Friend WithEvents txtWeight1 As System.Windows.Forms.TextBox
    Friend WithEvents LbLTime2_3_ms As System.Windows.Forms.Label
    Friend WithEvents LbLTime1_2_ms As System.Windows.Forms.Label
    Friend WithEvents LbLPoint2 As System.Windows.Forms.Label
    Friend WithEvents LbLTime3_4_ms As System.Windows.Forms.Label
    Friend WithEvents LbLPoint3 As System.Windows.Forms.Label
    Friend WithEvents LbLTime4_5_ms As System.Windows.Forms.Label
    Friend WithEvents LbLPoint4 As System.Windows.Forms.Label
    Friend WithEvents LbLPoint5 As System.Windows.Forms.Label
    Friend WithEvents LBLWeight1 As System.Windows.Forms.Label
    Friend WithEvents txtTime2_3_ms As System.Windows.Forms.TextBox
    Friend WithEvents LBLWeight2 As System.Windows.Forms.Label
    Friend WithEvents txtWeight2 As System.Windows.Forms.TextBox
    Friend WithEvents txtTime3_4_ms As System.Windows.Forms.TextBox
    Friend WithEvents LBLWeight3 As System.Windows.Forms.Label
    Friend WithEvents txtWeight3 As System.Windows.Forms.TextBox
    Friend WithEvents txtTime4_5_ms As System.Windows.Forms.TextBox
    Friend WithEvents LbLWeight4 As System.Windows.Forms.Label
    Friend WithEvents txtWeight4 As System.Windows.Forms.TextBox
    Friend WithEvents txtTime1_2_ms As System.Windows.Forms.TextBox
    Friend WithEvents LbLWeight5 As System.Windows.Forms.Label
    Friend WithEvents txtWeight5 As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSaveToBord As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtSpeed_Sim_km_h = New System.Windows.Forms.TextBox
        Me.LbLSpeed_Sim_km_h = New System.Windows.Forms.Label
        Me.txtWeight0 = New System.Windows.Forms.TextBox
        Me.LBLWeight0 = New System.Windows.Forms.Label
        Me.LbLPoint0 = New System.Windows.Forms.Label
        Me.LbLTime0_1_ms = New System.Windows.Forms.Label
        Me.txtTime0_1_ms = New System.Windows.Forms.TextBox
        Me.LbLPoint1 = New System.Windows.Forms.Label
        Me.LBLWeight1 = New System.Windows.Forms.Label
        Me.txtWeight1 = New System.Windows.Forms.TextBox
        Me.LbLTime2_3_ms = New System.Windows.Forms.Label
        Me.txtTime2_3_ms = New System.Windows.Forms.TextBox
        Me.LbLPoint2 = New System.Windows.Forms.Label
        Me.LBLWeight2 = New System.Windows.Forms.Label
        Me.txtWeight2 = New System.Windows.Forms.TextBox
        Me.LbLTime3_4_ms = New System.Windows.Forms.Label
        Me.txtTime3_4_ms = New System.Windows.Forms.TextBox
        Me.LbLPoint3 = New System.Windows.Forms.Label
        Me.LBLWeight3 = New System.Windows.Forms.Label
        Me.txtWeight3 = New System.Windows.Forms.TextBox
        Me.LbLTime4_5_ms = New System.Windows.Forms.Label
        Me.txtTime4_5_ms = New System.Windows.Forms.TextBox
        Me.LbLPoint4 = New System.Windows.Forms.Label
        Me.LbLWeight4 = New System.Windows.Forms.Label
        Me.txtWeight4 = New System.Windows.Forms.TextBox
        Me.LbLTime1_2_ms = New System.Windows.Forms.Label
        Me.txtTime1_2_ms = New System.Windows.Forms.TextBox
        Me.LbLPoint5 = New System.Windows.Forms.Label
        Me.LbLWeight5 = New System.Windows.Forms.Label
        Me.txtWeight5 = New System.Windows.Forms.TextBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnSaveToBord = New NineRays.Win.Widgets.MultimediaButton
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'txtSpeed_Sim_km_h
        '
        Me.txtSpeed_Sim_km_h.Location = New System.Drawing.Point(125, 23)
        Me.txtSpeed_Sim_km_h.Name = "txtSpeed_Sim_km_h"
        Me.txtSpeed_Sim_km_h.Size = New System.Drawing.Size(51, 22)
        Me.txtSpeed_Sim_km_h.TabIndex = 0
        Me.txtSpeed_Sim_km_h.Text = "20"
        '
        'LbLSpeed_Sim_km_h
        '
        Me.LbLSpeed_Sim_km_h.Location = New System.Drawing.Point(25, 28)
        Me.LbLSpeed_Sim_km_h.Name = "LbLSpeed_Sim_km_h"
        Me.LbLSpeed_Sim_km_h.Size = New System.Drawing.Size(97, 18)
        Me.LbLSpeed_Sim_km_h.TabIndex = 1
        Me.LbLSpeed_Sim_km_h.Text = "Speed, km/h "
        Me.LbLSpeed_Sim_km_h.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWeight0
        '
        Me.txtWeight0.Location = New System.Drawing.Point(199, 60)
        Me.txtWeight0.Name = "txtWeight0"
        Me.txtWeight0.Size = New System.Drawing.Size(52, 22)
        Me.txtWeight0.TabIndex = 2
        Me.txtWeight0.Text = "20"
        '
        'LBLWeight0
        '
        Me.LBLWeight0.Location = New System.Drawing.Point(120, 65)
        Me.LBLWeight0.Name = "LBLWeight0"
        Me.LBLWeight0.Size = New System.Drawing.Size(62, 18)
        Me.LBLWeight0.TabIndex = 3
        Me.LBLWeight0.Text = "Weight 0"
        Me.LBLWeight0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLPoint0
        '
        Me.LbLPoint0.Location = New System.Drawing.Point(24, 65)
        Me.LbLPoint0.Name = "LbLPoint0"
        Me.LbLPoint0.Size = New System.Drawing.Size(50, 18)
        Me.LbLPoint0.TabIndex = 5
        Me.LbLPoint0.Text = "Point 0"
        Me.LbLPoint0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLTime0_1_ms
        '
        Me.LbLTime0_1_ms.Location = New System.Drawing.Point(86, 92)
        Me.LbLTime0_1_ms.Name = "LbLTime0_1_ms"
        Me.LbLTime0_1_ms.Size = New System.Drawing.Size(98, 19)
        Me.LbLTime0_1_ms.TabIndex = 7
        Me.LbLTime0_1_ms.Text = "Time0_1_ms"
        Me.LbLTime0_1_ms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTime0_1_ms
        '
        Me.txtTime0_1_ms.Location = New System.Drawing.Point(199, 88)
        Me.txtTime0_1_ms.Name = "txtTime0_1_ms"
        Me.txtTime0_1_ms.Size = New System.Drawing.Size(52, 22)
        Me.txtTime0_1_ms.TabIndex = 6
        Me.txtTime0_1_ms.Text = "2000"
        '
        'LbLPoint1
        '
        Me.LbLPoint1.Location = New System.Drawing.Point(25, 120)
        Me.LbLPoint1.Name = "LbLPoint1"
        Me.LbLPoint1.Size = New System.Drawing.Size(51, 18)
        Me.LbLPoint1.TabIndex = 10
        Me.LbLPoint1.Text = "Point 1"
        Me.LbLPoint1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBLWeight1
        '
        Me.LBLWeight1.Location = New System.Drawing.Point(120, 120)
        Me.LBLWeight1.Name = "LBLWeight1"
        Me.LBLWeight1.Size = New System.Drawing.Size(62, 18)
        Me.LBLWeight1.TabIndex = 9
        Me.LBLWeight1.Text = "Weight 1"
        Me.LBLWeight1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWeight1
        '
        Me.txtWeight1.Location = New System.Drawing.Point(199, 115)
        Me.txtWeight1.Name = "txtWeight1"
        Me.txtWeight1.Size = New System.Drawing.Size(52, 22)
        Me.txtWeight1.TabIndex = 8
        Me.txtWeight1.Text = "20"
        '
        'LbLTime2_3_ms
        '
        Me.LbLTime2_3_ms.Location = New System.Drawing.Point(88, 208)
        Me.LbLTime2_3_ms.Name = "LbLTime2_3_ms"
        Me.LbLTime2_3_ms.Size = New System.Drawing.Size(97, 18)
        Me.LbLTime2_3_ms.TabIndex = 15
        Me.LbLTime2_3_ms.Text = "Time2_3_ms"
        Me.LbLTime2_3_ms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTime2_3_ms
        '
        Me.txtTime2_3_ms.Location = New System.Drawing.Point(199, 203)
        Me.txtTime2_3_ms.Name = "txtTime2_3_ms"
        Me.txtTime2_3_ms.Size = New System.Drawing.Size(52, 22)
        Me.txtTime2_3_ms.TabIndex = 14
        Me.txtTime2_3_ms.Text = "50"
        '
        'LbLPoint2
        '
        Me.LbLPoint2.Location = New System.Drawing.Point(25, 180)
        Me.LbLPoint2.Name = "LbLPoint2"
        Me.LbLPoint2.Size = New System.Drawing.Size(51, 18)
        Me.LbLPoint2.TabIndex = 13
        Me.LbLPoint2.Text = "Point 2"
        Me.LbLPoint2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBLWeight2
        '
        Me.LBLWeight2.Location = New System.Drawing.Point(120, 180)
        Me.LBLWeight2.Name = "LBLWeight2"
        Me.LBLWeight2.Size = New System.Drawing.Size(62, 18)
        Me.LBLWeight2.TabIndex = 12
        Me.LBLWeight2.Text = "Weight 2"
        Me.LBLWeight2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWeight2
        '
        Me.txtWeight2.Location = New System.Drawing.Point(199, 175)
        Me.txtWeight2.Name = "txtWeight2"
        Me.txtWeight2.Size = New System.Drawing.Size(52, 22)
        Me.txtWeight2.TabIndex = 11
        Me.txtWeight2.Text = "20"
        '
        'LbLTime3_4_ms
        '
        Me.LbLTime3_4_ms.Location = New System.Drawing.Point(88, 271)
        Me.LbLTime3_4_ms.Name = "LbLTime3_4_ms"
        Me.LbLTime3_4_ms.Size = New System.Drawing.Size(97, 19)
        Me.LbLTime3_4_ms.TabIndex = 20
        Me.LbLTime3_4_ms.Text = "Time3_4_ms"
        Me.LbLTime3_4_ms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTime3_4_ms
        '
        Me.txtTime3_4_ms.Location = New System.Drawing.Point(199, 267)
        Me.txtTime3_4_ms.Name = "txtTime3_4_ms"
        Me.txtTime3_4_ms.Size = New System.Drawing.Size(52, 22)
        Me.txtTime3_4_ms.TabIndex = 19
        Me.txtTime3_4_ms.Text = "50"
        '
        'LbLPoint3
        '
        Me.LbLPoint3.Location = New System.Drawing.Point(25, 243)
        Me.LbLPoint3.Name = "LbLPoint3"
        Me.LbLPoint3.Size = New System.Drawing.Size(51, 19)
        Me.LbLPoint3.TabIndex = 18
        Me.LbLPoint3.Text = "Point 3"
        Me.LbLPoint3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBLWeight3
        '
        Me.LBLWeight3.Location = New System.Drawing.Point(120, 243)
        Me.LBLWeight3.Name = "LBLWeight3"
        Me.LBLWeight3.Size = New System.Drawing.Size(62, 19)
        Me.LBLWeight3.TabIndex = 17
        Me.LBLWeight3.Text = "Weight 3"
        Me.LBLWeight3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWeight3
        '
        Me.txtWeight3.Location = New System.Drawing.Point(199, 239)
        Me.txtWeight3.Name = "txtWeight3"
        Me.txtWeight3.Size = New System.Drawing.Size(52, 22)
        Me.txtWeight3.TabIndex = 16
        Me.txtWeight3.Text = "20"
        '
        'LbLTime4_5_ms
        '
        Me.LbLTime4_5_ms.Location = New System.Drawing.Point(90, 331)
        Me.LbLTime4_5_ms.Name = "LbLTime4_5_ms"
        Me.LbLTime4_5_ms.Size = New System.Drawing.Size(97, 19)
        Me.LbLTime4_5_ms.TabIndex = 25
        Me.LbLTime4_5_ms.Text = "Time4_5_ms"
        Me.LbLTime4_5_ms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTime4_5_ms
        '
        Me.txtTime4_5_ms.Location = New System.Drawing.Point(199, 327)
        Me.txtTime4_5_ms.Name = "txtTime4_5_ms"
        Me.txtTime4_5_ms.Size = New System.Drawing.Size(52, 22)
        Me.txtTime4_5_ms.TabIndex = 24
        Me.txtTime4_5_ms.Text = "1000"
        '
        'LbLPoint4
        '
        Me.LbLPoint4.Location = New System.Drawing.Point(28, 303)
        Me.LbLPoint4.Name = "LbLPoint4"
        Me.LbLPoint4.Size = New System.Drawing.Size(50, 19)
        Me.LbLPoint4.TabIndex = 23
        Me.LbLPoint4.Text = "Point 4"
        Me.LbLPoint4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLWeight4
        '
        Me.LbLWeight4.Location = New System.Drawing.Point(120, 303)
        Me.LbLWeight4.Name = "LbLWeight4"
        Me.LbLWeight4.Size = New System.Drawing.Size(62, 19)
        Me.LbLWeight4.TabIndex = 22
        Me.LbLWeight4.Text = "Weight 4"
        Me.LbLWeight4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWeight4
        '
        Me.txtWeight4.Location = New System.Drawing.Point(199, 299)
        Me.txtWeight4.Name = "txtWeight4"
        Me.txtWeight4.Size = New System.Drawing.Size(52, 22)
        Me.txtWeight4.TabIndex = 21
        Me.txtWeight4.Text = "20"
        '
        'LbLTime1_2_ms
        '
        Me.LbLTime1_2_ms.Location = New System.Drawing.Point(86, 149)
        Me.LbLTime1_2_ms.Name = "LbLTime1_2_ms"
        Me.LbLTime1_2_ms.Size = New System.Drawing.Size(98, 18)
        Me.LbLTime1_2_ms.TabIndex = 27
        Me.LbLTime1_2_ms.Text = "Time1_2_ms"
        Me.LbLTime1_2_ms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTime1_2_ms
        '
        Me.txtTime1_2_ms.Location = New System.Drawing.Point(199, 144)
        Me.txtTime1_2_ms.Name = "txtTime1_2_ms"
        Me.txtTime1_2_ms.Size = New System.Drawing.Size(52, 22)
        Me.txtTime1_2_ms.TabIndex = 26
        Me.txtTime1_2_ms.Text = "50"
        '
        'LbLPoint5
        '
        Me.LbLPoint5.Location = New System.Drawing.Point(28, 381)
        Me.LbLPoint5.Name = "LbLPoint5"
        Me.LbLPoint5.Size = New System.Drawing.Size(50, 18)
        Me.LbLPoint5.TabIndex = 30
        Me.LbLPoint5.Text = "Point 5"
        Me.LbLPoint5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLWeight5
        '
        Me.LbLWeight5.Location = New System.Drawing.Point(120, 381)
        Me.LbLWeight5.Name = "LbLWeight5"
        Me.LbLWeight5.Size = New System.Drawing.Size(62, 18)
        Me.LbLWeight5.TabIndex = 29
        Me.LbLWeight5.Text = "Weight 5"
        Me.LbLWeight5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWeight5
        '
        Me.txtWeight5.Location = New System.Drawing.Point(199, 376)
        Me.txtWeight5.Name = "txtWeight5"
        Me.txtWeight5.Size = New System.Drawing.Size(52, 22)
        Me.txtWeight5.TabIndex = 28
        Me.txtWeight5.Text = "20"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(6, 516)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(270, 15)
        Me.ProgressBar1.TabIndex = 31
        '
        'btnSaveToBord
        '
        Me.btnSaveToBord.Bevel.Style = NineRays.Win.Widgets.BevelStyle.None
        Me.btnSaveToBord.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSaveToBord.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnSaveToBord.HighlightColor = System.Drawing.Color.LightSteelBlue
        Me.btnSaveToBord.Location = New System.Drawing.Point(43, 451)
        Me.btnSaveToBord.Name = "btnSaveToBord"
        Me.btnSaveToBord.Size = New System.Drawing.Size(192, 54)
        Me.btnSaveToBord.TabIndex = 111
        Me.btnSaveToBord.Text = "Save to Controller"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.Location = New System.Drawing.Point(277, 58)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(363, 234)
        Me.PictureBox1.TabIndex = 112
        Me.PictureBox1.TabStop = False
        '
        'frmWimSimulator
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(699, 548)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnSaveToBord)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.LbLPoint5)
        Me.Controls.Add(Me.LbLWeight5)
        Me.Controls.Add(Me.txtWeight5)
        Me.Controls.Add(Me.LbLTime1_2_ms)
        Me.Controls.Add(Me.txtTime1_2_ms)
        Me.Controls.Add(Me.LbLTime4_5_ms)
        Me.Controls.Add(Me.txtTime4_5_ms)
        Me.Controls.Add(Me.LbLPoint4)
        Me.Controls.Add(Me.LbLWeight4)
        Me.Controls.Add(Me.txtWeight4)
        Me.Controls.Add(Me.LbLTime3_4_ms)
        Me.Controls.Add(Me.txtTime3_4_ms)
        Me.Controls.Add(Me.LbLPoint3)
        Me.Controls.Add(Me.LBLWeight3)
        Me.Controls.Add(Me.txtWeight3)
        Me.Controls.Add(Me.LbLTime2_3_ms)
        Me.Controls.Add(Me.txtTime2_3_ms)
        Me.Controls.Add(Me.LbLPoint2)
        Me.Controls.Add(Me.LBLWeight2)
        Me.Controls.Add(Me.txtWeight2)
        Me.Controls.Add(Me.LbLPoint1)
        Me.Controls.Add(Me.LBLWeight1)
        Me.Controls.Add(Me.txtWeight1)
        Me.Controls.Add(Me.LbLTime0_1_ms)
        Me.Controls.Add(Me.txtTime0_1_ms)
        Me.Controls.Add(Me.LbLPoint0)
        Me.Controls.Add(Me.LBLWeight0)
        Me.Controls.Add(Me.txtWeight0)
        Me.Controls.Add(Me.LbLSpeed_Sim_km_h)
        Me.Controls.Add(Me.txtSpeed_Sim_km_h)
        Me.Name = "frmWimSimulator"
        Me.Text = "frmWimSimulator"
        Me.ResumeLayout(False)

    End Sub
End Class
