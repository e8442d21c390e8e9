' Reads and writes a controller board's settings over a serial link for a calibration form. The
' centre is the board serial number, kept as up to four numbers in parameters from 966 upward.
' Get_Serial_Number builds the R/W command tables, reads those parameters into
' ParamLockPW.iCalib_SerialNumber and shows them as text. Save_SerialNumber turns the text box
' back into that array and writes it entry by entry. Read_LCIC_WIM2 and the Write_LCIC_WIM_4/442
' pair do single-parameter reads and two-step writes through Get_Response_From_LCIC, and
' Exit_From_XXX_mode recovers when the board answers from a running mode. The Read_Calib_Parameter
' helpers check a reply against limits, falling back to a default and raising a not-calibrated
' flag.
Imports VELNERIO.COMMON
Imports VELNERIO.GlobalConsts
Imports System.IO
Imports System.Threading

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region
    ''' <summary>
    ''' Maps a resolution step to a display format with as many decimals as the step has. Case
    ''' matching is exact Single equality, so 0.02F gives "0.00", while a step that is not listed,
    ''' such as 0.25 or 1, drops to "0".
    ''' </summary>
    Function Get_Resolution_Format(ByVal res As Single) As String
        Select Case res
            Case 0.0001F, 0.0002F, 0.0005F 'I expect any such resolution..
                Return "0.0000"
            Case 0.001F, 0.002F, 0.005F
                Return "0.000"
            Case 0.01F, 0.02F, 0.05F
                Return "0.00"
            Case 0.1F, 0.2F, 0.5F
                Return "0.0"
            Case Else
                Return "0"
        End Select
    End Function



    ''' <summary>
    ''' Fills five read and write commands for parameters 966 to 970. For example, index 2 gives
    ''' "R968" &amp; vbCr and "W968" &amp; vbCr. This must run before Save_SerialNumber, which reads
    ''' the W table; Get_Serial_Number calls it first.
    ''' </summary>
    Public Sub Init_SerialNumber_R_Command()
        Dim iCh As Integer = -1
        For iCh = 0 To 4
            ParamLockPW.iCalib_SerialNumberR(iCh) = "R" & CStr(966 + iCh) & vbCr
            ParamLockPW.iCalib_SerialNumberW(iCh) = "W" & CStr(966 + iCh) & vbCr
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the serial text from the stored numbers, converting each with
    ''' Get_3_Chars_From_Int32 and appending the result in order.
    ''' </summary>
    Private Function Get_SerialNumber_From_Int32_Array() As String
        Dim SerialNumber As String = "" : Dim i As Integer
        For i = 0 To 3
            ' A zero entry ends the serial, so entries after the first zero are ignored, and a
            ' zero first entry gives an empty string.
            If ParamLockPW.iCalib_SerialNumber(i) = 0 Then Return SerialNumber
            SerialNumber &= Get_3_Chars_From_Int32(CInt(ParamLockPW.iCalib_SerialNumber(i)))
        Next
        Return SerialNumber
    End Function

    ''' <summary>
    ''' Splits the serial text into groups of three characters, one stored number per group, and
    ''' writes a zero after the last group as a terminator. At most 12 characters are used, and the
    ''' rest is dropped.
    ''' </summary>
    Private Sub Get_Int32_Array_From_SerialNumber(ByVal SerialNumber As String)
        Dim iLength As Integer = SerialNumber.Length
        If iLength > 12 Then iLength = 12
        ' Trace for "ABCDEFG": iLength 7, N 2, k 1. Entries 0 and 1 come from "ABC" and "DEF",
        ' entry 2 comes from the leftover "G", and entry 3 is set to 0.
        Dim k As Integer = iLength Mod 3
        Dim s As String
        Dim N As Integer = iLength \ 3 : Dim i As Integer
        For i = 0 To N - 1
            s = SerialNumber.Substring(3 * i, 3)
            ParamLockPW.iCalib_SerialNumber(i) = Get_Int32_From_3_Chars(s)
        Next
        i = N
        If k > 0 Then
            s = SerialNumber.Substring(iLength - k)
            ParamLockPW.iCalib_SerialNumber(i) = Get_Int32_From_3_Chars(s)
            ' With a partial group the terminator goes one slot further on, at N + 1. For 10
            ' characters, entries 0 to 3 are filled and index 4 gets the zero.
            ParamLockPW.iCalib_SerialNumber(N + 1) = 0
        Else
            ' With an exact multiple of three the terminator sits right after the full groups. For
            ' 12 characters this is index 4, the fifth slot.
            ParamLockPW.iCalib_SerialNumber(N) = 0
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the serial-number group and its button, and places the group at the left edge
    ''' of GrCurrentReading, vertically centred in the gap below it.
    ''' </summary>
    Private Sub Init_Board_For_Seral_number(ByVal FT As Boolean)
        Me.Gr_SerialNumber.Visible = FT
        Me.btnSerialNumber.Enabled = FT
        ' YY is the free space left in the gap after the group's own height. Example: readings at
        ' top 10 with height 100, parameters at top 200 and a group height of 40 give YY = 50, so
        ' the group's Top is 110 + 25 = 135.
        Dim YY As Single = Me.GrBoxParameters.Top - Me.GrCurrentReading.Top - Me.GrCurrentReading.Height - Me.Gr_SerialNumber.Height
        Me.Gr_SerialNumber.Top = CInt(Me.GrCurrentReading.Top + Me.GrCurrentReading.Height + 0.5 * YY)
        Me.Gr_SerialNumber.Left = Me.GrCurrentReading.Left
        Me.Gr_SerialNumber.BringToFront()

        ' A label starting with five underscores means the board holds no serial. The text box is
        ' then prefilled from the calibration name, cut to ciFlag_StartZeroNLSAStatus characters,
        ' and marked yellow.
        If Me.LbLSerialNumberD.Text.Length > 4 AndAlso Me.LbLSerialNumberD.Text.Substring(0, 5) = "_____" Then '26.02.2014
            Dim iMaxLength As Integer = txtCalib_Name.Text.Length
            If iMaxLength > ciFlag_StartZeroNLSAStatus Then iMaxLength = ciFlag_StartZeroNLSAStatus
            Me.txtSerialNumber.Text = txtCalib_Name.Text.Substring(0, iMaxLength)
            Me.txtSerialNumber.BackColor = Color.Yellow
        Else
            Me.txtSerialNumber.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Does no board I/O itself. It only raises Save_SerialNumber_Flag and disables the button so
    ''' the request cannot be made twice.
    ''' </summary>
    Private Sub btnSerialNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSerialNumber.Click
        Save_SerialNumber_Flag = True
        Me.btnSerialNumber.Enabled = False
    End Sub

    ''' <summary>
    ''' Converts the text box into ParamLockPW.iCalib_SerialNumber, then writes each nonzero entry
    ''' with its W command. Parameter index i goes with 966 + i.
    ''' </summary>
    Private Sub Save_SerialNumber()
        Get_Int32_Array_From_SerialNumber(Me.txtSerialNumber.Text)
        Dim i As Integer = 0 : Dim sSerialNumber As String
        ' Stops at the first zero entry or after index 3. The box turns green after each
        ' successful entry write.
        Do While ParamLockPW.iCalib_SerialNumber(i) <> 0 And i <= 3
            Write_LCIC_WIM_6(ParamLockPW.iCalib_SerialNumberW(i) & ParamLockPW.iCalib_SerialNumber(i).ToString("0") & vbCr, CStr(966 + i), Me.LBLWork, "0", sSerialNumber, Me.ProgressBar1)
            Me.txtSerialNumber.BackColor = Color.Green
            i += 1
        Loop
        ' One more write sends the slot where the loop stopped. For a serial shorter than 12
        ' characters, that slot is the zero terminator set by Get_Int32_Array_From_SerialNumber.
        Write_LCIC_WIM_6(ParamLockPW.iCalib_SerialNumberW(i) & ParamLockPW.iCalib_SerialNumber(i).ToString("0") & vbCr, CStr(966 + i), Me.LBLWork, "0", sSerialNumber, Me.ProgressBar1)
        Me.txtSerialNumber.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Reads parameters 966 upward until the board returns 0 or four have been read. It then
    ''' rebuilds the serial text and records it as both the old and the new value.
    ''' </summary>
    Private Sub Get_Serial_Number()
        Init_SerialNumber_R_Command()
        Dim sResponse As String
        Dim ff As String = "1"
        Dim k As Integer = 0
        Dim y As Double
        ' ff starts as "1" so the first read always happens. After that, the loop continues only
        ' while the last stored reply is nonzero.
        Do While ff <> 0 And k <= 3
            Me.Read_LCIC_WIM3(ParamLockPW.iCalib_SerialNumberR(k), CStr(966 + k), Me.LBLWork, "0", sResponse)
            ff = sResponse
            ' A non-numeric reply is replaced by the fixed value 6250335, which is then stored in
            ' place of the reply.
            If GlobalConsts.IsNumeric2(sResponse) Then
                y = CDbl(sResponse)
            Else
                y = 6250335.0
            End If
            ' Values above 2^24 - 1 (16777215) in magnitude are rejected and stored as the same
            ' fixed value 6250335.
            If Math.Abs(y) > CDbl(2 ^ 24 - 1) Then 'bad serial number
                ParamLockPW.iCalib_SerialNumber(k) = 6250335
            Else
                If GlobalConsts.IsNumeric2(ff) Then ff = CStr(y) Else ff = CStr(6250335)
                ParamLockPW.iCalib_SerialNumber(k) = CLng(ff)
            End If
            k += 1
            ' Each read advances the progress bar on zast2 by 5.
            Add_Step_Show_ProgrBar(GlobalConsts.zast2, 5)
        Loop

        ' The text is shown both in the editable box and in the label that
        ' Init_Board_For_Seral_number checks for the five-underscore prefix.
        Me.txtSerialNumber.Text = Get_SerialNumber_From_Int32_Array()
        Me.LbLSerialNumberD.Text = Me.txtSerialNumber.Text
        Dim L As Byte = CByte(Me.LbLSerialNumberD.Text.Length)
        ' The length test guards Substring(0, 5), which would throw on text shorter than five
        ' characters.
        If L > 4 Then
            If Me.LbLSerialNumberD.Text.Substring(0, 5) = "_____" Then ' 26.02.2014
                ' The password timeout is refreshed before and after the modal box, so the time a
                ' user spends reading it does not count against the lock.
                ParamLockPW.Update_PW_Timeout()
                System.Windows.Forms.MessageBox.Show("Controller Serial Number is not set.", CommonMessages.cAttention & " for VELLENO staff!", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ParamLockPW.Update_PW_Timeout()
            End If
        End If
        ' Setting New and Old to the same text means no serial change is pending right after a
        ' read.
        Me.sCur_Board_Serial_Number_New = Me.txtSerialNumber.Text
        Me.sCur_Board_Serial_Number_Old = Me.txtSerialNumber.Text
    End Sub

    ''' <summary>
    ''' Returns True only when the serial-number file exists and its first line matches a fixed
    ''' marker text. On a match, it also copies the file into the parent folder if no copy is there
    ''' yet.
    ''' </summary>
    Private Function Set_Serial_Number() As Boolean
        Dim sPathFileName As String = csSerial_Number_txt
        Dim FileNum As Integer = FreeFile()
        If File.Exists(sPathFileName) Then
            Try
                FileOpen(FileNum, sPathFileName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Dim ff As String = LineInput(FileNum)
                If ff = "Dana from VELLENO" Then
                    FileClose(FileNum)
                    ' sUp1_PathFileName is left holding the parent-folder path for use after a
                    ' successful check.
                    sUp1_PathFileName = "..\" & sPathFileName
                    If Not File.Exists(sUp1_PathFileName) Then FileCopy(sPathFileName, sUp1_PathFileName)
                    Return True
                Else
                    FileClose(FileNum)
                    Return False
                End If
            Catch ex As Exception
                FileClose(FileNum)
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The digits between the command letter and the first vbCr are the parameter number, e.g.
    ''' "R966" &amp; vbCr gives "966" and L = 3; numbers below 10 use L = 1. A good reply starts
    ''' with that number, one separator character, the value and a vbCr: "966 123" &amp; vbCr gives
    ''' "123".
    ''' </summary>
    Private Sub Read_LCIC_WIM2(ByVal R_command As String, ByRef txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String, ByVal defaultValue As String)
        '20130916 sResponse == 2 estendable digits!!
        Dim iLenR As Integer
        Dim iCount As Integer
        Dim TheChar As String
        ' TheChar holds the parameter number between the command letter and the first vbCr.
        Dim iR As Integer = R_command.IndexOf(vbCr)
        If iR >= 0 Then TheChar = R_command.Substring(1, iR - 1)
        Dim L As Integer
        ' For numbers of 10 or more, L becomes the digit count, overwriting the preceding 2.
        If CInt(TheChar) >= 10 Then
            L = 2
            L = TheChar.Length
        Else
            L = 1
        End If
        Do While True
            sResponse = ""
            ' Each try asks for 25 + L characters. If Get_Response_From_LCIC reports failure, the
            ' method leaves at once without a message, and sResponse is left as that call set it.
            If Get_Response_From_LCIC(R_command, 25 + L, sResponse) Then
                iLenR = sResponse.Length
                ' The reply must echo the requested parameter number. Any other reply counts as a
                ' miss and is retried.
                If sResponse.Substring(0, L) = TheChar Then
                    Dim ind2 As Integer = sResponse.LastIndexOf(vbCr)
                    Dim response As String = sResponse.Substring(L + 1, ind2 - 1 - L)
                    sResponse = response
                    ' The board sends "." as the decimal point. It is swapped for the local symbol
                    ' so that Convert.ToSingle, which follows the current culture, parses it.
                    If sResponse.IndexOf(".") > 0 Then
                        If GlobalConsts.DecSym <> "." Then sResponse = sResponse.Replace(".", GlobalConsts.DecSym)
                    End If
                    txtControl.BackColor = Color.White
                    Try
                        txtControl.Text = Convert.ToSingle(sResponse).ToString(sResponseFormat)
                        txtControl.ForeColor = Color.Black
                        txtControl.BackColor = Color.White
                    Catch ex As Exception
                        txtControl.Text = defaultValue
                        txtControl.ForeColor = Color.Red
                        txtControl.BackColor = Color.Yellow
                    End Try
                    Exit Do
                Else
                    ' Waits 200 ms between misses and pumps UI messages so the form stays
                    ' responsive.
                    Thread.Sleep(200)
                    Application.DoEvents() : iCount += 1
                End If
            Else
                Exit Do
            End If
            ' After 10 misses, the code assumes the board may be busy in a running mode. It tries
            ' to leave Wim-mode, then Cow-mode.
            If iCount >= 10 Then
                Select Case Me.Exit_From_XXX_mode(sResponse, "Wim-mode")
                    ' A result of 1 retries the read. iCount is not reset, so every later miss
                    ' triggers another exit attempt at once.
                    Case 1
                        Continue Do
                    ' A result of 0 means the user declined to exit. The VB End statement then
                    ' terminates the whole application.
                    Case 0
                        End
                    Case Else
                End Select

                Select Case Me.Exit_From_XXX_mode(sResponse, "Cow-mode")
                    Case 1
                        Continue Do
                    Case 0
                        End
                    Case Else
                End Select
                ' When neither mode was found (result 3), an error box is shown and the read is
                ' abandoned.
                ParamLockPW.Update_PW_Timeout()
                System.Windows.Forms.MessageBox.Show(CommonMessages.sErrorReading, CommonMessages.sError, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
                ParamLockPW.Update_PW_Timeout()
                Exit Sub
            End If
        Loop
    End Sub


    ''' <summary>
    ''' Writes one parameter in two steps. First it sends the whole W_command and expects an echo of
    ''' the parameter number; then it sends ValueAsNumber followed by vbCr. The reply ends up in
    ''' sResponse as the echo, a vbCr and the second reply.
    ''' </summary>
    Private Sub Write_LCIC_WIM_4(ByVal W_command As String, ByVal ValueAsNumber As String, ByVal sResponseFormat As String, ByRef sResponse As String)

        Dim ind As Integer
        Dim iCounter As Integer = 0
        ' Any exception ends the method silently, leaving sResponse as last set.
        Try
            ind = W_command.IndexOf(vbCr)
            Dim ByteLSB As String
            Dim TheChar As String
            Dim W_Command_4bytes As String
            If ind >= 1 Then
                TheChar = W_command.Substring(1, ind - 1)
                W_Command_4bytes = W_command
                ByteLSB = ValueAsNumber & vbCr
                ' The value is sent with "." as the decimal point whatever the local symbol is,
                ' mirroring the conversion in Read_LCIC_WIM2.
                If GlobalConsts.DecSym <> "." Then ByteLSB = ByteLSB.Replace(GlobalConsts.DecSym, ".")

            End If
            ' Each exchange expects one character more than the full command string.
            Dim iCount_8 As Integer = W_command.Length + 1
            Do While True
                ' The first reply is cut at its first vbCr. A reply with no vbCr is requested
                ' again, up to five attempts.
                If Me.Get_Response_From_LCIC(W_Command_4bytes, iCount_8, sResponse) Then
                    ind = sResponse.IndexOf(vbCr)
                    If ind >= 1 Then
                        sResponse = sResponse.Substring(0, ind)
                    Else
                        iCounter += 1
                        If iCounter < 5 Then
                            Continue Do
                        Else

                        End If
                    End If
                    ' When the echo equals the parameter number, the echo replaces the command
                    ' text used in the combined reply below.
                    If sResponse = TheChar Then
                        W_Command_4bytes = sResponse
                    Else

                    End If
                Else

                End If
                Exit Do
            Loop
            If Me.Get_Response_From_LCIC(ByteLSB, iCount_8, sResponse) Then

            Else

            End If
            ' Example: W_command "W966" & vbCr with an echo of "966" gives "966" & vbCr followed
            ' by the second reply.
            sResponse = W_Command_4bytes & vbCr & sResponse

            Dim sResponse1 As String
            sResponse1 = sResponse
            Dim i2 As Integer
            Dim ifReadmax As Integer
            sResponse1 = sResponse
            ifReadmax = sResponse.Length
            i2 = TheChar.Length
            If sResponse.Substring(0, i2) = TheChar Then
                i2 = sResponse1.IndexOf("OK")
                If i2 > 2 Then
                    sResponse1 = sResponse1.Substring(2, i2 - 3)
                Else

                End If
            Else

            End If

            ' The progress bar moves 10 steps only if that does not pass its Maximum.
            If Me.ProgressBar1.Value + 10 <= Me.ProgressBar1.Maximum Then _
                    Me.ProgressBar1.Value += 10
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Does the same two-step write as Write_LCIC_WIM_4, but the command and value arrive in one
    ''' string. Everything up to and including the first vbCr is the command, and the rest is the
    ''' value. For example, "W966" &amp; vbCr &amp; "123" &amp; vbCr is sent as "W966" &amp; vbCr
    ''' and then "123" &amp; vbCr.
    ''' </summary>
    Private Sub Write_LCIC_WIM_442(ByVal W_command As String, ByVal ValueAsNumber As String, ByVal sResponseFormat As String, ByRef sResponse As String)

        Dim ind As Integer
        Dim iCounter As Integer = 0
        Try
            ind = W_command.IndexOf(vbCr)
            Dim ByteLSB As String
            Dim TheChar As String
            Dim W_Command_4bytes As String
            If ind >= 1 Then
                TheChar = W_command.Substring(1, ind - 1)
                W_Command_4bytes = W_command.Substring(0, ind + 1)
                ByteLSB = W_command.Substring(ind + 1)
                If GlobalConsts.DecSym <> "." Then ByteLSB = ByteLSB.Replace(GlobalConsts.DecSym, ".")

            End If
            ' The expected length is based on the whole packed string, value included.
            Dim iCount_8 As Integer = W_command.Length + 1
            Do While True
                If Me.Get_Response_From_LCIC(W_Command_4bytes, iCount_8, sResponse) Then
                    ind = sResponse.IndexOf(vbCr)
                    If ind >= 1 Then
                        sResponse = sResponse.Substring(0, ind)
                    Else
                        iCounter += 1
                        If iCounter < 5 Then
                            Continue Do
                        Else

                        End If
                    End If
                    If sResponse = TheChar Then
                        W_Command_4bytes = sResponse
                    Else

                    End If
                Else

                End If
                Exit Do
            Loop
            If Me.Get_Response_From_LCIC(ByteLSB, iCount_8, sResponse) Then

            Else

            End If
            sResponse = W_Command_4bytes & vbCr & sResponse

            Dim sResponse1 As String
            sResponse1 = sResponse
            Dim i2 As Integer
            Dim ifReadmax As Integer
            sResponse1 = sResponse
            ifReadmax = sResponse.Length
            i2 = TheChar.Length
            If sResponse.Substring(0, i2) = TheChar Then
                i2 = sResponse1.IndexOf("OK")
                If i2 > 2 Then
                    sResponse1 = sResponse1.Substring(2, i2 - 3)
                Else

                End If
            Else

            End If

            If Me.ProgressBar1.Value + 10 <= Me.ProgressBar1.Maximum Then _
                    Me.ProgressBar1.Value += 10
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both this and CloseSerial_number write parameter 965 through Write_LCIC_WIM_4, each with its
    ''' own fixed value. The board's reply in s is discarded.
    ''' </summary>
    Private Function OpenSerial_number() As Boolean
        Dim s As String
        Me.Write_LCIC_WIM_4("W965" & vbCr, "4803923", "0", s)
    End Function

    Private Function CloseSerial_number() As Boolean
        Dim s As String
        Me.Write_LCIC_WIM_4("W965" & vbCr, "12345", "0", s)
    End Function

    ''' <summary>
    ''' Uses the numeric reply both as a range check and as the index of the combo item to select.
    ''' fCurrentValue then takes the selected item's text, so the value returned is the list entry,
    ''' not the raw number.
    ''' </summary>
    Private Sub Read_Calib_Parameter_Combo(ByVal sResponse As String, ByRef Board_not_calibrated_Flag As Boolean, ByVal fMinLimit As Single, ByVal fMaxLimit As Single, ByVal fDefaultValue As Single, ByRef fCurrentValue As Single, ByRef Combo As ComboBox)
        If GlobalConsts.IsNumeric2(sResponse) Then
            Try
                fCurrentValue = CSng(sResponse)
                If fMinLimit <= fCurrentValue And fCurrentValue <= fMaxLimit Then
                    ' Example: reply "2" within limits 0 to 5 selects Items(2), and fCurrentValue
                    ' becomes that item's value.
                    Combo.Text = Combo.Items.Item(CInt(sResponse))
                    fCurrentValue = CSng(Combo.Text)
                Else
                    ' An out-of-range value selects the first item, keeps the default value and
                    ' marks the board as not calibrated.
                    Combo.Text = Combo.Items.Item(0)
                    Board_not_calibrated_Flag = True

                    fCurrentValue = fDefaultValue

                End If
            Catch ex As Exception
                ' Only an overflow, recognised by its message text, is handled by resetting to the
                ' default. Other exceptions leave the combo and fCurrentValue as they were at that
                ' point.
                If ex.Message = "Arithmetic operation resulted in an overflow." Then
                    Combo.Text = Combo.Items.Item(0)
                    Combo.BackColor = Color.Yellow
                    Combo.ForeColor = Color.Red
                    fCurrentValue = fDefaultValue

                    Board_not_calibrated_Flag = True
                End If
            End Try
        Else
            Combo.Text = Combo.Items.Item(0)
            Board_not_calibrated_Flag = True
            fCurrentValue = fDefaultValue
        End If

    End Sub

#Region " Read_Calib_Parameter_TextBox  "

    ''' <summary>
    ''' Checks a numeric reply against fMinLimit..fMaxLimit. A failure of any kind (non-numeric, out
    ''' of range or unparsable) sets the default value and raises Board_not_calibrated_Flag.
    ''' </summary>
    Private Sub Read_Calib_Parameter_TextBox(ByVal sResponse As String, ByRef Board_not_calibrated_Flag As Boolean, ByVal fMinLimit As Single, ByVal fMaxLimit As Single, ByVal fDefaultValue As Single, ByRef fCurrentValue As Single, ByRef Text_Box As Control, ByVal CurFormat As String)
        If GlobalConsts.IsNumeric2(sResponse) Then
            Try
                fCurrentValue = Convert.ToSingle(sResponse)
                If fMinLimit <= fCurrentValue And fCurrentValue <= fMaxLimit Then
                Else
                    Board_not_calibrated_Flag = True
                    fCurrentValue = fDefaultValue
                End If
            Catch ex As Exception

                fCurrentValue = fDefaultValue

                Board_not_calibrated_Flag = True
            End Try
        Else
            Board_not_calibrated_Flag = True
            fCurrentValue = fDefaultValue
        End If
        ' Formatting and parsing back rounds the stored value to what is displayed. For example,
        ' 1.23456 with "0.00" shows "1.23", and fCurrentValue becomes 1.23.
        Text_Box.Text = (fCurrentValue).ToString(CurFormat)
        fCurrentValue = CSng(Text_Box.Text)
    End Sub

#End Region

    ''' <summary>
    ''' Returns 3 when Card_Response does not contain the first seven characters of the mode name
    ''' (e.g. "Wim-mod"). It returns 1 after a confirmed exit, 0 when the user declines, and -1
    ''' after five failed exit attempts.
    ''' </summary>
    Private Function Exit_From_XXX_mode(ByVal Card_Response As String, ByVal XXX_mode As String) As Integer
        Dim s, s2 As String
        Dim i As Integer
        Dim iDelay_between_commands As Integer = 800
        Dim iDelay_RepeatRead_from_Board As Integer = 200
        Dim iDelay_Must_do_in_beep As Integer = 1500
        Dim iDelay_Exit_8_command As Integer = 150
        Dim i8 As Integer
        Dim iNRX As Integer
        Dim sm As String = XXX_mode.Substring(0, 7)
        Dim sYes0 As String
        ' The last line of the prompt depends on iEnd1_or_Ignore0, which decides whether the user
        ' is told that No ends the program or is ignored.
        If iEnd1_or_Ignore0 = 1 Then
            sYes0 = CommonMessages.sClickNotoEnd1
        Else
            sYes0 = CommonMessages.sClickNotoIgnore0
        End If

        ' Sets the beep wait per mode and, for some modes, clears the extra reminder line used in
        ' the prompt.
        Select Case XXX_mode
            Case "Cow-mode"
                iDelay_Must_do_in_beep = 6000 - 3700
                CommonMessages.sMake_sure_input1 = ""
            Case "Wim-mode"
                iDelay_Must_do_in_beep = 6000
            Case "CW-mode"
                iDelay_Must_do_in_beep = 6000
            Case "CHW-mode"
                CommonMessages.sMake_sure_input1 = ""
                iDelay_Must_do_in_beep = 6000
            Case "CAW-mode"
                CommonMessages.sMake_sure_input1 = ""
                iDelay_Must_do_in_beep = 6000
            Case "Fill-mode"
                iDelay_Must_do_in_beep = ciReadAfterSave_Max
            Case "Liw-mode"
                iDelay_Must_do_in_beep = ciReadAfterSave_Max
            Case "Catch-mode", "Sort-mode"
                CommonMessages.sMake_sure_input1 = ""
                iDelay_Must_do_in_beep = 6000
            Case "FLW-mode"
                CommonMessages.sMake_sure_input1 = ""
                iDelay_Must_do_in_beep = 6000
        End Select
        iDelay_Exit_8_command = 0.1 * iDelay_Must_do_in_beep
        If Card_Response.IndexOf(sm) > -1 Then
            If XXX_mode <> "Wim-mode" And XXX_mode <> "Liw-mode" Then _
                CommonMessages.sMake_sure_input1 = ""

            ' After one accepted exit, Flag_AutoExit_From_Mode stays True here, so later calls
            ' treat the answer as Yes (6) without asking.
            If Flag_AutoExit_From_Mode = False Then
                ParamLockPW.Update_PW_Timeout()
                s = CommonMessages.BoardIsBusyIn & vbCrLf 'Like in XR5000 1.9 Operator Manual
                s &= CommonMessages.DoUwantToExitFrom & vbCrLf
                ' "XXXXX" in the message template is replaced with the mode name.
                s = s.Replace("XXXXX", XXX_mode)
                s &= CommonMessages.sMake_sure_input1 & vbCrLf
                s &= sYes0 'Yes0 or No1
                i = MessageBox.Show(s, CommonMessages.cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) 'Yes=6
                ParamLockPW.Update_PW_Timeout()
            Else
                i = 6
            End If

            Me.Refresh()

            If i = 6 Then
                Try

                    Flag_AutoExit_From_Mode = True
                    Me.Refresh()
                    GlobalConsts.F_SEL_PRT.Refresh()

                    ' Sends "xx" up to five times, waiting 800 ms before each read. Any reply
                    ' containing "Exit from", "ms=" or "x" & vbCr counts as leaving the mode; the
                    ' code then waits another 1200 ms before carrying on.
                    Dim m_Repeat As Integer = 0
                    i8 = 0
                    Do
                        m_Repeat += 1
                        If m_Repeat > 5 Then Return -1
                        GlobalConsts.m_CommPort.WriteCOM("xx")
                        ' While a weight reading is active, a wait message and a progress bar at
                        ' 80 of 100 are shown during the exit.
                        If Me.A2D_WGT_Flag = True Then
                            Me.lblErrMessage.Text = CommonMessages.WaitPlease_
                            Me.lblErrMessage.Visible = True
                            Me.ProgressBar1.Value = 80
                            Me.ProgressBar1.Maximum = 100
                            Me.ProgressBar1.Visible = True
                            Me.Refresh() '25.11.2013
                        End If

                        GlobalConsts.Delay(iDelay_between_commands)
                        iNRX = GlobalConsts.m_CommPort.ReadCOM(50)
                        GlobalConsts.Delay(150)
                        If iNRX > 0 Then
                            s2 = GlobalConsts.m_CommPort.InputStreamString
                            If s2.IndexOf("Exit from") >= 0 Or s2.IndexOf("ms=") >= 0 Or s2.IndexOf("x" & vbCr) >= 0 Then
                                GlobalConsts.Delay(1200)

                                Me.lblErrMessage.Text = ""
                                Me.lblErrMessage.Visible = False
                                Me.ProgressBar1.Visible = False
                            Else
                                GlobalConsts.Delay(iDelay_RepeatRead_from_Board)
                                Continue Do
                            End If
                            Exit Do
                        Else
                            GlobalConsts.Delay(iDelay_RepeatRead_from_Board)
                        End If

                    Loop
                Catch exs As Exception
                    ' On a port error, the port is closed and reopened at 115200 baud, 8 data
                    ' bits, no parity and 1 stop bit with a 4096 buffer. A single "x" is then
                    ' retried up to five times.
                    GlobalConsts.m_CommPort.Close()
                    GlobalConsts.m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                    Do
                        i8 += 1
                        If i8 > 5 Then Return -1
                        GlobalConsts.m_CommPort.WriteCOM("x")
                        GlobalConsts.Delay(iDelay_between_commands)
                        Try
                            iNRX = GlobalConsts.m_CommPort.ReadCOM(50)
                        Catch ex As Exception
                            GlobalConsts.DoStop()
                        End Try
                        If iNRX > 0 Then
                            s2 = GlobalConsts.m_CommPort.InputStreamString
                            ' This path accepts only "Exit from" or "ms=" as proof of exit, and
                            ' returns 1 directly.
                            If s2.IndexOf("Exit from") >= 0 Or s2.IndexOf("ms=") >= 0 Then
                                Me.lblErrMessage.Text = ""
                                Me.lblErrMessage.Visible = False
                                Me.ProgressBar1.Visible = False
                                Return 1

                            Else
                                If Me.ProgressBar1.Value + 10 < Me.ProgressBar1.Maximum Then Me.ProgressBar1.Value += 10
                                GlobalConsts.Delay(iDelay_RepeatRead_from_Board)
                            End If
                        Else
                            If Me.ProgressBar1.Value + 10 < Me.ProgressBar1.Maximum Then Me.ProgressBar1.Value += 10
                            GlobalConsts.Delay(iDelay_RepeatRead_from_Board)
                        End If
                    Loop
                End Try
                GlobalConsts.F_SEL_PRT.Refresh()
                Return 1
            Else
                ' On No, the current port settings are saved before returning 0, which
                ' Read_LCIC_WIM2 answers by ending the program.
                GlobalConsts.F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                Return 0
            End If

        Else
            Return 3
        End If

    End Function

    ''' <summary>
    ''' Scans the checked entries of clstPorts. Each one that is available and answers as a
    ''' controller port marks a modem as found and raises the count. Ports are numbered from 1, so
    ''' list index 0 is port 1.
    ''' </summary>
    Private Sub CheckModemsClick()
        Dim ic As Integer = 0
        For ic = 0 To GlobalConsts.RealNumberOfPorts - 1
            If Me.clstPorts.GetItemChecked(ic) Then
                If IsPortAvailable(ic + 1) Then
                    If Is_LCIC_Port(ic + 1) Then
                        GlobalConsts.m_IsModemFound = True
                        ' When several checked ports qualify, the last one in list order is kept.
                        GlobalConsts.m_ModemPort = ic + 1
                        GlobalConsts.m_ModemPortNumber += 1
                    Else
                    End If
                End If
            End If
        Next
        ' The port label reads " (" plus Driver_TYPE and the port number plus ")".
        If GlobalConsts.m_IsModemFound Then _
                    GlobalConsts.PortNumber = " (" & GlobalConsts.Driver_TYPE & GlobalConsts.m_ModemPort.ToString & ")"
    End Sub
    ''' <summary>
    ''' Advances the progress bar on the form given by name, clamping at Maximum. Forms other than
    ''' zast2 and Master_M_Form are ignored.
    ''' </summary>
    Private Sub Add_Step_Show_ProgrBar(ByVal frm As Form, ByVal add_x As Integer)
        Dim sName As String = frm.Name
        Select Case sName
            Case zast2.Name
                With zast2
                    ' On zast2, overshooting fills the bar and hides it. Example: value 98,
                    ' Maximum 100 and add_x 5 set the value to 100 and hide the bar.
                    If .ProgressBar1.Value + add_x > .ProgressBar1.Maximum Then
                        .ProgressBar1.Value = .ProgressBar1.Maximum
                        .ProgressBar1.Visible = False
                    Else
                        .ProgressBar1.Value += add_x
                    End If

                End With

                ' The port-selection form's bar advances by the same step and is clamped but stays
                ' visible.
                If GlobalConsts.F_SEL_PRT.ProgressBar1.Value + add_x > GlobalConsts.F_SEL_PRT.ProgressBar1.Maximum Then _
                    GlobalConsts.F_SEL_PRT.ProgressBar1.Value = GlobalConsts.F_SEL_PRT.ProgressBar1.Maximum _
                Else _
                GlobalConsts.F_SEL_PRT.ProgressBar1.Value += add_x

            Case GlobalConsts.Master_M_Form.Name
                With GlobalConsts.Master_M_Form
                    ' On the main form, the bar is made visible before it is advanced.
                    .ProgressBar1.Visible = True
                    If .ProgressBar1.Value + add_x > .ProgressBar1.Maximum Then _
                        .ProgressBar1.Value = .ProgressBar1.Maximum _
                    Else _
                    .ProgressBar1.Value += add_x
                End With
        End Select

    End Sub


End Class
