Option Strict Off
Option Explicit On

''' <summary>
''' Parameter lock: lock state and the countdown of an entered password, the board's password
''' word, and the serial-number words (three ASCII characters in 24 bits each).
''' </summary>
Public Module ParamLockPW

    Public Flag_PARAM_LOCK_CORRECT_PW As Boolean
    Public FLag_TMP_Save_Board As Boolean
    Public FLag_Version_Before_Param_Locked As Boolean
    Public Flag_Msg_NO As Boolean
    ''' <summary>True but while a reread is to leave the fields disabled (as 002 does on a cancelled password).</summary>
    Public Flag_Read_Board_With_Disabled As Boolean = True
    ''' <summary>1 not locked, 2 unlocked by password (countdown runs), 3 locked.</summary>
    Public iPARAM_LOCK_Status As Integer
    Public iStartTimeCurrentPassword As Integer
    Public iCurrentPasswordTimeout As Integer = 180000
    Public sCurrentBoardPassWord As String = ""
    Public txtNewPassWord_Text As String = ""
    Public frm_Password As FrmPassword
    Public frm_Password_DialogResult As DialogResult

    Public iCalib_SerialNumber(4) As Long
    Public iCalib_SerialNumberR(4) As String
    Public iCalib_SerialNumberW(4) As String
    Public txtSerialNumber__Text As String = ""
    Public LbLSerialNumberD__Text As String = ""

    ''' <summary>Each user action while unlocked starts the countdown again.</summary>
    Public Sub Update_PW_Timeout()
        If iPARAM_LOCK_Status = 2 Then iStartTimeCurrentPassword = GetTickCount()
    End Sub

    ''' <summary>
    ''' The board's password word: "P" is answered "P=&lt;word&gt;", "P=_____" when none is set. No
    ''' answer gives "", which leaves the lock state as it is.
    ''' </summary>
    Public Function Get_PARAM_LOCK_PW_From_board() As String
        Try
            m_CommPort.ClearInputBuffer()
            m_CommPort.WriteCOM("P")
            Dim n As Integer = m_CommPort.ReadCOM(30)
            Dim s As String = m_CommPort.InputStreamString.Substring(0, n)
            If s.StartsWith("P=") Then Return s.Substring(2).TrimEnd(ChrW(13))
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' True when the firmware knows the parameter lock: all but WIM versions 3.001 to 3.114.
    ''' </summary>
    Public Function Get_Lock_Flag(ByVal iCardVersionEx As Integer) As Boolean
        Return Not (iCardVersionEx > 3000 And iCardVersionEx <= 3114)
    End Function

    ''' <summary>Read commands of the serial-number words 1066 to 1069.</summary>
    Public Sub Init_SerialNumber_R_Command()
        For i As Integer = 0 To 3
            iCalib_SerialNumberR(i) = "R" & CStr(1066 + i) & vbCr
        Next
    End Sub

    ''' <summary>Three characters a word, high byte first, up to the first word 0.</summary>
    Public Function Get_SerialNumber_From_Int32_Array() As String
        Dim s As String = ""
        For i As Integer = 0 To 3
            If iCalib_SerialNumber(i) = 0 Then Exit For
            s &= Chr(CInt((iCalib_SerialNumber(i) >> 16) And 255)) & Chr(CInt((iCalib_SerialNumber(i) >> 8) And 255)) & Chr(CInt(iCalib_SerialNumber(i) And 255))
        Next
        Return s
    End Function

End Module
