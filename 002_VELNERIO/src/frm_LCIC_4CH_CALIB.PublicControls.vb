' Declares two labels and a text box on this partial form, with WithEvents so Handles clauses can
' attach to them.
Option Strict Off
Option Explicit On

Imports LVItem = System.Windows.Forms.ListViewItem

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being Public, these fields can be read or replaced from code outside the form.
    ''' </summary>
    Public WithEvents LbLShortPortName As System.Windows.Forms.Label
    Public WithEvents LbLBaudRate As System.Windows.Forms.Label
    Public WithEvents TxtBoardResetByInp4 As System.Windows.Forms.TextBox
End Class
