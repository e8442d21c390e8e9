''' <summary>
''' Weight correction factors by speed (WIM cards): table size, deviation and up to ten speed /
''' factor pairs. The main form fills it; Save asks the main loop to write it to the controller.
''' </summary>
Public Class frmCorrFactorTable
    Inherits System.Windows.Forms.Form

    Friend LbLTableSize As New Label With {.Text = "Table Size:", .Left = 8, .Top = 10, .Width = 80}
    Friend txtTableSize As New TextBox With {.Left = 90, .Top = 8, .Width = 60}
    Friend txtDEVIA As New TextBox With {.Left = 160, .Top = 8, .Width = 60}
    Friend txtSpeed As New TextBox With {.Left = 8, .Top = 36, .Width = 100, .ReadOnly = True}
    Friend txtCorrectionFactor As New TextBox With {.Left = 112, .Top = 36, .Width = 120, .ReadOnly = True}
    Friend txt_ArrSpeed(10), txt_ArrCorrFactor(10) As TextBox
    Friend LbLPleaseWait As New Label With {.Left = 8, .Top = 330, .Width = 220}
    Friend LbLErrMessage As New Label With {.Left = 8, .Top = 330, .Width = 220}
    Friend WithEvents btnSave As New Button With {.Text = "Save to Controller", .Left = 8, .Top = 356, .Width = 140}

    Public Sub New()
        ClientSize = New Size(250, 390)
        Controls.AddRange(New Control() {LbLTableSize, txtTableSize, txtDEVIA, txtSpeed, txtCorrectionFactor, LbLPleaseWait, LbLErrMessage, btnSave})
        For i As Integer = 1 To 10
            txt_ArrSpeed(i) = New TextBox With {.Left = 8, .Top = 36 + 26 * i, .Width = 100}
            txt_ArrCorrFactor(i) = New TextBox With {.Left = 112, .Top = 36 + 26 * i, .Width = 120}
            Controls.AddRange(New Control() {txt_ArrSpeed(i), txt_ArrCorrFactor(i)})
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Master_M_Form.Flag_Save_Correction_Factor_table = True
    End Sub

    Private Sub frmCorrFactorTable_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        frm_CorrFactorTable = Nothing
        Master_M_Form.btnWeightCorrFactor.Enabled = True
    End Sub
End Class
