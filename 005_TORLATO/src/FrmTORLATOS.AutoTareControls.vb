' Declares the form's controls as WithEvents fields: two filling radio buttons, an auto-tare group
' with a check box, high and low limit text boxes and labels, and a sampling-rate text box.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports NineRays
Imports NineRays.Win.Widgets

Partial Public Class FrmTORLATOS
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' WithEvents lets Handles clauses bind to these fields, and assigning a new control moves
	''' those handlers to it.
	''' </summary>
	Public WithEvents _OptFillingBy_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptFillingBy_2 As System.Windows.Forms.RadioButton
	
	Public WithEvents FraAutoTare As System.Windows.Forms.GroupBox
	Public WithEvents LbLUnitTareLoLimit As System.Windows.Forms.Label
	Public WithEvents LbLUnitTareHiLimit As System.Windows.Forms.Label
	Public WithEvents ChkAutoTare As System.Windows.Forms.CheckBox
	Public WithEvents txtTareHiLimit As System.Windows.Forms.TextBox
	Public WithEvents txtTareLoLimit As System.Windows.Forms.TextBox
	Public WithEvents LbLTareHiLimit As System.Windows.Forms.Label
	Public WithEvents LbLTareLoLimit As System.Windows.Forms.Label
	
#Region "Expected speed"
	
#End Region

#Region "Sampling Rate"
    Public WithEvents txtSamplingRate as system.windows.forms.TextBox
#End Region

End Class
