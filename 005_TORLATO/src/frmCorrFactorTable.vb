''' <summary>
''' Weight correction factors by speed (WIM cards): table size, deviation and up to ten speed /
''' factor pairs, shown from the values the main form read. Save asks the main loop to write it to
''' the controller.
''' </summary>
Public Class frmCorrFactorTable
    Inherits System.Windows.Forms.Form

    Friend LbLTableSize As New Label With {.Text = "Table Size:", .Left = 8, .Top = 10, .Width = 80}
    Friend txtTableSize As New TextBox With {.Left = 90, .Top = 8, .Width = 60}
    Friend txtDEVIA As New TextBox With {.Left = 160, .Top = 8, .Width = 60, .ReadOnly = True}
    Friend txtSpeed As New TextBox With {.Left = 8, .Top = 36, .Width = 100, .ReadOnly = True}
    Friend txtCorrectionFactor As New TextBox With {.Left = 112, .Top = 36, .Width = 120, .ReadOnly = True}
    Friend txt_ArrSpeed(10), txt_ArrCorrFactor(10) As TextBox
    Friend LbLPleaseWait As New Label With {.Left = 8, .Top = 330, .Width = 220, .Visible = False}
    Friend LbLErrMessage As New Label With {.Left = 8, .Top = 330, .Width = 220}
    Friend WithEvents btnSave As New Button With {.Text = "Save to Controller", .Left = 8, .Top = 356, .Width = 140}

    Public Sub New()
        ClientSize = New Size(250, 390)
        Controls.AddRange(New Control() {LbLTableSize, txtTableSize, txtDEVIA, txtSpeed, txtCorrectionFactor, LbLPleaseWait, LbLErrMessage, btnSave})
        For i As Integer = 1 To 10
            txt_ArrSpeed(i) = New TextBox With {.Left = 8, .Top = 36 + 26 * i, .Width = 100, .Text = CFT_fSpeed_CorFacTab(i).ToString("0")}
            txt_ArrCorrFactor(i) = New TextBox With {.Left = 112, .Top = 36 + 26 * i, .Width = 120, .Text = CFT_fCorrFact_CorFacTab(i).ToString("0.0000")}
            Controls.AddRange(New Control() {txt_ArrSpeed(i), txt_ArrCorrFactor(i)})
            AddHandler txt_ArrSpeed(i).TextChanged, AddressOf Table_TextChanged
            AddHandler txt_ArrCorrFactor(i).TextChanged, AddressOf Table_TextChanged
        Next
        txtDEVIA.Text = CStr(gf_CFT_DEVIA)
        txtTableSize.Text = CStr(iCFT_SIZE)
        AddHandler txtTableSize.TextChanged, AddressOf Table_TextChanged
    End Sub

    ''' <summary>
    ''' The table is valid when its size is 0..10 and each of its first "size" pairs has a speed
    ''' from 0 to the maximum speed and a factor within 1 +/- the deviation. A value outside turns
    ''' its box yellow, shows the range and holds Save back.
    ''' </summary>
    Private Sub Table_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim sMsg As String = ""
        Check_Box(txtTableSize, 0, 10, sMsg)
        If sMsg = "" Then
            For i As Integer = 1 To CInt(txtTableSize.Text)
                Check_Box(txt_ArrSpeed(i), 0, fSpeed_CorFacTab_Max, sMsg)
                Check_Box(txt_ArrCorrFactor(i), fCorrFact_CorFacTab_Min, fCorrFact_CorFacTab_Max, sMsg)
            Next
        End If
        LbLErrMessage.Text = sMsg
        btnSave.Enabled = (sMsg = "")
    End Sub

    Private Sub Check_Box(ByVal txtBox As TextBox, ByVal min As Single, ByVal max As Single, ByRef sMsg As String)
        Dim bOK As Boolean = IsNumeric2(txtBox.Text) AndAlso CSng(txtBox.Text) >= min AndAlso CSng(txtBox.Text) <= max
        txtBox.BackColor = If(bOK, Color.White, Color.Yellow)
        If Not bOK And sMsg = "" Then sMsg = CommonMessages.csValue_out_of_range & " [" & min & ", " & max & " ]"
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then Master_M_Form.Flag_Save_Correction_Factor_table = True
    End Sub

    Private Sub frmCorrFactorTable_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        frm_CorrFactorTable = Nothing
        Master_M_Form.btnWeightCorrFactor.Enabled = True
    End Sub
End Class
