' Form-side helpers that talk to the weighing controller through GlobalConsts.m_CommPort and shape
' its replies for display: leaving fast mode, running the A2D self-test, parsing fixed-layout
' weight replies and reading setpoint flags. Serial number and calibration name are kept on the
' controller as integers that each pack up to three character codes. Get_Serial_Number fills the
' command table, reads those integers and unpacks them with Get_3_Chars_From_Int32, and compares
' the result with the calibration name when a marker file allows it. LBLWork is shared scratch: it
' receives register reads and also serves as the measuring label when fonts are shrunk, so its
' text and font only mean something right after the call that set them.
Imports System.IO

Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sends "x" and waits for the controller's reply. A reply of 1 to 24 characters returns True,
    ''' and no characters or an exception returns False. A 25-character reply is treated as the
    ''' controller's error text and is retried after Delay(ciTruckStatusStop) up to four times. The
    ''' fifth such reply shows the reset message and calls End_Application.
    ''' </summary>
    Public Function Exit_from_Fast_mode() As Boolean
        Dim RSS As Integer
        Dim iCounterD As Integer
        Exit_from_Fast_mode = False

        iCounterD = 0
        RSS = 0

        Dim sData As String
        sData = ""

        ' Each pass of the loop sends once. Exit Do ends the loop after any outcome that is not a
        ' retry, and only the GoTo to Send_AGAIN_x, placed just before Loop, skips Exit Do and
        ' sends again.
        Do
            GlobalConsts.m_CommPort.WriteCOM("x")

            ' Gives the controller time to answer before ReadCOM collects the reply.
            Delay(11)

            Try
                RSS = GlobalConsts.m_CommPort.ReadCOM(25)

                If RSS > 0 Then
                    sData = GlobalConsts.m_CommPort.InputStreamString
                    If RSS = 25 Then ' Print error msg (Exemple: "Error #1 Press -?- ") 
                        iCounterD = CInt(iCounterD + 1)
                        If iCounterD < 5 Then
                            Delay(ciTruckStatusStop)
                            GoTo Send_AGAIN_x
                        Else
                            Dim sMsg As String = ""
                            sMsg = sMsg + vbLf + vbCr + _
                            "Communication problem with the controller."
                            sMsg = sMsg + vbLf + vbCr + _
                            "Please click 'OK' to terminate the application,"
                            sMsg = sMsg + vbLf + vbCr + _
                            "then reset the controller and run the application again."

                            MessageBox.Show(sMsg, "Attention!!!", MessageBoxButtons.OK)
                            End_Application()
                        End If
                    Else
                        Exit_from_Fast_mode = True
                    End If
                End If

            Catch ex As Exception
                GlobalConsts.Add_to_LogFile("Func: Exit_from_Fast_mode(); ex.msg: " & ex.Message)
            End Try
Exit_Do:
            Exit Do
