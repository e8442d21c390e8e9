' Carries out the save-to-board step of the calibration form. Try_Save_To_Bord asks for
' confirmation and runs Do_Calibration. It can then write a read-only .Lbr library file through
' Save_Calib_2_Library, logs the parameters with Do_current_protocoll, and either returns a status
' code to the caller or resets the form for more work. Save_Calib_2_Library and
' Get_Check_Sum_C_ParamString read the same combo boxes, text boxes and final zero/gain values, so
' the checksum line is built from the values written beside it. A calibration name is packed three
' characters per Int32 into iCalib_Name for channel giCurChan and unpacked the same way.
' Form-level flags such as Save_Calibration_Flag, FLag_TMP_Save_Board and AfterCalibration_flag
' carry the save state between these methods and the rest of the form.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns True when the user declines to overwrite an existing library file, or when any of
    ''' the four parameter-change flags is set. The overwrite check only runs when the password flag
    ''' is set and "save to library" is ticked. An exception before the final assignment is
    ''' swallowed, and the function then returns the Boolean default, False.
    ''' </summary>
    Private Function Is_new_calibration_Param_S() As Boolean
        Dim msg As String
        Dim FileName As String
        Dim Lib_File_Exist_msg As String
        Dim response_file_open As Integer
        Dim rs As DialogResult
        Dim Dir_name As String
        Dim ReturnCode As Boolean
        Try
            ReturnCode = False

            If Flag_PARAM_LOCK_CORRECT_PW = True Then
                If ChkSave2Library.CheckState = CheckState.Checked Then
                    Dir_name = Full_Library_Dir_name
                    FileName = Dir_name & "\" & txtCalib_Name.Text & ".Lbr"
                    If File.Exists(FileName) = True Then
                        Lib_File_Exist_msg = Chr(34) & txtCalib_Name.Text & ".Lbr" & Chr(34)
                        msg = ""
                        msg = LibFileExist1 & vbCrLf
                        msg = msg & LibFileExist2 & vbCrLf
                        msg = msg & vbCrLf
                        msg = msg & LibFileExist3 & vbCrLf
                        msg = msg & LibFileExist4 & vbCrLf
                        msg = msg & LibFileExist5 & vbCrLf
                        msg = msg & LibFileExist6 & vbCrLf
                        msg = msg & vbCrLf
                        msg = msg & LibFileExist7
                        ' The LibFileExist texts hold the placeholder XXXXX, which is replaced by
                        ' the quoted file name, for example "Scale1.Lbr" with its quotes.
                        msg = msg.Replace("XXXXX", Lib_File_Exist_msg)
                        Update_PW_Timeout()

                        Update_PW_Timeout()
                        rs = MessageBox.Show(msg, cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                        Update_PW_Timeout()
' Retry point for the Yes answer. A file-access result of 2 repeats the check. A result of -2 ends
' the application. A result of -1 turns the answer into No and jumps back, so the No branch below
' runs. Any other result leaves ReturnCode unchanged.
Again101:
                        response_file_open = 0
                        If rs = DialogResult.Yes Then
                            response_file_open = Is_Access_to_File_Free(FileName)
                            If response_file_open > 0 Then
                                If response_file_open = 2 Then
                                    GoTo Again101
                                End If
                            Else
                                If response_file_open = -2 Then
                                    Do_End_Application()
                                ElseIf response_file_open = -1 Then
                                    rs = DialogResult.No
                                    GoTo Again101
                                End If
                            End If
                        Else
                            ' No branch: flashes the name box and the checkbox yellow four times.
                            ' Each cycle uses two Delay(500) calls. Refresh repaints between the
                            ' colour changes, so the flash shows while this loop holds the UI
                            ' thread. It also sets CurStep to 2 and marks the cancel, and the
                            ' function then reports True.
                            Dim i As Int16
                            Flag_User_Clicked_Cancel_Lib = True
                            CurStep = 2
                            For i = 1 To 4
                                txtCalib_Name.BackColor = Color.Yellow
                                ChkSave2Library.BackColor = Color.Yellow
                                Me.Refresh()
                                Delay(500)
                                txtCalib_Name.BackColor = Color.White
                                ChkSave2Library.BackColor = Me.BackColor
                                Me.Refresh()
                                Delay(500)
                                Application.DoEvents()
                            Next i
                            ReturnCode = True
                        End If
                        Update_PW_Timeout()
                    End If
                End If
            End If

            ' The four change flags are checked independently. Each set flag writes its new value
            ' to the protocol, so several lines can be logged in one call, and any one of them
            ' makes the result True.
            If b_LoadCell_mV_V_Flag = True Then
                Do_current_protocoll("LoadCell_mV_V = " & CbxLoadCellmV_V.Text)
                ReturnCode = True
            End If

            If b_TotalLoadCellCapacity_Flag = True Then
                Do_current_protocoll("New LoadCellCapacity = " & txtLoadCellsCapacity.Text)
                ReturnCode = True
            End If

            If b_MaximumLoad_Flag = True Then
                Do_current_protocoll("New Maximum Applied Capasity = " & txtMaximumLoad.Text)
                ReturnCode = True
            End If

            If b_Resolution_Flag = True Then
                Do_current_protocoll("New Resolution = " & CbxResolution.Text)
                ReturnCode = True
            End If

            Is_new_calibration_Param_S = ReturnCode


        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Prefixes the sub name to the exception text and sends both to the protocol as one message.
    ''' </summary>
    Private Sub Print_Exceptions(ByVal Sub_name As String, ByVal Exception_string As String)
        Dim full_massage As String

        full_massage = " In Sub : " & Sub_name & vbCrLf & Exception_string

        Do_current_protocoll(full_massage)

    End Sub

    Private Sub frm_LCIC_WIM_CALIB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Control_KeyUp(e)
    End Sub

    ''' <summary>
    ''' Keeps the running maximum and minimum A2D reading since Stability_Flag was last cleared. The
    ''' first call after clearing seeds both values with its reading. Example: readings 100, 104, 98
    ''' give Max_A2D 104 and Min_A2D 98. A reading cannot be above the maximum and below the minimum
    ''' at once, so the Else branch misses nothing.
    ''' </summary>
    Private Sub Get_StAbility(ByVal s_A2D As Integer)
        Try
            Cur_A2D = s_A2D
            If Stability_Flag = False Then
                Max_A2D = Cur_A2D
                Min_A2D = Cur_A2D
                Stability_Flag = True
            End If

            If Max_A2D < Cur_A2D Then
                Max_A2D = Cur_A2D
            Else
                If Min_A2D > Cur_A2D Then
                    Min_A2D = Cur_A2D
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The library form is created once and reused. Its contents are reread on every click, and its
    ''' Delete and SaveToBoard buttons are disabled when it is opened from here. btnLibrary itself
    ''' stays disabled until Try_Save_To_Bord enables it again on its stay-on-form path.
    ''' </summary>
    Private Sub btnLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibrary.Click
        Update_PW_Timeout()
        btnLibrary.Enabled = False

        If Lib_Calib_Form Is Nothing Then
            Lib_Calib_Form = New Lib_CalibForm
        End If

        Lib_Calib_Form.Read_Lib_Calib_form()
        Lib_Calib_Form.Show()
        Lib_Calib_Form.WindowState = FormWindowState.Normal
        Lib_Calib_Form.BringToFront()

        Lib_Calib_Form.btnDelete.Enabled = False
        Lib_Calib_Form.btnSaveToBoard.Enabled = False
    End Sub

    ''' <summary>
    ''' Writes one "key, value" line per parameter. The mV/V and unit selections are stored as
    ''' combo-box indices, and the resolution is stored as the index from Get_Resolution_Index, not
    ''' as text. Errors after the open close the file, are logged, and are rethrown to the caller.
    ''' </summary>
    Friend Sub Save_Calib_2_Library(ByVal PathFileName As String)
        Dim file_num As Integer
        Dim ind As Integer
        Dim ll As Integer
        Dim res As Single

        file_num = FileSystem.FreeFile
        ' The file is made read-only at the end of every successful save. The attribute is reset
        ' first, because opening a read-only file for output would fail.
        If File.Exists(PathFileName) = True Then
            File.SetAttributes(PathFileName, FileAttributes.Normal)
        End If

        FileSystem.FileOpen(file_num, PathFileName, OpenMode.Output)

        Try
            FileSystem.PrintLine(file_num, "Calib_Name, " & txtCalib_Name.Text)
            ' FindString matches the text as a case-insensitive prefix of an item and returns -1
            ' on no match. The mV/V index falls back to 0 in that case.
            ind = CbxLoadCellmV_V.FindString(CbxLoadCellmV_V.Text)
            If ind < 0 Then
                ind = 0
            End If
            FileSystem.PrintLine(file_num, "Calib_LoadCellmV_V, " & CStr(ind))
            FileSystem.PrintLine(file_num, "Full Load Cell(s) Capacity, " & txtLoadCellsCapacity.Text)
            FileSystem.PrintLine(file_num, "Maximum Applied Capacity, " & txtMaximumLoad.Text)
            ' CSng throws on resolution text that is not a number. The Catch below then closes the
            ' file and rethrows.
            ll = Get_Resolution_Index(CSng(CbxResolution.Text))
            FileSystem.PrintLine(file_num, "Resolution, " & CStr(ll))
            FileSystem.PrintLine(file_num, "ZeroA2D, " & Zero_A2D_Final.ToString)
            FileSystem.PrintLine(file_num, "Gain, " & Gain_Final)
            FileSystem.PrintLine(file_num, "Unit, " & CStr(Cbx_Unit.FindString(Cbx_Unit.Text)))

            ' The checksum input is built from the same values, with the same index conversions,
            ' as the lines above, minus the name. It is also kept in sLibraryCheckSum.
            sLibraryCheckSum = Get_Check_Sum_4_Library(Get_Check_Sum_C_ParamString)

            FileSystem.PrintLine(file_num, "LibraryCheckSum, " & sLibraryCheckSum)
            FileSystem.PrintLine(file_num, "IMS")

            ' The two fast-digital lines follow the "IMS" line and are only written when fast
            ' digital calibration is ticked.
            If ChkFast_digital_calibration.Checked = True Then
                FileSystem.PrintLine(file_num, "Load CellmV_V: " & txtLoadCellmV_V_REAL.Text)
                FileSystem.PrintLine(file_num, "Zero Balance: " & txtZeroBalance_REAL.Text)
            End If


            FileSystem.FileClose(file_num)
            File.SetAttributes(PathFileName, FileAttributes.ReadOnly)


        Catch ex As Exception
            FileSystem.FileClose(file_num)
            Print_Exceptions("Save_Calib_2_Library", ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Is_FileName_Valid returns a corrected name, and any difference from the typed text counts as
    ''' invalid input. Assigning the corrected text raises TextChanged again, and that nested call
    ''' sees text that already matches. The error text goes to both the tooltip and LbLNext. The
    ''' tick count records when the label became visible.
    ''' </summary>
    Private Sub txtCalib_Name_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCalib_Name.TextChanged
        Dim bolVal As Boolean = False
        ValidLibName = Is_FileName_Valid(txtCalib_Name.Text)

        If ValidLibName <> txtCalib_Name.Text Then
            bolVal = True
        End If

        If bolVal = True Then

            txtCalib_Name.Text = ValidLibName

            Dim ErrMessageFullStr As String = sInvalidFileNameMassage & csInvalidChars4FileName

            toolTip1.SetToolTip(txtCalib_Name, ErrMessageFullStr)
            LbLNext.Text = ErrMessageFullStr
            LbLWork2_is_Visible_Start_time = GetTickCount()
            LbLNext.Visible = True
            bolVal = False
        Else
            LbLNext.Text = cNext2
        End If


        ' Do_BackColor compares the box with sCur_Calib_Name. Both of its branches store the box's
        ' current text in sCur_Calib_Name_New.
        New_txtCalib_Name_text = CStr(sender.Text)

        If Do_BackColor(sender, sCur_Calib_Name) = True Then
            sCur_Calib_Name_New = CStr(sender.Text)
        Else
            sCur_Calib_Name_New = New_txtCalib_Name_text
        End If

    End Sub

    ''' <summary>
    ''' Packs one to three characters into the low 24 bits, with the first character in the highest
    ''' byte. Example: "ABC" gives 65, then 65&lt;&lt;8 + 66 = 16706, then 16706&lt;&lt;8 + 67 =
    ''' 4276803 (hex 414243). An empty string or one longer than 3 returns 0.
    ''' </summary>
    Private Function Get_Int32_From_3_Chars(ByVal s3_Chars As String) As Int32
        'Returns a 24-bit Integer-32 from up to 3 ASC characters 
        Dim i As Byte
        Dim code As Byte
        Dim ind As Int16
        Dim sum As Int32
        Dim Sss As String

        sum = 0
        ind = s3_Chars.Length
        If ind > 3 Or ind < 1 Then : Return 0
        Else
            For i = 0 To ind - 1
                code = Asc(s3_Chars.Substring(i, 1))
                sum = sum + code
                If i < (ind - 1) Then : sum = sum << 8
                End If
            Next i
            Return sum
        End If


    End Function

    ''' <summary>
    ''' Splits the name into three-character groups and stores them in slots 0 to 8 of iCalib_Name
    ''' for the current channel. A zero slot follows the last group as a terminator, and names over
    ''' 27 characters are cut to 27. Example: "Scale01" (7 characters) fills slots 0 and 1 with
    ''' "Sca" and "le0", slot 2 with "1", and slot 3 with 0.
    ''' </summary>
    Private Sub Get_Int32_Array_From_Clib_Name(ByVal Calib_Name As String)
        Dim i As Integer
        Dim Len_of_string As Integer
        Dim Number_of_full_integers As Integer
        Dim Max_Number_of_integers As Integer
        Dim Number_of_ss As Integer
        Dim remainder As Integer
        Dim sss As String

        Len_of_string = Calib_Name.Length
        Max_Number_of_integers = 9

        If Len_of_string > Max_Number_of_integers * 3 Then : Len_of_string = Max_Number_of_integers * 3
        End If

        remainder = Len_of_string Mod 3
        Number_of_full_integers = Len_of_string \ 3

        For i = 0 To Number_of_full_integers - 1
            sss = Calib_Name.Substring(3 * i, 3)
            iCalib_Name(i, giCurChan) = Get_Int32_From_3_Chars(sss)
        Next i

        Number_of_ss = Number_of_full_integers
        If remainder > 0 Then
            ' The leftover one or two characters start right after the last full group. For names
            ' cut to 27 characters the remainder is always 0, so this branch never reads past the
            ' cut.
            sss = Calib_Name.Substring(Len_of_string - remainder)
            iCalib_Name(Number_of_ss, giCurChan) = Get_Int32_From_3_Chars(sss)
            iCalib_Name(Number_of_full_integers + 1, giCurChan) = 0
        Else
            iCalib_Name(Number_of_full_integers, giCurChan) = 0
        End If

    End Sub

    ''' <summary>
    ''' Reads slots 0 to 10 of the current channel until the first zero slot and joins the unpacked
    ''' groups. It relies on the zero terminator written by Get_Int32_Array_From_Clib_Name.
    ''' </summary>
    Private Function Get_Clib_Name_From_Int32_Array() As String
        Dim i As Integer
        Dim Temp_str As String
        Dim Result_str As String

        Result_str = ""
        For i = 0 To 10
            Temp_str = ""
            If iCalib_Name(i, giCurChan) = 0 Then : Return Result_str
            Else
                Temp_str = Get_3_Chars_From_Int32(iCalib_Name(i, giCurChan))
                Result_str = Result_str & Temp_str
            End If
        Next
        Return Result_str
    End Function

    ''' <summary>
    ''' Takes the low byte, prepends it as a character and shifts right by 8, repeating up to three
    ''' times. Zero bytes are skipped without shifting, so a short group such as hex 31 yields just
    ''' "1". Example: hex 414243 yields C, then B, then A, giving "ABC".
    ''' </summary>
    Private Function Get_3_Chars_From_Int32(ByVal int_32 As Int32) As String
        Dim Mask As Int32
        Dim Number As Int32
        Dim i As Integer
        Dim Temp_str As String

        Dim Loc_int_32 As Int32


        Loc_int_32 = int_32

        Mask = &HFF
        Temp_str = ""

        For i = 0 To 2
            Number = Loc_int_32 And Mask
            If Number <> 0 Then
                Temp_str = Chr(Number) & Temp_str
                Loc_int_32 = Loc_int_32 >> 8
            End If
        Next i

        ' After three shifts, a value made from nonzero character codes is 0, so this adds a
        ' character only for values wider than 24 bits or ones stopped by a zero byte.
        If Loc_int_32 > 0 Then
            Number = Loc_int_32 And Mask
            Temp_str = Chr(Number) & Temp_str
        End If

        Return Temp_str

    End Function

    ''' <summary>
    ''' Writes each character's decimal Asc code into one digit string and pads it to an even length
    ''' with "1". Each two-digit pair p at offset i then becomes Chr(i + 120 - p). Example: "AB"
    ''' gives "6566", then Chr(120-65)="7" and Chr(2+120-66)="8", so the result is "78".
    ''' </summary>
    Public Function Get_Check_Sum_4_Library_Old(ByVal Param_String As String) As String
        Dim i As Integer
        Dim Len_i As Integer
        Dim Param_String_tr As String
        Dim Param_String_num As String
        Dim Param_String_out As String
        Dim Num_of_chars As Integer

        Param_String_tr = Param_String
        Param_String_num = ""
        Param_String_out = ""

        Len_i = Param_String_tr.Length

        For i = 0 To Len_i - 1
            Param_String_num = Param_String_num & Asc(Param_String_tr.Substring(i, 1))
        Next i

        Len_i = Param_String_num.Length

        If (Len_i Mod 2) = 1 Then
            Param_String_num = Param_String_num & "1"
            Len_i = Len_i + 1


        End If

        Len_i = Param_String_num.Length
        Param_String_out = ""
        For i = 0 To Len_i - 2 Step 2
            Param_String_out = Param_String_out & Chr(CInt(i + 120 - CDbl(Param_String_num.Substring(i, 2))))
        Next i

        Get_Check_Sum_4_Library_Old = Param_String_out

        Exit Function

    End Function

    ''' <summary>
    ''' Joins the checksum inputs without separators, in the order of the library lines. The name is
    ''' not included, and the unit index is used as FindString returns it. Example: index 2,
    ''' capacity 1000, max 500, resolution index 3, zero 12345, gain 1.234 and unit 0 give
    ''' "210005003123451.2340".
    ''' </summary>
    Private Function Get_Check_Sum_C_ParamString() As String
        Dim Parameter_String As String

        Dim i As Integer

        Parameter_String = ""

        i = CbxLoadCellmV_V.FindString(CbxLoadCellmV_V.Text)
        If i < 0 Then : i = 0
        End If

        Parameter_String = Parameter_String & i.ToString
        Parameter_String = Parameter_String & txtLoadCellsCapacity.Text
        Parameter_String = Parameter_String & txtMaximumLoad.Text
        Parameter_String = Parameter_String & Get_Resolution_Index(CSng(CbxResolution.Text))
        Parameter_String = Parameter_String & Zero_A2D_Final.ToString
        Parameter_String = Parameter_String & Gain_Final
        Parameter_String = Parameter_String & Cbx_Unit.FindString(Cbx_Unit.Text)
        Get_Check_Sum_C_ParamString = Parameter_String

    End Function

    ''' <summary>
    ''' Returns 0 when the user answers No, when bad fast-digital parameters are flagged, or on an
    ''' exception. It returns ciFlag_StartZeroNLSAStatus after a CalibType 2 save or when the user
    ''' chooses to exit, and 1 when the user stays on the form. Each Exit Function taken before a
    ''' value is assigned returns the Integer default 0, as the port checks do.
    ''' </summary>
    Public Function Try_Save_To_Bord( _
                ByVal CalibType As Integer, _
                ByVal Btn_Save2Board As System.Windows.Forms.Button, _
                ByVal Progress_Bar1 As System.Windows.Forms.ProgressBar) As Integer
        Dim iTimerCounter As Integer
        Dim Response As DialogResult
        Dim ProgressBar_boundaries As Integer
        Dim scale As Integer
        Dim LibraryName As String
        Dim LibraryFullPathName As String
        Dim i As Integer
        Try
            If Is_LCIC_Port(m_LCICPort) = False Then
                Exit Function
            End If

            ' Update_PW_Timeout is called on both sides of each confirmation dialog in this
            ' method.
            Update_PW_Timeout()

            Response = talsatecMsgBox(CommonMessages.cAttention, cAreUsureUwant2Calibrate, MBX.MsgBxBtn.YesNo, MBX.MsgBxFocus.Button2, MBX.MsgBxIcon.Warning)

            Update_PW_Timeout()
            Do_current_protocoll("MessageBox [Yes][No]" & cAreUsureUwant2Calibrate)
            Application.DoEvents()

            ' On No, the step controls, the parameter group and the text boxes are re-enabled so
            ' the values can be edited, and the method returns 0.
            If Response = DialogResult.No Then : Do_current_protocoll("[No]")
                GrSteps.Enabled = True
                btnBack.Enabled = True
                btnNext.BackColor = Color.Red
                btnCancel.Enabled = True
                If ChkFast_digital_calibration.Checked = True Then
                    If CalibType <> 2 Then
                        btnNext.BackColor = Color.Red
                    End If
                End If
                Do_txt_enabled(True)
                GrBoxParameters.Enabled = True
                btnNext.Enabled = True

                Try_Save_To_Bord = 0
                Exit Function
            Else
                Do_current_protocoll("[Yes]")
                LbLNext.Visible = False
                ' When FLag_Version_Before_Param_Locked is clear, FLag_TMP_Save_Board is raised
                ' and Get_Right_To_Save is called. A pending ciFlag_WgtZeroNLSAStatus is also
                ' promoted to ciFlag_YesZeroNLSAStatus. That promoted status makes the check
                ' before Do_Calibration call DoZeroTableSize(0) and then reset the status to 0.
                If FLag_Version_Before_Param_Locked = True Then
                    FLag_TMP_Save_Board = False
                Else
                    FLag_TMP_Save_Board = True

                    If iFlag_CurrZeroNLSAStatus = ciFlag_WgtZeroNLSAStatus Then
                        iFlag_CurrZeroNLSAStatus = ciFlag_YesZeroNLSAStatus
                    End If
                    Get_Right_To_Save()
                End If
                Progress_Bar1.Visible = True
                Progress_Bar1.Value = 0
                ProgressCounter = 0
                Save_Calibration_Flag = True

                New_Date_calib = Now()

                Dim Year_str As String = New_Date_calib.Year.ToString

                ' The date is packed as MMDDYY, using month*10000 + day*100 + the last two digits
                ' of a four-digit year. The time is packed as HHMM, so 14:05 gives 1405. Both
                ' values stay far below 2^24, so Single holds them exactly.
                fNew_Date_calib = CSng(10000 * New_Date_calib.Month + 100 * New_Date_calib.Day + CDbl(Year_str.Substring(2, 2)))
                fNew_Time_calib = 100 * New_Date_calib.Hour + New_Date_calib.Minute


                ProgressCounter = 0
                ProgressBar_boundaries = Progress_Bar1.Maximum
                Progress_Bar1.Maximum = ProgressBar_boundaries
                scale = ProgressCounter
                ProgressCounter = scale
                ProgressBarLC.Visible = True

                Flag_Fast_dig_Bad_Pram = False

                If iFlag_CurrZeroNLSAStatus = ciFlag_YesZeroNLSAStatus Then
                    DoZeroTableSize(0)
                    iFlag_CurrZeroNLSAStatus = 0

                End If

                ' Fast digital calibration reports progress on ProgressBarLC. Otherwise it uses
                ' the bar passed in by the caller.
                If ChkFast_digital_calibration.Checked = True Then
                    Do_Calibration(CalibType, ProgressBarLC)
                Else
                    Do_Calibration(CalibType, Progress_Bar1)
                End If


                If CalibType = 2 Then
                    'Disable buttons after Save to Library...
                    DisableButtonsAfterSaveLib(False)
                End If

                ' The flag is cleared just before the calibration call. If it was raised during
                ' that call, the method returns 0 before any library save or protocol logging.
                If Flag_Fast_dig_Bad_Pram = True Then
                    Try_Save_To_Bord = 0
                    Exit Function
                End If

                ProgressBarLC.Visible = False
                ProgressBarLC.Value = 0




                If FLag_PARAM_LOCK_CORRECT_PW = True Then
                    FLag_TMP_Save_Board = True
                End If

                ' Save to library ...
                If CalibType = 1 Then
                    ' Only CalibType 1 with "save to library" ticked writes the file. The
                    ' directory is created if missing, and an existing file of that name is
                    ' replaced. An exception rethrown by Save_Calib_2_Library ends in this
                    ' method's Catch.
                    If ChkSave2Library.CheckState = CheckState.Checked Then
                        Library_File_name = txtCalib_Name.Text & ".Lbr"
                        LibraryFullPathName = Full_Library_Dir_name & "\" & Library_File_name
                        If Directory.Exists(Full_Library_Dir_name) = False Then
                            Directory.CreateDirectory(Full_Library_Dir_name)
                        End If
                        Save_Calib_2_Library(LibraryFullPathName)
                    End If
                End If

                ProgressBar_boundaries = Progress_Bar1.Maximum
                Progress_Bar1.Maximum = ProgressBar_boundaries
                scale = ProgressCounter
                ProgressCounter = scale

                ' Each protocol line pairs a label caption with the value currently shown next to
                ' it, so the log matches what the form displays.
                Protocoll_String = LbLLoadCellmV_V.Text & " = " & CbxLoadCellmV_V.Text & vbCrLf
                Protocoll_String = Protocoll_String & "Unit = " & Cbx_Unit.Text & vbCrLf
                Protocoll_String = Protocoll_String & LbLLoadCellsCapacity.Text & " = " & txtLoadCellsCapacity.Text & vbCrLf
                Protocoll_String = Protocoll_String & LbLMaximumLoad.Text & " = " & txtMaximumLoad.Text & vbCrLf
                Protocoll_String = Protocoll_String & LbLResolution.Text & " = " & CbxResolution.Text & vbCrLf
                Protocoll_String = Protocoll_String & LbLCounter.Text & " = " & LbLCounterD.Text & vbCrLf
                Protocoll_String = Protocoll_String & LbLZeroA2DC.Text & " = " & LbLZeroA2D.Text & vbCrLf
                Protocoll_String = Protocoll_String & LbLGainC_NC.Text & " = " & LbLGain_NC.Text & vbCrLf
                Protocoll_String = Protocoll_String & LbLWeight_C.Text & " virt. = " & LbLWeight.Text & vbCrLf

                Do_current_protocoll(Protocoll_String)

                AfterCalibration_flag = True

                Progress_Bar1.Visible = False
                GrSteps.Enabled = True

                ' A CalibType 2 save ends here. It shows an OK-only success message, sets
                ' iFlag_After_Lib_Calib, hides the library form and returns
                ' ciFlag_StartZeroNLSAStatus, skipping the timed wait and the exit question.
                If CalibType = 2 Then
                    ParamLockPW.Update_PW_Timeout()
                    Delay(1000)
                    Response = talsatecMsgBox(Messages.sCongratulations, Messages.sSuccessInCalibration & vbCrLf & Messages.sClickOK_toContinue, MBX.MsgBxBtn.Ok, MBX.MsgBxFocus.Button3, MBX.MsgBxIcon.Information)
                    iFlag_After_Lib_Calib = ciFlag_StartZeroNLSAStatus
                    ParamLockPW.Update_PW_Timeout()
                    DisableButtonsAfterSaveLib(False)
                    Lib_Calib_Form.Hide()
                    Save_Calibration_Flag = False
                    Try_Save_To_Bord = ciFlag_StartZeroNLSAStatus
                    Exit Function
                End If

                ' The wait defaults to 20 steps. After more than 5 timing samples with
                ' CurrentTimingValue below 0.5, it becomes 20*(2 - value) steps. Each step waits
                ' CInt(500/n) ms, so the total stays near 500 ms. Example: value 0.25 gives 35
                ' steps of 14 ms, or 490 ms.
                iTimerCounter = 20
                ProgressBar1.Visible = True
                If TimingCounter > 5 Then
                    If CurrentTimingValue < 0.5 Then
                        iTimerCounter = CInt(20 * (2 - CurrentTimingValue))
                    End If
                End If

                For i = 1 To iTimerCounter
                    Application.DoEvents()
                    ' The bar shows (i-1)/n of its maximum, so the last step stops one step short
                    ' of full. With 20 steps and Maximum 100, it goes 0 to 95.
                    ProgressBar1.Value = CInt((i - 1) / iTimerCounter * ProgressBar1.Maximum)
                    Delay(CInt(500 / iTimerCounter))
                Next i

                ProgressBar1.Visible = False

                ParamLockPW.Update_PW_Timeout()

                ' In fast digital mode, Next and Cancel are locked and the in-process flag is set
                ' while the exit question is open. The flag is cleared again on the stay-on-form
                ' path.
                If ChkFast_digital_calibration.Checked = True Then
                    Flag_Fast_dig_calibInProcess = True
                    btnNext.Enabled = False
                    btnCancel.Enabled = False
                End If

                Response = talsatecMsgBox(Messages.sCongratulations, Messages.sSuccessInCalibration & vbCrLf & Messages.sDoYouWantToExit, MBX.MsgBxBtn.YesNo, MBX.MsgBxFocus.Button2, MBX.MsgBxIcon.Information)

                ParamLockPW.Update_PW_Timeout()
                Do_current_protocoll("MessageBox [Yes][No]" & Messages.sSuccessInCalibration & vbCrLf & "Do you want to exit ?")
                Application.DoEvents()

                GrBoxParameters.Enabled = False
                If ChkFast_digital_calibration.Checked = True Then
                    btnLibrary.Enabled = False
                    btnNext.Enabled = False
                End If

                ' On Yes, the caller receives ciFlag_StartZeroNLSAStatus and the form is left as
                ' set above.
                If Response = DialogResult.Yes Then : Do_current_protocoll("[Yes]")

                    Try_Save_To_Bord = ciFlag_StartZeroNLSAStatus
                    Exit Function
                Else

                    btnNext.Enabled = False


                    LbLNext.Text = csAfterCalibration

                    ' At step 2 with fast digital calibration shown and ticked, one extra wait
                    ' runs on ProgressBarLC at 250 ms per step, about 5 s for 20 steps. At step 5,
                    ' Back is disabled and Flag_End_CALIb_NoExit is set.
                    If CurStep = 2 Then
                        If ChkFast_digital_calibration.Visible = True Then
                            If ChkFast_digital_calibration.Checked = True Then
                                btnNext.Enabled = False
                                btnBack.Enabled = False
                                btnNext.BackColor = btnBack.BackColor

                                LbLNext.Visible = True
                                ProgressBarLC.Visible = True
                                For i = 1 To iTimerCounter
                                    Application.DoEvents()
                                    ProgressBarLC.Value = CInt((i - 1) / iTimerCounter * ProgressBarLC.Maximum)
                                    Delay(250)
                                Next i
                                ProgressBarLC.Visible = False

                            End If
                        End If
                    Else
                        If CurStep = 5 Then
                            btnBack.Enabled = False

                            Flag_End_CALIb_NoExit = True

                        End If

                    End If

                    ' Without fast digital calibration, the wait runs on ProgressBar1, also at 250
                    ' ms per step.
                    If ChkFast_digital_calibration.Checked = False Then
                        ProgressBar1.Visible = True
                        For i = 1 To iTimerCounter
                            Application.DoEvents()
                            ProgressBar1.Value = CInt((i - 1) / iTimerCounter * ProgressBar1.Maximum)
                            Delay(250)
                        Next i
                        ProgressBar1.Visible = False
                    End If


                    Do_current_protocoll("[No]")
                    Save_Calibration_Flag = False

                    ' The port is checked again after the waits. If it is gone, the method returns
                    ' 0 and leaves the controls as they are.
                    If Is_LCIC_Port(m_LCICPort) = False Then
                        Exit Function
                    Else

                        Do_txt_enabled(True)
                        ProgressBar1.Value = 0

                        If ChkFast_digital_calibration.Checked = True Then

                            ' ProgressBarLC is initialised only for fast digital calibration at
                            ' step 2. The Init_Deinit_ProgressBarLC(False) call after the
                            ' parameter read runs in every case.
                            If CurStep = 2 Then
                                btnBack.Enabled = False
                                Init_Deinit_ProgressBarLC(True)
                            End If
                        End If

                        Read_All_Calib_Parameters(2)

                        FLag_TMP_Save_Board = False

                        Init_Deinit_ProgressBarLC(False)

                        ProgressBar1.Visible = False
                        lblErrMessage.Visible = False
                        lblErrMessage.Text = ""
                        ' After the read, the weight is shown in DLED_Weight instead of LbLWeight,
                        ' and only Next stays disabled, so the user can go back, open the library
                        ' or cancel.
                        DLED_Weight.Visible = True
                        LbLWeight.Visible = False
                        AfterCalibration_flag = True

                        btnNext.Enabled = False
                        LbLNext.Text = csAfterCalibration
                        btnBack.Enabled = True

                        btnLibrary.Enabled = True

                        Do_txt_enabled(True)
                        GrBoxParameters.Enabled = True
                        Me.ProgressBarLC.Visible = True
                        Me.ProgressBarLC.Value = 0
                        btnCancel.Enabled = True
                        Flag_Fast_dig_calibInProcess = False
                        If ChkFast_digital_calibration.Visible = True Then
                            LbLNext.Text = ""
                            LbLNext.Refresh()
                        End If

                        Try_Save_To_Bord = 1
                        Exit Function
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, including one rethrown from Save_Calib_2_Library, clears the three save
            ' flags. It also hides all three progress bars, re-enables the navigation and
            ' parameter controls, shows the message and returns 0.
            Print_Exceptions("Try_Save_To_Bord", ex.ToString)
            Save_Calibration_Flag = False
            FLag_TMP_Save_Board = False
            Flag_Fast_dig_calibInProcess = False
            Progress_Bar1.Visible = False
            ProgressBarLC.Visible = False
            ProgressBar1.Visible = False
            GrSteps.Enabled = True
            GrBoxParameters.Enabled = True
            Do_txt_enabled(True)
            btnBack.Enabled = True
            btnNext.Enabled = True
            btnCancel.Enabled = True
            MessageBox.Show(ex.Message, cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Try_Save_To_Bord = 0

        End Try

    End Function

    ''' <summary>
    ''' Each keystroke in the name box calls Update_PW_Timeout, as the other user actions in this
    ''' form do.
    ''' </summary>
    Private Sub txtCalib_Name_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCalib_Name.KeyPress
        Update_PW_Timeout()
    End Sub
End Class
