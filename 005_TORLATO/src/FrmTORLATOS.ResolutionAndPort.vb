' Declares four labels and one text box as public WithEvents fields of the form's partial class,
' so Handles clauses in that class can attach to their events.
Imports NineRays.Win.Widgets
Imports System.Drawing.Drawing2D
Imports System.globalization.CultureInfo

Imports LCICSETTINGS_4CH.Utils

Partial Public Class FrmTORLATOS
    Inherits Form
#Region "Windows Form Designer generated code"

    Public WithEvents LbLResolutionCap As System.Windows.Forms.Label
    Public WithEvents LbLResolution As System.Windows.Forms.Label
    Public WithEvents LbLShortPortName As System.Windows.Forms.Label
    Public WithEvents LbLBaudRate As System.Windows.Forms.Label
    Public WithEvents txtWork As System.Windows.Forms.TextBox
#End Region

End Class
