' Backs one numbered output panel built in InitializeComponent: a group box with a Manual/Setpoint
' mode combo, a setpoint text box, a unit label and a numbered toggle button. KeyPress records an
' S or M keystroke in the private flags, and the next TextChanged applies it. TextChanged then
' enables the setpoint box only in Setpoint mode and the button only in Manual mode. The combo
' turns LightGray whenever the shown mode differs from iOutputMode, and the button click reads
' that colour to choose which outside flag to raise.
Imports TORLATO.GlobalConsts

Public Class ClsSetPoint
    ''' <summary>
    ''' Panel number. The mode handlers act only when it equals SPCurrIndex, which they set from the
    ''' number shown on LanroBexOutput.
    ''' </summary>
    Public Index As Integer = 0
    Friend fSetpoint As Single
    ''' <summary>
    ''' Stored mode code, where 0 is Manual and 1 is Setpoint as the back-colour branches read it.
    ''' It is compared with the shown mode to decide the LightGray marking.
    ''' </summary>
    Friend iOutputMode As Integer
    ''' <summary>
    ''' Colour given back to the mode combo when the shown mode matches iOutputMode.
    ''' </summary>
    Friend StartOutModeBackColor As System.Drawing.Color
    Friend StartSetpintBackColor As System.Drawing.Color

    ''' <summary>
    ''' Set by KeyPress when M or m is typed in Setpoint mode; S_Flag is set for S or s in Manual
    ''' mode. MS_Flag marks either pending switch, and the next TextChanged consumes and clears all
    ''' three.
    ''' </summary>
    Private M_Flag As Boolean
    Private S_Flag As Boolean
    Private MS_Flag As Boolean

    ''' <summary>
    ''' Bounds passed to SetpointForm.Txt_box_Changed together with the typed setpoint.
    ''' </summary>
    Friend fSetpointMin As Single = -100000
    Friend fSetpointMax As Single = 100000
    ''' <summary>
    ''' Range of mode codes, matching the "0" and "1" texts that TextChanged turns into cManual and
    ''' cSetpoint.
    ''' </summary>
    Friend Const ciOutputModeMin As Integer = 0
    Friend Const ciOutputModeMax As Integer = 1

#Region "#Region COMPONENT DESIGNER GENERATED CODE "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GrOutput As System.Windows.Forms.GroupBox
    Friend WithEvents txtSetpoint As System.Windows.Forms.TextBox
    Friend WithEvents CbxOutputMode As System.Windows.Forms.ComboBox
    Friend WithEvents LbLOutputMode As System.Windows.Forms.Label
    Friend WithEvents LbLUnit As System.Windows.Forms.Label
    Friend WithEvents LbLSetpoint As System.Windows.Forms.Label
    Friend WithEvents LanroBexOutput As LanroBex.LanroBex
    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GrOutput = New System.Windows.Forms.GroupBox
        Me.txtSetpoint = New System.Windows.Forms.TextBox
        Me.CbxOutputMode = New System.Windows.Forms.ComboBox
        Me.LbLOutputMode = New System.Windows.Forms.Label
        Me.LbLUnit = New System.Windows.Forms.Label
        Me.LbLSetpoint = New System.Windows.Forms.Label
        Me.LanroBexOutput = New LanroBex.LanroBex
        Me.GrOutput.SuspendLayout()
        Me.GrOutput.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.GrOutput.Controls.Add(Me.LanroBexOutput)
        Me.GrOutput.Controls.Add(Me.LbLSetpoint)
        Me.GrOutput.Controls.Add(Me.LbLUnit)
        Me.GrOutput.Controls.Add(Me.txtSetpoint)
        Me.GrOutput.Controls.Add(Me.CbxOutputMode)
        Me.GrOutput.Controls.Add(Me.LbLOutputMode)
        Me.GrOutput.Location = New System.Drawing.Point(7, 16)
        Me.GrOutput.Name = "GrOutput"
        Me.GrOutput.Size = New System.Drawing.Size(122, 164)
        Me.GrOutput.TabIndex = 3
        Me.GrOutput.TabStop = False
        Me.GrOutput.Text = "Output"
        '
        'LanroBexOutput
        '
        Me.LanroBexOutput.ActiveLedColor = System.Drawing.Color.Red
        Me.LanroBexOutput.Bevel.InnerBorder = True
        Me.LanroBexOutput.Bevel.OutterBorder = True
        Me.LanroBexOutput.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Rectangle
        Me.LanroBexOutput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LanroBexOutput.Location = New System.Drawing.Point(14, 99)
        Me.LanroBexOutput.Name = "LanroBexOutput"
        Me.LanroBexOutput.Size = New System.Drawing.Size(64, 56)
        Me.LanroBexOutput.TabIndex = 8
        Me.LanroBexOutput.Text = "0"
        Me.LanroBexOutput.Text_Off = "0"
        '
        'LbLSetpoint
        '
        Me.LbLSetpoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LbLSetpoint.Location = New System.Drawing.Point(11, 48)
        Me.LbLSetpoint.Name = "LbLSetpoint"
        Me.LbLSetpoint.Size = New System.Drawing.Size(103, 22)
        Me.LbLSetpoint.TabIndex = 7
        Me.LbLSetpoint.Text = "Setpoint:"
        '
        'LbLUnit
        '
        Me.LbLUnit.Location = New System.Drawing.Point(86, 78)
        Me.LbLUnit.Name = "LbLUnit"
        Me.LbLUnit.Size = New System.Drawing.Size(28, 16)
        Me.LbLUnit.TabIndex = 6
        Me.LbLUnit.Text = "kg"
        '
        'txtSetpoint
        '
        Me.txtSetpoint.Location = New System.Drawing.Point(11, 73)
        Me.txtSetpoint.Name = "txtSetpoint"
        Me.txtSetpoint.Size = New System.Drawing.Size(69, 20)
        Me.txtSetpoint.TabIndex = 5
        Me.txtSetpoint.Text = "0"
        '
        'CbxOutputMode
        '
        Me.CbxOutputMode.Items.AddRange(New Object() {"Manual", "Setpoint"})
        Me.CbxOutputMode.Location = New System.Drawing.Point(50, 18)
        Me.CbxOutputMode.Name = "CbxOutputMode"
        Me.CbxOutputMode.Size = New System.Drawing.Size(66, 21)
        Me.CbxOutputMode.TabIndex = 4
        Me.CbxOutputMode.Text = "Manual"
        '
        'LbLOutputMode
        '
        Me.LbLOutputMode.Location = New System.Drawing.Point(9, 21)
        Me.LbLOutputMode.Name = "LbLOutputMode"
        Me.LbLOutputMode.Size = New System.Drawing.Size(40, 16)
        Me.LbLOutputMode.TabIndex = 3
        Me.LbLOutputMode.Text = "Mode:"
        '
        'ClsSetPoint
        '
        Me.GrOutput.ResumeLayout(False)

    End Sub

#End Region
    Private Sub CbxOutputMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CbxOutputMode.Click
        Update_PW_Timeout()
    End Sub

    Private Sub CbxOutputMode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CbxOutputMode.TextChanged
        If Not SPActive_Flag Then Exit Sub
        Update_PW_Timeout()
        ' Only the panel whose Index equals the number on its button reacts.
        SPCurrIndex = LanroBexOutput.Text
        If (Index = SPCurrIndex) Then
            ' A pending keystroke overrides whatever text the combo received. Each assignment that
            ' changes the text raises TextChanged again.
            If M_Flag Then
                CbxOutputMode.Text = cManual
            ElseIf S_Flag Then
                CbxOutputMode.Text = cSetpoint
                S_Flag = False
            End If

            MS_Flag = False 'Now can allow any S/M Incoming keyboard input thru to change the output mode parameter.
            S_Flag = False
            M_Flag = False
            ' Digits typed straight into the combo map to mode names: "0" becomes Manual and "1"
            ' becomes Setpoint.
            If (CbxOutputMode.Text = "0") Then
                CbxOutputMode.Text = cManual
            ElseIf (CbxOutputMode.Text = "1") Then
                CbxOutputMode.Text = cSetpoint
            End If
            If CbxOutputMode.Text = cManual _
            Or CbxOutputMode.Text = cSetpoint Then 'Setpoint
                txtSetpoint.Enabled = CbxOutputMode.Text = cSetpoint  'Setpoint
                If txtSetpoint.Enabled Then
                    LbLSetpoint.ForeColor = System.Drawing.SystemColors.ControlText
                Else
                    LbLSetpoint.ForeColor = System.Drawing.SystemColors.Control
                End If
            Else
                ' Any other text is rejected by restoring CbxOutputMode_OldText(SPCurrIndex).
                CbxOutputMode.Text = CbxOutputMode_OldText(SPCurrIndex)
            End If
            ' For example, with iOutputMode = 1, picking Manual gives LightGray, and picking
            ' Setpoint again restores StartOutModeBackColor.
            If CbxOutputMode.Text = cManual Then
                If iOutputMode = 1 Then
                    CbxOutputMode.BackColor = System.Drawing.Color.LightGray
                Else
                    CbxOutputMode.BackColor = StartOutModeBackColor
                End If
            Else    'Setpoint Mode
                If iOutputMode = 0 Then
                    CbxOutputMode.BackColor = System.Drawing.Color.LightGray
                Else
                    CbxOutputMode.BackColor = StartOutModeBackColor
                End If
            End If

            LbLUnit.ForeColor = LbLSetpoint.ForeColor
            ' The output button is usable only in Manual mode, the opposite of the setpoint box.
            LanroBexOutput.Enabled = Not txtSetpoint.Enabled     'toggle enable or disable off focus
            SetpointForm.lblErrMessage.Text = ""
            If SetpointForm.Are_data_changed() Then
            End If
        End If
    End Sub

    Private Sub LanroBexOutput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LanroBexOutput.Click
        ' CByte throws if the button text cannot be converted to a Byte.
        SPCurrIndex = CByte(LanroBexOutput.Text)
        Update_PW_Timeout()
        ' Only buttons numbered 1 to 4 record the click. A LightGray combo means the shown mode
        ' differs from iOutputMode.
        If SPCurrIndex >= 1 And SPCurrIndex <= 4 Then
            SPchecked = LanroBexOutput.Checked
            If CbxOutputMode.BackColor.Equals(System.Drawing.Color.LightGray) Then
                UserClickedOutputButManualNotSaved_Flag = True
            Else
                UserClickedSetPoint_Flag = True
            End If

        End If

    End Sub

    Private Sub txtSetpoint_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetpoint.TextChanged
        If Not SPActive_Flag Then Exit Sub
        ' Edits are forwarded only after Flag_Read_Setpoint_parameters is set, and only in
        ' Setpoint mode, with this panel's bounds and stored value.
        If Flag_Read_Setpoint_parameters = False Then Exit Sub
        SPCurrIndex = Index
        If (CbxOutputMode.Text = cSetpoint) Then 'Setpoint
            SetpointForm.Txt_box_Changed(sender, fSetpointMin, fSetpointMax, fSetpoint)
        End If
    End Sub

    ''' <summary>
    ''' Only records the intended switch; CbxOutputMode_TextChanged applies the flags later. Any
    ''' other key clears all three flags.
    ''' </summary>
    Private Sub CbxOutputMode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CbxOutputMode.KeyPress
        If (CbxOutputMode.Text = cManual) Then 'Manual
            If (e.KeyChar = "S") Or (e.KeyChar = "s") Then
                S_Flag = True
                MS_Flag = True
            Else
                MS_Flag = False
                S_Flag = False
                M_Flag = False
            End If
        ElseIf (CbxOutputMode.Text = cSetpoint) Then 'Setpoint
            If (e.KeyChar = "M") Or (e.KeyChar = "m") Then
                M_Flag = True
                MS_Flag = True
            Else
                MS_Flag = False
                S_Flag = False
                M_Flag = False
            End If
        End If


    End Sub


    ''' <summary>
    ''' For the matching panel, lowercase m or s sets the mode directly, and any other key restores
    ''' CbxOutputMode_OldText.
    ''' </summary>
    Private Sub Do_KeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)

        SPCurrIndex = CByte(LanroBexOutput.Text)
        If (Index = SPCurrIndex) Then
            Select Case e.KeyChar
                Case "m"
                    CbxOutputMode.Text = cManual
                Case "s"
                    CbxOutputMode.Text = cSetpoint
                Case Else
                    CbxOutputMode.Text = CbxOutputMode_OldText(SPCurrIndex)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' The focus and click handlers only call Update_PW_Timeout.
    ''' </summary>
    Private Sub txtSetpoint_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSetpoint.GotFocus
        Update_PW_Timeout()
    End Sub

    Private Sub CbxOutputMode_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CbxOutputMode.GotFocus
        Update_PW_Timeout()
    End Sub

    Private Sub GrOutput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrOutput.Click
        Update_PW_Timeout()
    End Sub

End Class
