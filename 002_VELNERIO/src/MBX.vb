Option Strict Off
Option Explicit On

''' <summary>
''' The wizard's message box: its buttons, default button and icon by the names the code uses.
''' </summary>
Public Module MBX
    Public Enum MsgBxBtn
        Ok = MessageBoxButtons.OK
        YesNo = MessageBoxButtons.YesNo
    End Enum
    Public Enum MsgBxFocus
        Button2 = MessageBoxDefaultButton.Button2
        Button3 = MessageBoxDefaultButton.Button3
    End Enum
    Public Enum MsgBxIcon
        Warning = MessageBoxIcon.Warning
        Information = MessageBoxIcon.Information
    End Enum

    Public Function talsatecMsgBox(ByVal sTitle As String, ByVal sText As String, ByVal Btn As MsgBxBtn, _
                                   ByVal Focus As MsgBxFocus, ByVal Icon As MsgBxIcon) As DialogResult
        Return MessageBox.Show(sText, sTitle, CType(Btn, MessageBoxButtons), CType(Icon, MessageBoxIcon), CType(Focus, MessageBoxDefaultButton))
    End Function
End Module
