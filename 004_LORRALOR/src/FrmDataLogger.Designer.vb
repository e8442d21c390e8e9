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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.clstPorts = New System.Windows.Forms.CheckedListBox
        Me.LbLShortPortName = New System.Windows.Forms.Label
        Me.ContextMenuSelectAddress = New System.Windows.Forms.ContextMenu
        Me.SuspendLayout()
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
        Me.ClientSize = New System.Drawing.Size(324, 146)
        Me.ContextMenu = Me.ContextMenuSelectAddress
        Me.Controls.Add(Me.clstPorts)
        Me.Controls.Add(Me.LbLShortPortName)
        Me.Name = "FrmDataLogger"
        Me.Text = "Data Logger"
        Me.ResumeLayout(False)

    End Sub

End Class
