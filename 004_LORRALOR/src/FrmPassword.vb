''' <summary>
''' Password window of the parameter lock: OK is enabled once the typed word is the board's
''' password (ParamLockPW.sCurrentBoardPassWord).
''' </summary>
Public Class FrmPassword
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the prompt text that the caller sets before opening the dialog.
    ''' </summary>
    Friend LbLPW_msg As New Label With {.Left = 8, .Top = 8, .Width = 380, .Height = 70}
    Friend WithEvents txtPassword As New TextBox With {.Left = 8, .Top = 84, .Width = 200, .PasswordChar = "*"c}
    ''' <summary>
    ''' Clicking OK closes the dialog with DialogResult.OK because of its DialogResult setting.
    ''' </summary>
    Friend WithEvents btnOK_Password As New Button With {.Text = "OK", .Left = 8, .Top = 116, .DialogResult = DialogResult.OK}
    Friend btnCancel As New Button With {.Text = "Cancel", .Left = 100, .Top = 116, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Password"
        ClientSize = New Size(400, 150)
        Controls.AddRange(New Control() {LbLPW_msg, txtPassword, btnOK_Password, btnCancel})
        ' Enter presses OK only while OK is enabled, and Esc cancels.
        AcceptButton = btnOK_Password
        CancelButton = btnCancel
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtPassword.TextChanged
        ' Exact, case-sensitive match against the board's word, rechecked on each keystroke, so
        ' one wrong character disables OK again.
        btnOK_Password.Enabled = txtPassword.Text = ParamLockPW.sCurrentBoardPassWord
    End Sub

    Private Sub btnOK_Password_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK_Password.Click
        ' Copies the result into the module so the caller can read it after the window closes.
        ParamLockPW.frm_Password_DialogResult = DialogResult.OK
    End Sub
End Class
