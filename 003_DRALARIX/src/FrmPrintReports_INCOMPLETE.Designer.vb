<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPrintReport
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
    Friend WithEvents btnPageSetup As System.Windows.Forms.Button
    Friend WithEvents btnPrintDialog As System.Windows.Forms.Button
    Friend WithEvents btnPrintPreview As System.Windows.Forms.Button
    Friend WithEvents LbLRelsReport As System.Windows.Forms.Label
    Friend WithEvents btnCloseReport As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents txtResults As System.Windows.Forms.TextBox
    Friend WithEvents btnPrint_Preview As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents btnPage_Setup As NineRays.Win.Widgets.MultimediaButton
    Friend WithEvents btnPrint As NineRays.Win.Widgets.MultimediaButton


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmPrintReport))
        Me.txtResults = New System.Windows.Forms.TextBox
        Me.btnPageSetup = New System.Windows.Forms.Button
        Me.btnPrintDialog = New System.Windows.Forms.Button
        Me.btnPrintPreview = New System.Windows.Forms.Button
        Me.LbLRelsReport = New System.Windows.Forms.Label
        Me.btnPrint_Preview = New NineRays.Win.Widgets.MultimediaButton
        Me.btnCloseReport = New NineRays.Win.Widgets.MultimediaButton
        Me.btnPage_Setup = New NineRays.Win.Widgets.MultimediaButton
        Me.btnPrint = New NineRays.Win.Widgets.MultimediaButton
        Me.SuspendLayout()
        '
        'txtResults
        '
        Me.txtResults.AccessibleDescription = "TextBox to contain text for printing"
        Me.txtResults.AccessibleName = "TextBox for printing"
        Me.txtResults.BackColor = System.Drawing.SystemColors.HotTrack
        Me.txtResults.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResults.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.txtResults.HideSelection = False
        Me.txtResults.Location = New System.Drawing.Point(16, 16)
        Me.txtResults.Multiline = True
        Me.txtResults.Name = "txtResults"
        Me.txtResults.ReadOnly = True
        Me.txtResults.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResults.Size = New System.Drawing.Size(872, 384)
        Me.txtResults.TabIndex = 8
        Me.txtResults.Text = ""
        Me.txtResults.WordWrap = False
        '
        'btnPageSetup
        '
        Me.btnPageSetup.AccessibleDescription = "Button with text ""Page Setup"""
        Me.btnPageSetup.AccessibleName = "Page Setup button"
        Me.btnPageSetup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPageSetup.Location = New System.Drawing.Point(310, 9)
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(105, 27)
        Me.btnPageSetup.TabIndex = 7
        Me.btnPageSetup.Text = "Page &Setup"
        Me.btnPageSetup.Visible = False
        '
        'btnPrintDialog
        '
        Me.btnPrintDialog.AccessibleDescription = "Button with text ""Print Dialog"""
        Me.btnPrintDialog.AccessibleName = "Print Dialog button"
        Me.btnPrintDialog.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPrintDialog.Location = New System.Drawing.Point(194, 9)
        Me.btnPrintDialog.Name = "btnPrintDialog"
        Me.btnPrintDialog.Size = New System.Drawing.Size(106, 27)
        Me.btnPrintDialog.TabIndex = 6
        Me.btnPrintDialog.Text = "Print &Dialog"
        Me.btnPrintDialog.Visible = False
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.AccessibleDescription = "Button with text ""Print Preview"""
        Me.btnPrintPreview.AccessibleName = "Print Preview button"
        Me.btnPrintPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPrintPreview.Location = New System.Drawing.Point(79, 9)
        Me.btnPrintPreview.Name = "btnPrintPreview"
        Me.btnPrintPreview.Size = New System.Drawing.Size(106, 27)
        Me.btnPrintPreview.TabIndex = 5
        Me.btnPrintPreview.Text = "Print &Preview"
        Me.btnPrintPreview.Visible = False
        '
        'LbLRelsReport
        '
        Me.LbLRelsReport.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LbLRelsReport.BackColor = System.Drawing.Color.DimGray
        Me.LbLRelsReport.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLRelsReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLRelsReport.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.LbLRelsReport.Location = New System.Drawing.Point(120, 486)
        Me.LbLRelsReport.Name = "LbLRelsReport"
        Me.LbLRelsReport.Size = New System.Drawing.Size(660, 22)
        Me.LbLRelsReport.TabIndex = 170
        Me.LbLRelsReport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPrint_Preview
        '
        Me.btnPrint_Preview.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnPrint_Preview.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Rectangle
        Me.btnPrint_Preview.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint_Preview.FaceColor = System.Drawing.Color.Gray
        Me.btnPrint_Preview.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPrint_Preview.ForeColor = System.Drawing.Color.White
        Me.btnPrint_Preview.HighlightColor = System.Drawing.Color.LightSteelBlue
        Me.btnPrint_Preview.Location = New System.Drawing.Point(613, 403)
        Me.btnPrint_Preview.Name = "btnPrint_Preview"
        Me.btnPrint_Preview.Size = New System.Drawing.Size(84, 83)
        Me.btnPrint_Preview.TabIndex = 172
        Me.btnPrint_Preview.Text = "Print Preview"
        Me.btnPrint_Preview.Visible = False
        '
        'btnCloseReport
        '
        Me.btnCloseReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseReport.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Rectangle
        Me.btnCloseReport.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCloseReport.FaceColor = System.Drawing.Color.Gray
        Me.btnCloseReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnCloseReport.ForeColor = System.Drawing.Color.White
        Me.btnCloseReport.HighlightColor = System.Drawing.Color.LightSteelBlue
        Me.btnCloseReport.Location = New System.Drawing.Point(603, 403)
        Me.btnCloseReport.Name = "btnCloseReport"
        Me.btnCloseReport.Size = New System.Drawing.Size(84, 83)
        Me.btnCloseReport.TabIndex = 173
        Me.btnCloseReport.Text = "Close"
        '
        'btnPage_Setup
        '
        Me.btnPage_Setup.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnPage_Setup.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Rectangle
        Me.btnPage_Setup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPage_Setup.FaceColor = System.Drawing.Color.Gray
        Me.btnPage_Setup.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPage_Setup.ForeColor = System.Drawing.Color.White
        Me.btnPage_Setup.HighlightColor = System.Drawing.Color.LightSteelBlue
        Me.btnPage_Setup.Location = New System.Drawing.Point(153, 403)
        Me.btnPage_Setup.Name = "btnPage_Setup"
        Me.btnPage_Setup.Size = New System.Drawing.Size(82, 83)
        Me.btnPage_Setup.TabIndex = 174
        Me.btnPage_Setup.Text = "Page Setup"
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnPrint.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Rectangle
        Me.btnPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint.FaceColor = System.Drawing.Color.Gray
        Me.btnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.White
        Me.btnPrint.HighlightColor = System.Drawing.Color.LightSteelBlue
        Me.btnPrint.Location = New System.Drawing.Point(255, 403)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(84, 83)
        Me.btnPrint.TabIndex = 175
        Me.btnPrint.Text = "Print"
        '
        'FrmPrintReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(894, 577)
        Me.Controls.Add(Me.txtResults)
        Me.Controls.Add(Me.btnPage_Setup)
        Me.Controls.Add(Me.btnPrint_Preview)
        Me.Controls.Add(Me.LbLRelsReport)
        Me.Controls.Add(Me.btnPageSetup)
        Me.Controls.Add(Me.btnPrintDialog)
        Me.Controls.Add(Me.btnPrintPreview)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnCloseReport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmPrintReport"
        Me.Text = "Truck Report"
        Me.ResumeLayout(False)

    End Sub
End Class
