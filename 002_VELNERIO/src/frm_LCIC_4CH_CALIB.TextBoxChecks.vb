' Handles serial communication with the board and validation of the calibration form's text boxes.
' Listen_Comm_Port opens the shared m_CommPort through OpenPort, then reads whatever the board
' sends first; Test_1st_Char classifies that reply together with the sCard_version field. Text box
' change handlers pass each edited box to txt_Test, which checks it against a range and colours
' it. When a value fails, txt_Test calls Do_txt_enabled(False) to lock the other inputs and
' navigation buttons. It unlocks them with Do_txt_enabled(True) once the value is valid again.
' Get_Check_Sum_4_Library and Do_3_Points_in_CalibrationName are standalone string helpers.
Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens the port at 115200 baud, waits briefly, then returns the board's first output through
    ''' FirstLCIC_WIM_response. The result is True only when that output is non-empty. If OpenPort
    ''' fails, or any exception other than the timeout is caught, execution falls off the end and
    ''' the function returns False, the default for Boolean.
    ''' </summary>
    Public Function Listen_Comm_Port(ByVal port As Integer, ByRef FirstLCIC_WIM_response As String) As Boolean
        Try
            'Try open Comm Port
            m_LCICPort = port
            If OpenPort(port, 115200) Then
                m_CommPort.Port = port
                ' The 30 ms delay after this read comes before InputStreamString is sampled, so
                ' the reply is taken after the wait.
                m_CommPort.ReadCOM(50)
                GlobalConsts.Delay(30)
                FirstLCIC_WIM_response = m_CommPort.InputStreamString
                If FirstLCIC_WIM_response <> "" Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            If (ex.Message = "Read Error: Timeout error") Then
                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Always closes m_CommPort before reopening it, so one shared port object serves every call.
    ''' Both branches open with 8 data bits, no parity, 1 stop bit and a 4096 buffer. Any exception
    ''' makes the result False.
    ''' </summary>
    Public Function OpenPort(ByVal port As Integer, _
                             ByVal i_BaudRate As Integer) _
                             As Boolean
        Try
            m_CommPort.Close()
            m_CommPort.Port = port 'Set the use port number of m_CommPort.
            'Set Serial No. by Port No.
            If m_CommPort.sPortType = "COM" Then ' USB Virtual Comm Port
                m_CommPort.Open(port, _
                            i_BaudRate, _
                            8, _
                            COMport_DirectUSB.DataParity.Parity_None, _
                            COMport_DirectUSB.DataStopBit.StopBit_1, _
                            4096)
            Else 'USB Direct
                ' Port numbers are 1-based here: port 1 reads Serial_Number(0).
                m_CommPort.SerialNumber = Serial_Number(port - 1)
                m_CommPort.Open(port, _
                            i_BaudRate, _
                            8, _
                            COMport_DirectUSB.DataParity.Parity_None, _
                            COMport_DirectUSB.DataStopBit.StopBit_1, _
                            4096)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The port argument is ignored; the single shared m_CommPort is closed whatever number is
    ''' passed.
    ''' </summary>
    Public Function ClosePort(ByVal port As Integer) As Boolean
        Try
            m_CommPort.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the culture's decimal separator by formatting 2.5 with the current culture. With a
    ''' comma culture the text is "2,5", so the character at index 1, ",", is returned.
    ''' </summary>
    Private Function Get_DecSymbol() As String
        Dim aSingle As Single
        Dim sValue As String

        aSingle = 2.5
        sValue = aSingle.ToString

        If sValue = "2.5" Then
            Return "."
        Else
            Return sValue.Substring(1, 1)
        End If
    End Function

    ''' <summary>
    ''' Returns -10 when the reply starts with a line feed, so the caller listens again, and -1 if
    ''' reading the first character throws. Otherwise the first character of Card_Response selects
    ''' which mode names to test against the sCard_version field.
    ''' </summary>
    Private Function Test_1st_Char(ByVal Card_Response As String) As Integer
        Dim sTmp As String
        Dim iTmp As Integer

        If Card_Response.Length >= 1 Then
            Try
                sTmp = Card_Response.Substring(0, 1)

                If Asc(sTmp) = 10 Then
                    Return -10 '10D is LF as the 1st char of the Card_Response. Listen again.
                End If
            Catch ex As Exception
                Return -1
            End Try
        End If

        Select Case sTmp
            Case "S" 'Sort-mode
                ' The result of Exit_From_XXX_mode becomes the function's result, unless a later
                ' branch overrides it.
                iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 9), "Sort-mode")

            Case "W" 'Wim-mode
                iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Wim-mode")

            Case "C" 'Cow-mode
                iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Cow-mode") '8 characters.
                ' A result of 3 makes the code try the next C-prefixed mode name in turn: Cow, CW,
                ' Catch, CHW, then CAW. The first result other than 3 is kept.
                If iTmp = 3 Then
                    'Check Cw-mode
                    iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CW-mode") '7 chars.
                    If iTmp = 3 Then
                        'Check Catch-mode
                        iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "Catch-mode") '7 chars.
                        If iTmp = 3 Then
                            iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CHW-mode")
                            If iTmp = 3 Then
                                iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CAW-mode")
                            End If
                        End If
                    End If
                End If
            Case "F" 'Fill-mode or Fast-weight-mode
                ' Both fill variants start with "F", so the presence of "FLW-mode" anywhere in
                ' sCard_version decides which name is passed.
                If sCard_version.IndexOf("FLW-mode") >= 0 Then
                    iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "FLW-mode")
                Else
                    iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 9), "Fill-mode") '9 characters.
                End If

            Case "L" 'LCIC-4
                ' An "L" reply returns 9 at once when the version starts with "LCIC-4CH". Only a
                ' "Liw" prefix is handed to Exit_From_XXX_mode; any other "L" reply gives -9.
                If sCard_version.Substring(0, 8) = "LCIC-4CH" Then
                    Return 9 'this input response is valid if board is LCIC4.
                Else
                    If sCard_version.Substring(0, 3) = "Liw" Then '3 characters.
                        iTmp = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Liw-mode") '8 characters.
                    Else
                        iTmp = -9 'not LCIC3 or LPC1000.
                    End If
                End If
            Case Else
                ' Looks for "Wim-mode" starting at the third character of sCard_version. A match
                ' warns the user and ends the application; anything else returns -10.
                If sCard_version.Substring(2, 8) = "Wim-mode" Then
                    ParamLockPW.Update_PW_Timeout()
                    MessageBox.Show(CommonMessages.BoardIsBusyIn & "Wim-mode." & vbLf & vbCr & CommonMessages.ProgramWillTerminate, CommonMessages.cAttention, MessageBoxButtons.OK, CType(cA_WIM_AUTOZERO_WGT_LO_N, MessageBoxIcon))
                    ParamLockPW.Update_PW_Timeout()
                Else
                    Return -10 'Unknown response
                End If
                Do_End_Application()
        End Select

        Return iTmp
    End Function

    Public Function Get_Check_Sum_4_Library(ByVal chkSum As String) As String
        Dim I, iMod As Integer
        Dim aChar As String
        Dim aString As String = ""
        Dim CharColumn_0_to_5(20) As String
        CharColumn_0_to_5(0) = "~!@" & "#$%^&*()+"
        CharColumn_0_to_5(1) = "+[]" & "{};:<>?/\"
        CharColumn_0_to_5(2) = "|=q" & "wertyuiop"
        CharColumn_0_to_5(3) = "asd" & "fghjklzxc"
        CharColumn_0_to_5(4) = "vbn" & "mhjklzxcv"
        CharColumn_0_to_5(5) = "bnm" & "QWERTYUIO"
        CharColumn_0_to_5(6) = "PAS" & "DFGHJKLZX"

        aChar = ""

        Try
            For I = 0 To chkSum.Length - 1
                aChar = chkSum.Substring(I, 1)
                iMod = I Mod 6

                Select Case aChar
                    Case "0"
                        aString &= CharColumn_0_to_5(iMod).Substring(0, 1)
                    Case "1"
                        aString &= CharColumn_0_to_5(iMod).Substring(1, 1)
                    Case "2"
                        aString &= CharColumn_0_to_5(iMod).Substring(2, 1)
                    Case "3"
                        aString &= CharColumn_0_to_5(iMod).Substring(3, 1)
                    Case "4"
                        aString &= CharColumn_0_to_5(iMod).Substring(4, 1)
                    Case "5"
                        aString &= CharColumn_0_to_5(iMod).Substring(5, 1)
                    Case "6"
                        aString &= CharColumn_0_to_5(iMod).Substring(6, 1)
                    Case "7"
                        aString &= CharColumn_0_to_5(iMod).Substring(7, 1)
                    Case "8"
                        aString &= CharColumn_0_to_5(iMod).Substring(8, 1)
                    Case "9"
                        aString &= CharColumn_0_to_5(iMod).Substring(9, 1)
                    Case "."
                        aString &= CharColumn_0_to_5(iMod).Substring(10, 1)
                    Case "-"
                        ' A "-" takes the column given by the constant ciFlag_StartZeroNLSAStatus
                        ' rather than a fixed index.
                        aString &= CharColumn_0_to_5(iMod).Substring(ciFlag_StartZeroNLSAStatus, 1)
                End Select

            Next I

            Return aString
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Measures text widths with the auto-sizing label LbLAutoSize. If the full name fits the width
    ''' of LbLCalibrationNameD, nothing changes. Otherwise it tries prefixes of 15 to 30 characters,
    ''' stopping at the name's length. At the first prefix whose width with " . . . ." reaches the
    ''' limit, it shows one character less followed by " . . .". If no tried prefix reaches the
    ''' limit, the label keeps its full text.
    ''' </summary>
    Private Sub Do_3_Points_in_CalibrationName()
        Dim iDefine_out_width As Integer
        Dim sLength, sLbLCalibrationNameD As String
        Dim I As Byte

        iDefine_out_width = LbLCalibrationNameD.Width
        sLbLCalibrationNameD = LbLCalibrationNameD.Text
        LbLAutoSize.Text = sLbLCalibrationNameD
        If LbLAutoSize.Width < iDefine_out_width Then Exit Sub
        sLength = LbLAutoSize.Text.Length
        For I = 15 To 30
            If I >= sLength Then Exit For
            LbLAutoSize.Text = sLbLCalibrationNameD.Substring(0, I) & " . . . ."
            If LbLAutoSize.Width >= iDefine_out_width Then
                LbLAutoSize.Text = sLbLCalibrationNameD.Substring(0, I - 1) & " . . ."
                LbLCalibrationNameD.Text = LbLAutoSize.Text
                LbLCalibrationNameD.Width = LbLCalibrationNameD.Width
                Exit For
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Ignored until the form is activated. The new text is checked against the range from 3 to
    ''' cMaxLoadApplied. Only a numeric value is stored in fCurMaximumLoad_new, and only then is the
    ''' resolution recomputed. When Validation_test passes, LbLNext is reset to cNext2. Exceptions
    ''' are swallowed.
    ''' </summary>
    Private Sub txtMaximumLoad_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaximumLoad.TextChanged
        Try
            If Activated_form_Flag = False Then Exit Sub

            Txt_box_Changed(sender, 3, cMaxLoadApplied, fCurMaximumLoad_old)
            If IsNumeric2(sender.text) Then
                fCurMaximumLoad_new = sender.text
                Do_AutoResolution()
                If Validation_test() Then LbLNext.Text = cNext2
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Txt_box_Changed(ByVal sender As Object, _
                                ByVal Min As Single, _
                                ByVal max As Single, _
                                ByVal OldValue As Single)
        ' Acts only during steps 2, 3 and 5; in step 5 it also needs the serial-number group to be
        ' visible.
        Select Case CurStep
            Case 2
            Case 5
                If Gr_SerialNumber.Visible = False Then Exit Sub

            Case 3
            Case Else
                Exit Sub
        End Select

        If Activated_form_Flag = False Then Exit Sub

        Update_PW_Timeout()

        ' A valid value is painted Color_Data_Changed when it differs from OldValue and white when
        ' it equals OldValue, so the user sees which fields were edited.
        If txt_Test(sender, Min, max) = True Then
            Dim D As Single
            Dim correctValue As Single

            D = Convert.ToSingle(sender.text)
            correctValue = D
            If correctValue <> OldValue Then
                sender.backcolor = Color_Data_Changed
            Else
                sender.backcolor = Color.White
            End If
        End If

        ' txt_Test may have disabled every input through Do_txt_enabled(False), including this
        ' box. Re-enabling and refocusing the box lets the user keep correcting it.
        sender.Enabled = True
        sender.Focus()
    End Sub

    ''' <summary>
    ''' Same colouring and re-enabling as Txt_box_Changed, but without the step filter.
    ''' </summary>
    Private Sub Txt_box_Changed2(ByVal sender As Object, _
                                 ByVal Min As Single, _
                                 ByVal max As Single, _
                                 ByVal OldValue As Single)
        If Activated_form_Flag = False Then Exit Sub

        If txt_Test(sender, Min, max) = True Then
            Dim D As Single
            Dim correctValue As Single

            D = Convert.ToSingle(sender.text)
            correctValue = D
            If correctValue <> OldValue Then
                sender.backcolor = Color_Data_Changed
            Else
                sender.backcolor = Color.White
            End If
        End If

        sender.Enabled = True
        sender.Focus()
    End Sub

    ''' <summary>
    ''' Range check with inclusive bounds. The box turns black on white when valid and red on yellow
    ''' when invalid, and lblErrMessage and LbLNext show the error. Any failure disables the inputs.
    ''' Unexpected exceptions are swallowed.
    ''' </summary>
    Private Function txt_Test(ByVal txtBox As TextBox, _
                              ByVal min As Single, _
                              ByVal max As Single) As Boolean
        Dim iValue, MyValue As Single
        Try
            ' Saves the current LbLNext text, unless it is already an error message, so that it
            ' can be restored once the value becomes valid.
            If LbLNext.Text <> CommonMessages.csInvalid_Data And _
            LbLNext.Text.IndexOf(CommonMessages.csValue_out_of_range + " [") < 0 Then
                LbLNext_Text = LbLNext.Text
            End If

            If IsNumeric2(txtBox.Text) Then
                Try
                    iValue = Convert.ToSingle(txtBox.Text)
                Catch ex As Exception
                    txtBox.ForeColor = System.Drawing.Color.Red
                    lblErrMessage.Visible = True
                    lblErrMessage.Text = CommonMessages.csInvalid_Data
                    LbLNext.Visible = True
                    LbLNext.Text = CommonMessages.csInvalid_Data
                    txtBox.BackColor = System.Drawing.Color.Yellow
                    Do_txt_enabled(False)
                    Return False
                End Try

                MyValue = Convert.ToSingle(iValue)

                If min <= MyValue And MyValue <= max Then
                    txtBox.ForeColor = System.Drawing.Color.Black
                    txtBox.BackColor = System.Drawing.Color.White
                    lblErrMessage.Text = ""
                    lblErrMessage.Visible = False
                    If CurStep = 2 Then LbLNext.Text = cNext2
                    ' Inputs are not re-enabled after the user has clicked to save to the library.
                    If Flag_User_Clicked_save_Lib = False Then
                        Do_txt_enabled(True)
                    End If
                    If LbLNext_Text <> "" Then
                        LbLNext.Text = LbLNext_Text
                        LbLNext_Text = ""
                    End If
                    Return True
                Else
                    lblErrMessage.Visible = True
                    txtBox.ForeColor = System.Drawing.Color.Red
                    txtBox.BackColor = System.Drawing.Color.Yellow
                    ' The message shows the bounds, e.g. min 3 and max 500 give "[3, 500 ]".
                    lblErrMessage.Text = CommonMessages.csValue_out_of_range + " [" & min & ", " & max & " ]"
                    LbLNext.Text = CommonMessages.csValue_out_of_range + " [" & min & ", " & max & " ]"
                    LbLNext.Visible = True
                    Do_txt_enabled(False)
                    ' Values above 1,000,000 are integer-divided by 10 in place, e.g. 12345678
                    ' becomes 1234567. Setting Text raises the box's TextChanged event again.
                    If MyValue > 1000000.0# Then txtBox.Text = MyValue \ 10

                    Return False
                End If
            Else
                txtBox.ForeColor = System.Drawing.Color.Red
                lblErrMessage.Visible = True
                lblErrMessage.Text = CommonMessages.csInvalid_Data
                LbLNext.Visible = True
                LbLNext.Text = CommonMessages.csInvalid_Data
                txtBox.BackColor = System.Drawing.Color.Yellow
                Do_txt_enabled(False)
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Step 5 always forces the input controls off, whatever FT2 is.
    ''' </summary>
    Public Sub Do_txt_enabled(ByVal FT2 As Boolean)
        Dim FT As Boolean
        FT = FT2

        If CurStep = 5 Then
            FT = False
        End If

        txtCalib_Name.Enabled = FT
        txtLoadCellsCapacity.Enabled = FT
        txtMaximumLoad.Enabled = FT

        Cbx_Unit.Enabled = FT
        CbxLoadCellmV_V.Enabled = FT
        CbxResolution.Enabled = FT
        txtZeroBalance_REAL.Enabled = FT
        txtLoadCellmV_V_REAL.Enabled = FT

        ' Without the correct parameter-lock password, the navigation buttons stay enabled
        ' regardless of FT. With it, they follow FT, and only while a fast digital calibration is
        ' not running. Back is then enabled unless Flag_End_CALIb_NoExit is set.
        If Flag_PARAM_LOCK_CORRECT_PW = False Then
            btnBack.Enabled = True
            btnCancel.Enabled = True

            ChkSave2Library.Enabled = True
            btnLibrary.Enabled = True
            btnNext.Enabled = True
        Else
            If Flag_Fast_dig_calibInProcess = False Then
                If Flag_End_CALIb_NoExit = False Then
                    btnBack.Enabled = True
                End If

                ChkSave2Library.Enabled = FT
                btnLibrary.Enabled = FT
                btnNext.Enabled = FT
                btnCancel.Enabled = FT
            End If
        End If

        ChkFast_digital_calibration.Enabled = FT
    End Sub
End Class