Send_AGAIN_x:
        Loop

    End Function

    ''' <summary>
    ''' Builds a numeric format string from the ResolutionCalib entry by keeping it and replacing
    ''' its last character with "0". For example, "0.05" becomes "0.00" and "0.5" becomes "0.0", so
    ''' the result has as many decimals as the resolution step. Entries of two characters or fewer,
    ''' or entries not starting with "0.", give "0", e.g. "1" or "10".
    ''' </summary>
    Function Get_Resolution_Format(ByVal Resolution_Index) As String
        Dim I As Integer
        Get_Resolution_Format = ResolutionCalib(Resolution_Index)
        I = Len(Get_Resolution_Format)
        If I > 2 Then
            If Get_Resolution_Format.Substring(0, 2) = "0." Then
                I = Len(Get_Resolution_Format)
                Get_Resolution_Format = Get_Resolution_Format.Substring(0, I - 1) & "0"
            Else
                Get_Resolution_Format = "0"
            End If
        Else
            Get_Resolution_Format = "0"
        End If
    End Function

    ''' <summary>
    ''' Returns the milliseconds elapsed since L_StartDate. If L_StartDate is still the default
    ''' DateTime (Nothing), the call sets it and returns 0. The elapsed time must stay under
    ''' Integer.MaxValue milliseconds, about 24.8 days, or CInt throws an OverflowException.
    ''' </summary>
    Function GetTickCount_Ext() As Integer
        Dim NEW_L_EndDate As DateTime
        NEW_L_EndDate = Microsoft.VisualBasic.Now
        ' New sets L_StartDate, so the result counts the milliseconds since the form was made.
        If L_StartDate = Nothing Then
            L_StartDate = NEW_L_EndDate
        Else

        End If
        Return CInt(NEW_L_EndDate.Subtract(L_StartDate).TotalMilliseconds)
    End Function

    ''' <summary>
    ''' Reads the setpoint set-up of outputs 1 to 4. Each output's enable register is read into
    ''' LBLWork, and Flag_SP(I) is True only when that text is exactly "1". Enabled outputs then
    ''' have their value register read into fSP_Value(I), and their tooltip shows that value with
    ''' the current unit; the others are labelled manual. ImsSwtchOut_Click checks Flag_SP before it
    ''' allows a manual toggle.
    ''' </summary>
    Sub Init_Setpoints_Flags()
        Dim I As Integer
        Dim Str As String
        For I = 1 To 4

            Select Case I
                Case 1
                    Read_LCIC_WIM(cR111_SP1, LBLWork, "0", Str, "0")
                Case 2
                    Read_LCIC_WIM(cR112_SP2, LBLWork, "0", Str, "0")
                Case 3
                    Read_LCIC_WIM(cR113_SP3, LBLWork, "0", Str, "0")
                Case 4
                    Read_LCIC_WIM(cR114_SP4, LBLWork, "0", Str, "0")
            End Select
            Flag_SP(I) = (LBLWork.text = "1")

            If Flag_SP(I) Then
                Select Case I
                    Case 1
                        Read_LCIC_WIM(cR101_SP1_VAL, LBLWork, "0", Str, "0")
                    Case 2
                        Read_LCIC_WIM(cR102_SP2_VAL, LBLWork, "0", Str, "0")
                    Case 3
                        Read_LCIC_WIM(cR103_SP3_VAL, LBLWork, "0", Str, "0")
                    Case 4
                        Read_LCIC_WIM(cR104_SP4_VAL, LBLWork, "0", Str, "0")
                End Select
                ' CSng parses the LBLWork text in the current culture, so a non-numeric value
                ' reply throws here, and this method has no Catch.
                fSP_Value(I) = CSng(LBLWork.text)
                toolTip1.SetToolTip(swtOutput(I), "Output #" & I & " mode: Setpoint = " & fSP_Value(I).ToString("0.00 ") & Cbx_Unit.Text)
            Else
                toolTip1.SetToolTip(swtOutput(I), "Output #" & I & " mode: Manual")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Validates one controller reply and turns it into an 8-character, right-aligned display
    ''' string. When the layout is wrong it returns "" and copies the reply into sErrorString. The
    ''' expected layout has a dot at position 1, an "e" at position 8 and a carriage return at
    ''' position 12. All three positions move one place right when a leading "-" makes the reply 14
    ''' characters long.
    ''' </summary>
    Function Get_weight_from_Board(ByVal TextFrmBoard As String, ByVal Wgt_OR_TEMP As String) As String
        Get_weight_from_Board = True
        Dim RawDataLen As Integer
        Dim sPntLoct As Integer = 0
        RawDataLen = 15
        Dim s8, s13, s14, sOrg As String
        Dim f As Single
        Dim s3, TypeChar As String
        sOrg = TextFrmBoard

        sErrorString = ""
        If sOrg = "" Then
            sErrorString = sOrg
            Return ""
        End If
        ' The first character decides whether a 14-character reply carries a sign. A 13-character
        ' reply that starts with "-" has no room for the full layout, so it is rejected.
        TypeChar = sOrg.Substring(0, 1)

        RawDataLen = sOrg.Length
        If RawDataLen = 13 Then
            If TypeChar = "-" Then
                sErrorString = sOrg
                Return ""
            End If
        ElseIf RawDataLen = 14 Then
            If TypeChar = "-" Then
                sPntLoct = 1
            Else

            End If
        ElseIf RawDataLen < 13 Then
            sErrorString = sOrg
            Return ""
        Else
            ' Replies longer than 14 characters call DoStop() and then still go through the same
            ' position checks.
            DoStop()
        End If
        ' Valid weight values
        s3 = sOrg.Substring(1 + sPntLoct, 1)
        s8 = sOrg.Substring(8 + sPntLoct, 1)
        s14 = sOrg.Substring(12 + sPntLoct, 1)
        ' Example: "1.234567e+03" plus CR is 13 characters, with "." at 1, "e" at 8 and CR at 12.
        ' "-1.234567e+03" plus CR is 14 characters, and sPntLoct = 1 moves each check one place
        ' right.
        If s3 <> "." Then
            sErrorString = sOrg
            Return ""
        End If
        If s8 <> "e" Then
            sErrorString = sOrg
            Return ""
        End If
        If s14 <> vbCr Then
            sErrorString = sOrg
            Return ""
        End If
        ' Cuts off anything after the carriage return and keeps the carriage return itself; e.g. a
        ' 14-character reply without a sign is shortened to its first 13 characters.
        If RawDataLen > 12 + sPntLoct + 1 Then
            sOrg = sOrg.Substring(0, 12 + sPntLoct + 1)
        End If

        Dim sTmp As String = ""
        If IsNumeric2(sOrg) Then
            f = Convert.ToSingle(sOrg)
            ' "T" formats the value with one decimal; any other code uses the resolution format
            ' selected by NewResolution_Index.
            If Wgt_OR_TEMP = "T" Then
                sTmp = f.ToString("0.0")
            Else
                sTmp = Get_WeightInReosolutionFormat(f, NewResolution_Index)
            End If
            Dim Len_sWeight As Integer = sTmp.Length
            Dim new_sTmp As String
            ' Left-pads the text to 8 characters, so "12.5" gets four leading spaces; results of 8
            ' characters or more are returned unchanged.
            If Len_sWeight <= 7 Then
                new_sTmp = New String(" "c, 8 - Len_sWeight)
            Else
                new_sTmp = ""
            End If
            Get_weight_from_Board = new_sTmp & sTmp
        Else
            Get_weight_from_Board = ""
        End If
    End Function

    ''' <summary>
    ''' Handles a click on an output switch whose Text holds the output number. Outputs in setpoint
    ''' mode (Flag_SP) cannot be switched by hand: Checked is flipped back and a message explains
    ''' why. Otherwise the output's command character goes into SentStringOut,
    ''' Output_button_Clicked_Flag2 is set to 11 and the switch is disabled. Any exception, such as
    ''' non-numeric Text, is swallowed.
    ''' </summary>
    Private Sub ImsSwtchOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LanroBexOUT.Click
        Dim ErrMsg As String
        Try
            OutputNumber = CInt(sender.text)
            If OutputNumber >= 1 And OutputNumber <= 8 Then
                If Flag_SP(OutputNumber) Then
                    sender.Checked = Not (sender.Checked)
                    ErrMsg = "Output" & CStr(OutputNumber) & " can't be changed because it is defined as setpoint-mode."
                    ErrMsg = ErrMsg & vbLf & vbCr & _
                              "(You may run LCIC-4CH-Settings to change output status to manual-mode.)"
                    MessageBox.Show(ErrMsg, "Attention!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Gr_Outputs.Refresh()
                    Exit Sub
                End If
                Output_button_Clicked_Flag2(OutputNumber) = 11
                If sender.Checked Then
                    ' Switching on sends a letter counted from "A", so output 1 gives "A" and
                    ' output 3 gives "C". Switching off uses the same offset added to
                    ' ERR_ST_CARD_N_READY_GET_EXLE.
                    SentStringOut(OutputNumber) = Chr(Asc("A") + OutputNumber - 1)
                Else
                    SentStringOut(OutputNumber) = Chr(ERR_ST_CARD_N_READY_GET_EXLE + OutputNumber - 1)
                End If
                Print_Log_A2D_Wgt("#" & LbLCounterD.Text & "    SentStringOut( =" & SentStringOut(OutputNumber))
                Output_button_Clicked_Flag2(OutputNumber) = 11
                sender.enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tracks the highest and lowest A2D reading since Stability_Flag was last cleared; the first
    ''' call after clearing starts both at the current reading. Example: readings 100, 104 and 98
    ''' leave Max_A2D = 104 and Min_A2D = 98. ElseIf is enough, because a reading cannot be above
    ''' the maximum and below the minimum at once.
    ''' </summary>
    Private Sub Get_StAbility(ByVal s_A2D As Integer)
        Try
            Cur_A2D = s_A2D
            If Not Stability_Flag Then
                Max_A2D = Cur_A2D
                Min_A2D = Cur_A2D
                Stability_Flag = True
            End If

            If Max_A2D < Cur_A2D Then
                Max_A2D = Cur_A2D
            ElseIf Min_A2D > Cur_A2D Then
                Min_A2D = Cur_A2D
            End If

        Catch ex As Exception
            MessageBox.Show(" Stab." & ex.Message, " G=", MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the controller serial number from up to four registers starting at 1066, each holding
    ''' up to three packed character codes, and shows it in LbLSerialNumberD. Reading stops at the
    ''' first register that returns 0. That 0 is stored too, and it is the terminator where
    ''' Get_SerialNumber_From_Int32_Array stops.
    ''' </summary>
    Private Sub Get_Serial_Number()
        Init_SerialNumber_R_Command()
        Dim i As Integer = 0
        Dim Len_SerialNumber As Byte
        Dim sR As String
        Dim db As Double
        Dim sTmp As String = "1" 'start value
        ' sTmp is always numeric text when this test runs, because each pass sets it from a parsed
        ' value or from CStr(6250335). The loop ends on a zero value or after indices 0 to 3.
        Do Until (sTmp = 0) Or (i > 3)
            Read_LCIC_WIM3(iCalib_SerialNumberR(i), CStr(1066 + i), LBLWork, "0", sR)
            sTmp = sR
            If IsNumeric2(sR) Then
                db = CDbl(sR)
            Else
                db = 6250335.0
            End If
            ' Unparsable replies are turned into 6250335 above, and values whose magnitude exceeds
            ' 16777215 are stored as 6250335 as well.
            If Math.Abs(db) > 16777215 Then
                iCalib_SerialNumber(i) = 6250335
            Else
                If IsNumeric2(sTmp) Then
                    sTmp = CStr(db) '1 to 4 chars 
                Else
                    sTmp = CStr(6250335)
                End If

                iCalib_SerialNumber(i) = CLng(sTmp)
            End If
            i += 1
        Loop
        sTmp = Get_SerialNumber_From_Int32_Array()
        LbLSerialNumberD_Text = sTmp
        Len_SerialNumber = CByte(LbLSerialNumberD_Text.Length)
        ' The prefix is checked only when the text has at least five characters, since
        ' Substring(0, 5) would throw otherwise. Five underscores trigger the "not set" warning.
        If Len_SerialNumber > 4 Then
            If LbLSerialNumberD_Text.Substring(0, 5) = "_____" Then
                MessageBox.Show("Controller Serial Number is not set.", "Attention!!! for Fabrikam staff!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
        ' The label must be set before Get_Calibration_Name runs, because that method compares the
        ' calibration name with LbLSerialNumberD.Text.
        LbLSerialNumberD.text = LbLSerialNumberD_Text
        Flag_Only_For_Garlevik_Use = Allow_Find_Board_Using_AppL()
        If Flag_Only_For_Garlevik_Use Then
            Get_Calibration_Name()
        End If
    End Sub

    ''' <summary>
    ''' Fills indices 0 to 4 of iCalib_SerialNumberR with the serial-number register commands;
    ''' Get_Serial_Number reads only indices 0 to 3.
    ''' </summary>
    Public Sub Init_SerialNumber_R_Command()
        Dim i As Integer = -1

        i += 1
        iCalib_SerialNumberR(i) = cR1066_SerialNumber1_3
        i += 1
        iCalib_SerialNumberR(i) = cR1067_SerialNumber1_3
        i += 1
        iCalib_SerialNumberR(i) = cR1068_SerialNumber1_3
        i += 1
        iCalib_SerialNumberR(i) = cR1069_SerialNumber1_3
        i += 1
        iCalib_SerialNumberR(i) = cR1070_SerialNumber1_3
    End Sub

    ''' <summary>
    ''' Rebuilds the serial text by appending the characters of each integer in order and stopping
    ''' at the first 0 entry. For example, entries 4276803 and 0 give "ABC".
    ''' </summary>
    Private Function Get_SerialNumber_From_Int32_Array() As String
        Dim i As Integer
        Dim sr As String = ""
        For i = 0 To 3
            If iCalib_SerialNumber(i) = 0 Then
                Return sr
            Else
                sr &= Get_3_Chars_From_Int32(CInt(iCalib_SerialNumber(i)))
            End If
        Next
        Return sr
    End Function

    ''' <summary>
    ''' Reverse of Get_SerialNumber_From_Int32_Array: packs the first 12 characters into
    ''' iCalib_SerialNumber three at a time and writes a 0 after the last used entry. Example:
    ''' "ABCDEFGH" gives "ABC", "DEF" and "GH", then 0 in entry 3. A 12-character text fills entries
    ''' 0 to 3 and puts the 0 in entry 4, so the array needs at least five entries.
    ''' </summary>
    Private Sub Get_Int32_Array_From_SerialNumber(ByVal SerialNumber As String)
        Dim i As Integer
        Dim ilen As Integer
        Dim rest As Integer
        Dim s3Chars As String
        ilen = SerialNumber.length
        If ilen > 12 Then ilen = 12
        rest = ilen Mod 3
        Dim DivideBy3 As Integer
        DivideBy3 = ilen \ 3    ' Integer division
        For i = 0 To DivideBy3 - 1
            s3Chars = SerialNumber.Substring(3 * i, 3)
            iCalib_SerialNumber(i) = Get_Int32_From_3_Chars(s3Chars)
        Next
        i = DivideBy3
        If rest > 0 Then
            s3Chars = SerialNumber.Substring(ilen - rest)
            iCalib_SerialNumber(i) = Get_Int32_From_3_Chars(s3Chars)
            iCalib_SerialNumber(DivideBy3 + 1) = 0
        Else
            iCalib_SerialNumber(DivideBy3) = 0
        End If
    End Sub

    ''' <summary>
    ''' When the serial text still starts with five underscores, sets txtSerialNumber_Text to a
    ''' fixed default. LbLSerialNumberD_Text must have at least five characters, or Substring
    ''' throws.
    ''' </summary>
    Private Sub Init_Board_For_Seral_number(ByVal FT As Boolean)
        Dim sTmp As String
        Dim ilen As integer
        sTmp = "012345678910"
        If LbLSerialNumberD_Text.Substring(0, 5) = "_____" Then
            ilen = sTmp.Length
            If ilen > 11 Then ilen = 11
            txtSerialNumber_Text = sTmp.Substring(0, ilen)

            txtSerialNumber_Text = "012345678910"
        End If
    End Sub

    ''' <summary>
    ''' Unpacks up to three character codes from an integer, low byte first. Each character is
    ''' prepended, so the text reads high byte first: 4276803 gives "C", then "BC", then "ABC", and
    ''' 16706 gives "AB".
    ''' </summary>
    Private Function Get_3_Chars_From_Int32(ByVal int_32 As Integer) As String
        Dim i As Integer
        Dim Nake_Byte As Integer = 255
        Dim int_8 As Integer
        Dim int_24 As Integer = int_32
        Get_3_Chars_From_Int32 = ""
        For i = 0 To 2
            int_8 = int_24 And Nake_Byte
            If int_8 <> 0 Then
                Get_3_Chars_From_Int32 = Chr(int_8) & Get_3_Chars_From_Int32
                int_24 >>= 8
            End If
        Next
        If int_24 > 0 Then
            int_8 = int_24 And Nake_Byte
            Get_3_Chars_From_Int32 = Chr(int_8) & Get_3_Chars_From_Int32
        End If
    End Function

    ''' <summary>
    ''' Packs one to three characters into an integer with the first character in the highest used
    ''' byte: "AB" gives 65*256 + 66 = 16706, and "ABC" gives 4276803. Empty text or more than three
    ''' characters returns 0, which Get_SerialNumber_From_Int32_Array treats as the end.
    ''' </summary>
    Private Function Get_Int32_From_3_Chars(ByVal s3_Chars As String) As Integer
        Dim idata As Byte
        Dim In32 As Integer = 0
        Dim ilen As Short = CShort(s3_Chars.Length)
        If ilen > 3 OrElse ilen < 1 Then Return 0
        Dim i As Byte
        For i = 0 To ilen - 1
            idata = Asc(s3_Chars.Substring(i, 1))
            In32 += idata
            If i < ilen - 1 Then In32 <<= 8
        Next
        Return In32
    End Function

    ''' <summary>
    ''' Values 1, 2 and 3 each make one item visible (stability, serial number or the loop-time
    ''' group) and leave the others as they are. Any other value hides all three and resets the flag
    ''' to 0.
    ''' </summary>
    Public Sub Show_Details4Garlevik()
        Select Case iFlag_Show_Details4Garlevik
            Case 2
                LbLSerialNumberD.Visible = True
            Case 1
                LbLStability.Visible = True
            Case 3
                GrLoopTime.visible = True
            Case Else
                LbLStability.Visible = False
                LbLSerialNumberD.Visible = False
                GrLoopTime.visible = False
                iFlag_Show_Details4Garlevik = 0
        End Select
    End Sub

    ''' <summary>
    ''' Parses the weight text with CSng in the current culture and reformats it with
    ''' Resolution_Format; e.g. "7.5" with "0.00" gives "7.50". Non-numeric text throws.
    ''' </summary>
    Function SetWgt_with_Resolution_Format(ByVal sWgt As String) As String
        Return CSng(sWgt).ToString(Resolution_Format)
    End Function

    ''' <summary>
    ''' True only when the file exists, resolved one level above the current working directory, and
    ''' its first line matches a fixed marker exactly, with case and spacing included. A missing
    ''' file or any read error gives False.
    ''' </summary>
    Private Function Allow_Find_Board_Using_AppL() As Boolean
        Dim Flag_exist As Boolean
        Dim RegFile_Fname As String
        Dim iFile As Integer
        RegFile_Fname = "..\Serial_Number.txt"
        iFile = FreeFile()
        If System.IO.File.Exists(RegFile_Fname) Then
            Try
                FileOpen(iFile, RegFile_Fname, OpenMode.Input)
                Dim s As String
                s = LineInput(iFile)
                If s = "Garlevik from Fabrikam" Then
                    FileClose(iFile)
                    Flag_exist = True
                Else
                    FileClose(iFile)
                    Flag_exist = False
                End If
            Catch ex As Exception
                FileClose(iFile)
                Flag_exist = False
            End Try
        Else
            Flag_exist = False
        End If
        Return Flag_exist
    End Function

    ''' <summary>
    ''' Index n holds the lowest card version accepted within main version n's thousand range;
    ''' Get_Flag_Version_APPL compares against it with &gt;=.
    ''' </summary>
    Sub Init_Version_APPL()
        iVersion_APPL(0) = 0
        iVersion_APPL(1) = 1220
        iVersion_APPL(2) = 2040
        iVersion_APPL(3) = 3116
        iVersion_APPL(4) = 4310
        iVersion_APPL(5) = 5210
        iVersion_APPL(6) = 6030
        iVersion_APPL(7) = 7110
        iVersion_APPL(8) = 8310
        iVersion_APPL_size = 9
    End Sub

    ''' <summary>
    ''' Rebuilds the table on every call, then checks the card version against the entry for its
    ''' main version.
    ''' </summary>
    Function Get_Flag_Version_APPL(ByVal iCard_version__EX As Integer) As Boolean
        Dim iCard_main_version As Integer
        Get_Flag_Version_APPL = False
        Init_Version_APPL()

        ' The main version is the whole thousands: 3124 selects entry 3, and 3124 >= 3116 returns
        ' True; 2600 selects entry 2. The table has entries 0 to 8 only.
        iCard_main_version = iCard_version__EX \ 1000
        If iCard_version__EX >= iVersion_APPL(iCard_main_version) Then
            Get_Flag_Version_APPL = True
        End If
    End Function


    ''' <summary>
    ''' Fits the calibration-zero text into LbLWeight2 by measuring it in the auto-sized LBLWork.
    ''' The bold font starts at LbLWeight2's current size and shrinks by 1 point until LBLWork is no
    ''' wider than LbLWeight2; e.g. 20 pt too wide and 19 pt fitting gives 19 pt. At 5 points or
    ''' below the loop stops, calls Debugger.Break and keeps the last font tried.
    ''' </summary>
    Sub Set_AutoFontSize2()
        Try
            LbLWeight2.Text = csCalibrationZero
            LBLWork.Text = LbLWeight2.Text
            LBLWork.Font = LbLWeight2.Font
            Dim newFont As System.Drawing.Font
            Dim NewFontName As String = LbLWeight2.Font.Name
            Dim NewFontSize As Single = LbLWeight2.Font.Size
            ' AutoSize makes the LBLWork Width follow its text and font, which is the width the
            ' loop compares.
            LBLWork.AutoSize = True
            While True
                newFont = New System.Drawing.Font(NewFontName, NewFontSize, FontStyle.Bold, GraphicsUnit.Point, CType(177, Byte))
                LBLWork.Font = newFont
                If LBLWork.Width <= LbLWeight2.Width Then
                    Exit While
                ElseIf NewFontSize > 5 Then
                    NewFontSize -= 1
                Else
                    System.Diagnostics.Debugger.Break()
                    Exit While
                End If
            End While
            LbLWeight2.Font = LBLWork.Font
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' Same shrink-to-fit loop for any control, but it keeps the control's font name and style
    ''' instead of forcing bold. LBLWork is left holding the measured text and font.
    ''' </summary>
    Sub Set_AutoFontSize(ByRef LBLControl As System.Windows.Forms.Control)
        Try
            LBLWork.Text = LBLControl.Text
            LBLWork.Font = LBLControl.Font
            Dim newFont As System.Drawing.Font
            Dim NewFontName As String = LBLControl.Font.Name
            Dim NewFontSize As Single = LBLControl.Font.Size
            Dim NewFontStyle As System.Drawing.FontStyle = LBLControl.Font.Style
            LBLWork.AutoSize = True
            While True
                newFont = New System.Drawing.Font(NewFontName, NewFontSize, NewFontStyle, GraphicsUnit.Point, CType(177, Byte))
                LBLWork.Font = newFont
                If LBLWork.Width <= LBLControl.Width Then
                    Exit While
                ElseIf NewFontSize > 5 Then
                    NewFontSize -= 1
                Else
                    System.Diagnostics.Debugger.Break()
                    Exit While
                End If
            End While
            LBLControl.Font = LBLWork.Font
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try
    End Sub

    Sub Show_Hide_A2D(ByVal FT As Boolean)
        DLED_A2D.Visible = FT
        LBLCurA2D.Visible = FT
        LbLCounterD.Visible = FT
        LbLReadingCounter.Visible = FT
    End Sub

    ''' <summary>
    ''' Advances the bar by 2% of Maximum while it is below 90%, and otherwise wraps it to 0. With
    ''' Maximum 100 it steps 0, 2, ..., 90 and then resets, so it never reaches Maximum.
    ''' </summary>
    Public Sub ShowProgressBar()
        If ProgressBar_0.Value < 0.9 * ProgressBar_0.Maximum Then
            ProgressBar_0.Value += 0.02 * ProgressBar_0.Maximum
        Else
            ProgressBar_0.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads the calibration name from up to eleven registers starting at 1024, in the same way
    ''' Get_Serial_Number reads the serial, and stops at a zero value. It decodes the result with
    ''' GlobalConsts.Get_Calib_Name_From_Int32_Array, warns when the name differs from the
    ''' serial-number label, and returns the name.
    ''' </summary>
    Public Function Get_Calibration_Name() As String
        Dim i As Integer
        Dim sName As String
        Dim db As Double
        sName = ""
        i = 0
        Dim sTmp As String = "1"
        Init_Calib_Name_R_Command()
        ' The test compares text: CStr of a parsed zero is "0", so a register that reads zero ends
        ' the loop.
        Do Until (sTmp = "0") Or (i > 10)
            Read_LCIC_WIM3(GlobalConsts.iCalib_NameR(i), CStr(1024 + i), LBLWork, "0", sName)
            sTmp = sName
            If IsNumeric2(sName) Then
                db = CDbl(sName)
            Else
                db = 6250335.0
            End If
            ' Same substitution as for the serial number: unparsable or out-of-range values become
            ' 6250335.
            If Math.Abs(db) > 16777215 Then
                GlobalConsts.iCalib_Name(i) = 6250335
            Else
                If IsNumeric2(sTmp) Then
                    sTmp = CStr(db) '1 to 4 chars 
                Else
                    sTmp = CStr(6250335)
                End If

                GlobalConsts.iCalib_Name(i) = CInt(sTmp)
            End If

            i += 1
        Loop
        sTmp = GlobalConsts.Get_Calib_Name_From_Int32_Array()
        If LbLSerialNumberD.Text <> sTmp Then
            MessageBox.Show("Calibration Name: " & sTmp & vbCrLf & " differs from " & vbCrLf & "Serial Number: " & LbLSerialNumberD.Text, "Message for Garlevik", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Get_Calibration_Name = sTmp
    End Function

    ''' <summary>
    ''' Points cFileName_tmpPath and LastPath at the DATA folder of the current directory. It then
    ''' launches the external filter tool from Appldir only when both the last raw-data file and the
    ''' tool exist. The raw-data file is checked first, so its message is the one shown when both
    ''' are missing. Shell returns without waiting for the tool to finish.
    ''' </summary>
    Sub Run_Find_Best_Filters()
        Dim fFindBestFilters As String
        cFileName_tmpPath = Directory.GetCurrentDirectory() & "\DATA\"
        LastPath = cFileName_tmpPath
        Last_RAW_File_data = Appldir & "\Last_Raw_Data.txt"
        fFindBestFilters = Appldir & "\Find-Best-Filters.exe"
        If System.IO.File.Exists(Last_RAW_File_data) Then
            If System.IO.File.Exists(fFindBestFilters) Then
                Shell(fFindBestFilters, AppWinStyle.NormalFocus)
            Else
                MessageBox.Show("File: " & fFindBestFilters & " not found", "Attention!!!")
            End If
        Else
            MessageBox.Show("File: " & Last_RAW_File_data & " not found", "Attention!!!")
        End If
    End Sub

    ''' <summary>
    ''' Extracts the number between "ms=" and the next carriage return; e.g. "T ms=40" plus CR gives
    ''' 40. Negative results tell the failures apart: -2 means no "ms=", -3 no carriage return after
    ''' it, -4 non-numeric text between them, and -5 any exception, such as a Nothing argument.
    ''' </summary>
    Public Function Get_FastMode_Time_in_ms(ByVal sRRRR As String) As Integer
        Dim RRRR As String = ""
        Dim kk As Integer = -2
        Dim jj As Integer = -2
        Get_FastMode_Time_in_ms = 0
        Try
            kk = sRRRR.IndexOf("ms=")    ' Check Fast mode
            If kk >= 0 Then
                jj = sRRRR.IndexOf(vbCr, kk)
                If jj >= 0 Then
                    RRRR = sRRRR.Substring(kk + 3, jj - kk - 3)
                    If IsNumeric2(RRRR) Then
                        Get_FastMode_Time_in_ms = CInt(RRRR)
                        Exit Function
                    Else
                        Get_FastMode_Time_in_ms = -4
                    End If
                Else
                    Get_FastMode_Time_in_ms = -3
                End If
            Else
                Get_FastMode_Time_in_ms = -2
            End If

        Catch ex As Exception
            Get_FastMode_Time_in_ms = -5
        End Try

    End Function

    ''' <summary>
    ''' Asks the controller for its A2D self-test result. Card versions without the test return a
    ''' range code before any port traffic: below 3124 gives 3, 4001 to 4275 gives 4, 5001 to 5219
    ''' gives 5, and above 6000 gives 6. So 4100 returns 4, while 4300 is tested. Tested cards give
    ''' 100 for a pass, 0 for no reply, -1 for an error reply, -2 for an unrecognised reply and -222
    ''' for an exception.
    ''' </summary>
    Function GetA2D_TestStatus() As Integer
        Dim iCharNumReceived As Integer = 0
        Dim TestStatus As Integer = 0
        Dim s As String

        If iCard_version_EX < 3124 Then Return 3
        If iCard_version_EX > 4000 And iCard_version_EX < 4276 Then Return 4
        If iCard_version_EX > 5000 And iCard_version_EX < 5220 Then Return 5
        If iCard_version_EX > 6000 Then Return 6

        Try
            ' Clears earlier input so that bytes already waiting are not read as the answer to
            ' "_".
            GlobalConsts.m_CommPort.ClearInputBuffer()
            GlobalConsts.m_CommPort.WriteCOM("_")
            iCharNumReceived = GlobalConsts.m_CommPort.ReadCOM(16)

            If iCharNumReceived > 0 Then
                s = GlobalConsts.m_CommPort.InputStreamString
                ' Substring throws if InputStreamString holds fewer characters than ReadCOM
                ' reported, and the Catch then turns that into -222.
                s = s.Substring(0, iCharNumReceived)
                ' "ErrA2d1" must be tested before the "A2d" search, because it also contains "A2d"
                ' and would otherwise count as a pass.
                If s = "ErrA2d1" Then
                    TestStatus = -1
                ElseIf s.IndexOf("A2d") >= 0 Then
                    TestStatus = 100
                ElseIf IsNumeric2(s) Then
                    TestStatus = 100
                Else
                    TestStatus = -2
                End If
            End If
        Catch ex As Exception
            ' When the board reports XXX mode, it is sent "x" and the csPerhaps_card_was_reset
            ' text is logged and later shown. Otherwise the error label is left empty.
            If Is_theBoard_in_XXX_Mode() Then
                s = csPerhaps_card_was_reset
                GlobalConsts.m_CommPort.WriteCOM("x")
                Print_Log_A2D_Wgt(s)
            Else
                s = ""
            End If
            TestStatus = -222
        End Try

        ' Only failures change the display: the weight label turns red on yellow, the error text
        ' is shown and Do_Sound(5) plays. Codes 0, 3 to 6 and 100 leave the display unchanged.
        If TestStatus < 0 Then
            LbLWeight.ForeColor = Color.Red
            LbLWeight.BackColor = Color.Yellow
            LbLErrorMessage.Text = s
            LbLErrorMessage.Visible = True
            Do_Sound(5)
        End If

        GetA2D_TestStatus = TestStatus
    End Function

End Class
