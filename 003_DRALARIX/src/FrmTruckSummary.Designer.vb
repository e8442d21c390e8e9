Partial Class FrmTruckSummary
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
    Friend WithEvents LbLTrSumName As System.Windows.Forms.Label
    Friend WithEvents LbLAutoSize As System.Windows.Forms.Label
    Friend WithEvents LbLCapID As System.Windows.Forms.Label
    Friend WithEvents LbLTrSumID As System.Windows.Forms.Label
    Friend WithEvents LbLCapDate As System.Windows.Forms.Label
    Friend WithEvents LbLTrSumDate As System.Windows.Forms.Label
    Friend WithEvents LbLCapWeight As System.Windows.Forms.Label
    Friend WithEvents LbLTrSumWeight As System.Windows.Forms.Label
    Friend WithEvents LbLCapLeft As System.Windows.Forms.Label
    Friend WithEvents LbLTrSumLeft As System.Windows.Forms.Label
    Friend WithEvents LbLCapRight As System.Windows.Forms.Label
    Friend WithEvents LbLTrSumRight As System.Windows.Forms.Label
    Friend WithEvents LbLCapSpeed As System.Windows.Forms.Label
    Friend WithEvents LbLTrSumSpeed As System.Windows.Forms.Label
    Friend WithEvents btnSaveData As System.Windows.Forms.Button
    Friend WithEvents btnPrintReport As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LbLTrSumName = New System.Windows.Forms.Label
        Me.LbLAutoSize = New System.Windows.Forms.Label
        Me.LbLCapID = New System.Windows.Forms.Label
        Me.LbLTrSumID = New System.Windows.Forms.Label
        Me.LbLCapDate = New System.Windows.Forms.Label
        Me.LbLTrSumDate = New System.Windows.Forms.Label
        Me.LbLCapWeight = New System.Windows.Forms.Label
        Me.LbLTrSumWeight = New System.Windows.Forms.Label
        Me.LbLCapLeft = New System.Windows.Forms.Label
        Me.LbLTrSumLeft = New System.Windows.Forms.Label
        Me.LbLCapRight = New System.Windows.Forms.Label
        Me.LbLTrSumRight = New System.Windows.Forms.Label
        Me.LbLCapSpeed = New System.Windows.Forms.Label
        Me.LbLTrSumSpeed = New System.Windows.Forms.Label
        Me.btnSaveData = New System.Windows.Forms.Button
        Me.btnPrintReport = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LbLTrSumName
        '
        Me.LbLTrSumName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LbLTrSumName.Location = New System.Drawing.Point(16, 12)
        Me.LbLTrSumName.Name = "LbLTrSumName"
        Me.LbLTrSumName.Size = New System.Drawing.Size(368, 26)
        Me.LbLTrSumName.Text = "Car Summary"
        Me.LbLTrSumName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLAutoSize
        '
        Me.LbLAutoSize.AutoSize = True
        Me.LbLAutoSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LbLAutoSize.Location = New System.Drawing.Point(16, 12)
        Me.LbLAutoSize.Name = "LbLAutoSize"
        Me.LbLAutoSize.Visible = False
        '
        'LbLCapID
        '
        Me.LbLCapID.Location = New System.Drawing.Point(16, 52)
        Me.LbLCapID.Name = "LbLCapID"
        Me.LbLCapID.Size = New System.Drawing.Size(130, 22)
        Me.LbLCapID.Text = "Car ID:"
        '
        'LbLTrSumID
        '
        Me.LbLTrSumID.Location = New System.Drawing.Point(150, 52)
        Me.LbLTrSumID.Name = "LbLTrSumID"
        Me.LbLTrSumID.Size = New System.Drawing.Size(234, 22)
        Me.LbLTrSumID.Text = ""
        Me.LbLTrSumID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'LbLCapDate
        '
        Me.LbLCapDate.Location = New System.Drawing.Point(16, 80)
        Me.LbLCapDate.Name = "LbLCapDate"
        Me.LbLCapDate.Size = New System.Drawing.Size(130, 22)
        Me.LbLCapDate.Text = "Date:"
        '
        'LbLTrSumDate
        '
        Me.LbLTrSumDate.Location = New System.Drawing.Point(150, 80)
        Me.LbLTrSumDate.Name = "LbLTrSumDate"
        Me.LbLTrSumDate.Size = New System.Drawing.Size(234, 22)
        Me.LbLTrSumDate.Text = ""
        Me.LbLTrSumDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'LbLCapWeight
        '
        Me.LbLCapWeight.Location = New System.Drawing.Point(16, 108)
        Me.LbLCapWeight.Name = "LbLCapWeight"
        Me.LbLCapWeight.Size = New System.Drawing.Size(130, 22)
        Me.LbLCapWeight.Text = "Total weight:"
        '
        'LbLTrSumWeight
        '
        Me.LbLTrSumWeight.Location = New System.Drawing.Point(150, 108)
        Me.LbLTrSumWeight.Name = "LbLTrSumWeight"
        Me.LbLTrSumWeight.Size = New System.Drawing.Size(234, 22)
        Me.LbLTrSumWeight.Text = ""
        Me.LbLTrSumWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'LbLCapLeft
        '
        Me.LbLCapLeft.Location = New System.Drawing.Point(16, 136)
        Me.LbLCapLeft.Name = "LbLCapLeft"
        Me.LbLCapLeft.Size = New System.Drawing.Size(130, 22)
        Me.LbLCapLeft.Text = "Left %:"
        '
        'LbLTrSumLeft
        '
        Me.LbLTrSumLeft.Location = New System.Drawing.Point(150, 136)
        Me.LbLTrSumLeft.Name = "LbLTrSumLeft"
        Me.LbLTrSumLeft.Size = New System.Drawing.Size(234, 22)
        Me.LbLTrSumLeft.Text = ""
        Me.LbLTrSumLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'LbLCapRight
        '
        Me.LbLCapRight.Location = New System.Drawing.Point(16, 164)
        Me.LbLCapRight.Name = "LbLCapRight"
        Me.LbLCapRight.Size = New System.Drawing.Size(130, 22)
        Me.LbLCapRight.Text = "Right %:"
        '
        'LbLTrSumRight
        '
        Me.LbLTrSumRight.Location = New System.Drawing.Point(150, 164)
        Me.LbLTrSumRight.Name = "LbLTrSumRight"
        Me.LbLTrSumRight.Size = New System.Drawing.Size(234, 22)
        Me.LbLTrSumRight.Text = ""
        Me.LbLTrSumRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'LbLCapSpeed
        '
        Me.LbLCapSpeed.Location = New System.Drawing.Point(16, 192)
        Me.LbLCapSpeed.Name = "LbLCapSpeed"
        Me.LbLCapSpeed.Size = New System.Drawing.Size(130, 22)
        Me.LbLCapSpeed.Text = "Speed:"
        '
        'LbLTrSumSpeed
        '
        Me.LbLTrSumSpeed.Location = New System.Drawing.Point(150, 192)
        Me.LbLTrSumSpeed.Name = "LbLTrSumSpeed"
        Me.LbLTrSumSpeed.Size = New System.Drawing.Size(234, 22)
        Me.LbLTrSumSpeed.Text = ""
        Me.LbLTrSumSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'btnSaveData
        '
        Me.btnSaveData.Location = New System.Drawing.Point(70, 228)
        Me.btnSaveData.Name = "btnSaveData"
        Me.btnSaveData.Size = New System.Drawing.Size(120, 30)
        Me.btnSaveData.Text = "Save"
        '
        'btnPrintReport
        '
        Me.btnPrintReport.Location = New System.Drawing.Point(210, 228)
        Me.btnPrintReport.Name = "btnPrintReport"
        Me.btnPrintReport.Size = New System.Drawing.Size(120, 30)
        Me.btnPrintReport.Text = "Print"
        '
        'FrmTruckSummary
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(400, 272)
        Me.Controls.Add(Me.btnSaveData)
        Me.Controls.Add(Me.btnPrintReport)
        Me.Controls.Add(Me.LbLCapID)
        Me.Controls.Add(Me.LbLTrSumID)
        Me.Controls.Add(Me.LbLCapDate)
        Me.Controls.Add(Me.LbLTrSumDate)
        Me.Controls.Add(Me.LbLCapWeight)
        Me.Controls.Add(Me.LbLTrSumWeight)
        Me.Controls.Add(Me.LbLCapLeft)
        Me.Controls.Add(Me.LbLTrSumLeft)
        Me.Controls.Add(Me.LbLCapRight)
        Me.Controls.Add(Me.LbLTrSumRight)
        Me.Controls.Add(Me.LbLCapSpeed)
        Me.Controls.Add(Me.LbLTrSumSpeed)
        Me.Controls.Add(Me.LbLAutoSize)
        Me.Controls.Add(Me.LbLTrSumName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "FrmTruckSummary"
        Me.Text = "Car Summary"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
