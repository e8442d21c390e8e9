' Reads one channel's calibration parameters from the board, checks each value against a range and
' shows it in this form, and rounds strain values to a resolution step. Read_All_Calib_Parameters
' first reads the channel count and each channel's calibration date and time. In start mode it
' waits for the welcome form and a channel choice before reading that channel's parameters in a
' fixed order. Each value that is out of range or not numeric is replaced by a default and marked
' in Board_Param_Is_Default, and the accepted values are copied into paired _old/_new fields. The
' remaining routines show weight overflow and underflow and build the zero-A2D tooltip.
Option Strict Off
Option Explicit On

Imports SELVENIXWinLib.Win.Classes
Imports SELVENIXWinLib.Win.Consts
Imports SELVENIXWinLib.Win.Convertions
Imports SELVENIXWinLib.Win.DateTimeFormatting
Imports SELVENIXWinLib.Win.Messages
Imports SELVENIXWinLib.Win.Tooltips

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rounds sngStrain to the step given by strFinalResolution, formats it with NewFormat and
    ''' appends lastDigits, returning the text through strFinalStrain. For a resolution not listed
    ''' in any case, strFinalStrain keeps the value the caller passed in.
    ''' </summary>
    Private Sub GetFinalStrain(ByVal sngStrain As Single, ByVal StartDecimal As Byte, ByVal FinalDecimal As Byte, ByVal strFinalResolution As String, ByVal lastDigits As String, ByVal NewFormat As String, ByRef strFinalStrain As String)

        Dim Digit As Byte, DecimalIncrement As Integer, WholeIncrement As Integer
        Dim NewFinalDecimal As Byte, lngTemp As Integer
        Dim sngTemp As Single, sngOldStrain As Single, sngIntegerStrain As Single, sngNum2 As Single
        Dim str1 As String, str As String, Decimal1 As Byte

        NewFinalDecimal = FinalDecimal

        ' A StartDecimal above 4 scales the strain down by 10^(StartDecimal-10) and forces zero
        ' decimals; for example, a StartDecimal of 12 divides by 100.
        If StartDecimal <= 4 Then
        Else
            'make StrainDecimal for strain more then 1000000
            Decimal1 = StartDecimal - 10
            NewFinalDecimal = 0
            sngStrain = sngStrain / 10 ^ Decimal1
        End If

        'Check whether Strain Rounding (Resolution Setting) is such that 
        'there are more decimals present than required
        Select Case strFinalResolution

            ' Resolutions that are a power of ten need only the rounding done by Format.
            Case Is = "1", "0.1", "0.01", "0.001", "0.0001"
                strFinalStrain = Format(sngStrain, NewFormat) & lastDigits
            Case Is = "0.0002", "0.002", "0.02", "0.2", "2"
                'Using Format and Manual Rounding
                'Example 
                '      For Resolution 0.02 :   0.142 -> 0.14 and 0.148 -> 0.15

                str1 = Format(sngStrain, NewFormat)
                ' sngOldStrain holds the formatted value, so the raw sngStrain can still be
                ' compared with it to find which way Format rounded.
                sngOldStrain = CSng(str1)
                str1 = Right_VB7(str1, 1)
                ' The last formatted character, offset by cA_WIM_AUTOZERO_WGT_LO_N, gives the
                ' parity test that decides whether the value is off the even step.
                Digit = Asc(str1) - cA_WIM_AUTOZERO_WGT_LO_N
                ' On an odd digit the value moves half a resolution toward the raw strain; for
                ' "0.02" the shift is 0.01.
                If Digit Mod 2 <> 0 Then
                    str = CStr(Val(strFinalResolution) / 2)
                    If sngOldStrain < sngStrain Then
                        sngOldStrain = sngOldStrain + CDbl(str)
                    Else
                        sngOldStrain = sngOldStrain - CDbl(str)
                    End If
                End If

                strFinalStrain = Format(sngOldStrain, NewFormat) & lastDigits
            ' Chooses the nearest of three candidates: the truncated base, the base plus one
            ' resolution, and the base plus two resolutions.
            Case Is = "0.0005", "0.005", "0.05", "0.5", "5", "0.050", "0.500"
                'Display in Half Point (0.0005 0.0005 ... 0.000 ...) 
                'Using Format and Manual Rounding
                sngOldStrain = sngStrain

                'Find the Strain Digits on the Right of Decimal Point
                If NewFinalDecimal <> 0 Then
                    ' For "0.05" with two decimals, "1"&"05" gives 105 and 105/10 = 10.5, which
                    ' CInt rounds to 10, so the base is the strain truncated to one decimal: 0.37
                    ' becomes 0.3.
                    lngTemp = CInt(CDbl("1" & Right_VB7(strFinalResolution, NewFinalDecimal)) / 10)
                    sngIntegerStrain = Int(sngStrain * lngTemp) / lngTemp
                Else
                    ' With no decimals the divisor is 10, so the base is the strain truncated to
                    ' tens: for resolution "5", 47 becomes 40.
                    lngTemp = CInt(10 ^ (NewFinalDecimal + 1))
                    sngIntegerStrain = Int(sngStrain / lngTemp) * lngTemp
                End If

                'get new resolution 0.001+0.001=0.002
                sngOldStrain = sngIntegerStrain + Val(strFinalResolution)

                'get new resolution 0.001+0.001+0.001=0.003		
                sngNum2 = sngIntegerStrain + (2 * Val(strFinalResolution))

                ' Example for "0.05" and strain 0.37: the candidates are 0.35 and 0.40, sngTemp =
                ' -0.02, and 0.02 is not above 0.03, so the result is 0.35. For 0.39 the result is
                ' 0.40, and for 0.31 it is 0.30.
                sngTemp = sngOldStrain - sngStrain

                If sngTemp = 0 Then
                    sngStrain = sngOldStrain
                ElseIf sngTemp > 0 Then
                    ' A positive gap means the first step is above the strain, so the result falls
                    ' back to the base when the base is nearer.
                    If sngTemp > (sngStrain - sngIntegerStrain) Then
                        sngStrain = sngIntegerStrain
                    Else
                        sngStrain = sngOldStrain
                    End If
                Else
                    ' A negative gap means the strain is past the first step, so it goes to the
                    ' second step when that one is nearer; for resolution "5", 49 gives 50 and 47
                    ' gives 45.
                    If System.Math.Abs(sngTemp) > (sngNum2 - sngStrain) Then
                        sngStrain = sngNum2
                    Else
                        sngStrain = sngOldStrain
                    End If
                End If

                str = Format(sngStrain, NewFormat)
                strFinalStrain = str & lastDigits

            Case Else
                'Do Nothing
        End Select

        ' With no decimals, any result whose first character is "0" is reduced to just "0".
        If NewFinalDecimal = 0 Then
            If Left_VB7(strFinalStrain, 1) = "0" Then
                strFinalStrain = "0"
            End If
        End If

        If CSng(strFinalStrain) < -100 Then
        End If

    End Sub

    ''' <summary>
    ''' Returns the last i characters, or an empty string when s is shorter than i.
    ''' </summary>
    Private Function Right_VB7(ByVal s As String, ByVal i As Integer) As String
        Dim len1 As Integer
        Dim temp1 As String
        len1 = s.Length
        If len1 >= i Then
            temp1 = s.Substring(len1 - i)
        Else
            temp1 = ""
        End If
        Right_VB7 = temp1
    End Function
    ''' <summary>
    ''' The caller must pass an i no larger than the length of s, because Substring throws on a
    ''' longer count.
    ''' </summary>
    Private Function Left_VB7(ByVal s As String, ByVal i As Integer) As String
        Dim temp1 As String
        temp1 = s.Substring(0, i)
        Left_VB7 = temp1
    End Function

    ''' <summary>
    ''' Start_End_mode 1 runs the interactive start path (welcome form and channel choice); any
    ''' other value reads the parameters for the channel already in giCurChan and reports progress
    ''' on Master_M_Form.
    ''' </summary>
    Public Sub Read_All_Calib_Parameters(ByVal Start_End_mode As Integer)
        Dim strAnswer As String
        GlobalConsts.Init_Resolution()
        Init_Calib_Name_R_Command()
        Read_LCIC_WIM3("R356" & vbCr, "356", LBLWork, "0", strAnswer)
        ' The board's answer to R356 must be an integer string here; CInt throws otherwise.
        REAL_NumberOfChannels = CInt(strAnswer)


        Dim i As Integer
        For i = 1 To 4
            ' ReadDateTimeCalib fills LbLDate and LbLTime for channel i, and the per-channel
            ' arrays are read back from those labels, so the two calls must stay in this order.
            ReadDateTimeCalib(i)
            '*******************
            ChannelCalibDate(i) = GetDateAsDD_MM_YYYY(CInt(LbLDate.Text))
            ChannelCalibTime(i) = GetTimeAsHH_mm(CInt(LbLTime.Text))
            '*******************
        Next i


        Dim F_SEL_PRT_Visible As Boolean
        Dim strForm As System.Windows.Forms.Form

        If Start_End_mode = 1 Then    'start??
            F_SEL_PRT_Visible = zast2.Visible
            zast2.Welcome_Load()  'Form Loaded but not Visible

            strForm = zast2
            'Bring Form on Top of Other Forms
            'This Step is Must

            Try
                strForm.BringToFront()
            Catch ex As Exception
                System.Diagnostics.Debugger.Break()
            End Try

            ' Flag_GoTo_Cont -------------------------------------
            If iFlag_Channel_Changed = 0 Then
                ' Busy-waits while pumping messages until the welcome form sets Flag_GoTo_Cont;
                ' nothing else ends this loop.
                While True
                    System.Windows.Forms.Application.DoEvents()
                    If zast2.Flag_GoTo_Cont Then Exit While
                End While
                '----------------------------------------------------------
                Dim FrmSelectChannel1 As FrmSelectChannel = New FrmSelectChannel
                ' The dialog is modal, so SelectedChannel2 is read only after the user closes it.
                FrmSelectChannel1.ShowDialog()
                ' Mono leaves the other windows disabled when a modal dialog ends by Hide, as this one does.
                zast2.Enabled = True : Me.Enabled = True : F_SEL_PRT.Enabled = True
                giCurChan = FrmSelectChannel1.SelectedChannel2
            Else
                '--------------------------------------------------------------
                strForm.Visible = True

                ' When a channel change is pending, the flag value picks channel 1 to 4 directly,
                ' with no dialog; any other value leaves giCurChan unchanged.
                If iFlag_Channel_Changed = ciFlag_StartZeroNLSAStatus Then
                    giCurChan = 1
                End If

                If iFlag_Channel_Changed = 22 Then
                    giCurChan = 2
                End If

                If iFlag_Channel_Changed = 33 Then
                    giCurChan = 3
                End If

                If iFlag_Channel_Changed = A2D_Stability_buffer Then
                    giCurChan = 4
                End If


            End If

            ' Without a pending library calibration, the welcome form shows which channel was
            ' chosen; after one it is hidden and the flag is cleared.
            If iFlag_After_Lib_Calib = 0 Then
                zast2.LBLClick.Text = "Selected Channel is " & CStr(giCurChan)
                zast2.LBLClick.Visible = True
                zast2.BringToFront()
            Else
                If iFlag_After_Lib_Calib = ciFlag_StartZeroNLSAStatus Then
                    zast2.Hide()
                    iFlag_After_Lib_Calib = 0
                End If
            End If
            '--------------------------------------------------------
            StartCalibCounter = 0
        Else
            strForm = Master_M_Form
        End If


        ' Every per-channel address array below is indexed by giCurChan, so the channel must be
        ' set before any of those reads.
        SetChannel(giCurChan)

        Dim Old_i As Integer
        ' Each progress call advances the bar by one sixteenth of its maximum.
        Dim StepSize As Single = (F_SEL_PRT.ProgressBar1.Maximum / 16)

        fStarWelcomeWidth = zast2.Width
        fStarWelcomeHeight = zast2.Height
        ' Old_i starts at 0 and goes up by one before each ChangeFormSize call, giving each stage
        ' its own index starting at 1.
        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)

        Add_Step_Show_ProgrBar(strForm, StepSize)

        Dim Is_Default As Boolean = False
        ReadCalibrationName(strForm, Old_i, StepSize)

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)


        Dim sAddrss As String
        Get_Serial_Number()
        System.Windows.Forms.Application.DoEvents()

        '*****************************************
        sAddrss = getRAddr(1)
        ' strAnswer keeps this load-cell mV/V answer through Read_Filters, which does not take it,
        ' until the combo parse below.
        Read_LCIC_WIM3(sAddrss, getiAddr(1), LBLWork, "0.000", strAnswer)
        Read_Filters()
        'Read  Load cell mV/V options 

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)


        ' Accepts a mV/V code from 0 to 3 and falls back to 0, recording in Is_Default whether the
        ' fallback was used.
        Read_Calib_Parameter_Combo(strAnswer, Is_Default, 0.0, 3.0, 0.0, fCurLoadCellmV_V, CbxLoadCellmV_V)

        Board_Param_Is_Default(1) = Is_Default
        Is_Default = False

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)

        Add_Step_Show_ProgrBar(strForm, StepSize)

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)

        '*****************************************
        'New Unit FORMAT Byte string
        Read_LCIC_WIM3(sR2_Unit_CH(giCurChan), sA2_Unit_CH(giCurChan), LBLWork, "0", strAnswer)

        ' Unit codes are accepted from -0.09 to 4.01, with 0 as the default.
        Read_Calib_Parameter_Combo(strAnswer, Is_Default, -0.09, 4.01, 0, fResponse, Cbx_Unit)

        Board_Param_Is_Default(2) = Is_Default
        Is_Default = False

        sCur_Unit = Cbx_Unit.Text
        Cbx_Unit.BackColor = System.Drawing.Color.White

        Add_Step_Show_ProgrBar(strForm, StepSize)

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)

        '*****************************************
        Read_LCIC_WIM3(sR5_Resolution_CH(giCurChan), sA5_Resolution_CH(giCurChan), LBLWork, "00", strAnswer)
        ' The first resolution read accepts codes 0 to 17 and falls back to 7; its format string
        ' is used to show the capacity and maximum load.
        If IsNumeric2(strAnswer) Then
            Try
                fResponse = System.Convert.ToSingle(strAnswer)
                If (0.0# <= fResponse) And (fResponse <= 17) Then
                Else
                    fResponse = 7
                    Is_Default = True
                End If
            Catch ex As Exception
                fResponse = 7
                Is_Default = True
            End Try
        Else
            fResponse = 7
            Is_Default = True
        End If
        Board_Param_Is_Default(5) = Is_Default
        Is_Default = False
        CbxResolution.Text = ResolutionCalib(fResponse)
        fCurResolution = CSng(CbxResolution.Text)
        sResolution_Format = Get_Resolution_Format(fCurResolution)

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)

        '*****************************************
        Read_LCIC_WIM2(sR3_TotalLoadCellCap_CH(giCurChan), txtLoadCellsCapacity, sResolution_Format, strAnswer, "10000")
        Add_Step_Show_ProgrBar(strForm, StepSize)
        ' Capacity must lie between 1 and cMaxFullLoadCell, and cMaxFullLoadCell is also its
        ' default.
        Read_Calib_Parameter_TextBox(strAnswer, Is_Default, 1, cMaxFullLoadCell, cMaxFullLoadCell, fCurLoadCellsCapacity, txtLoadCellsCapacity, sResolution_Format)
        Board_Param_Is_Default(3) = Is_Default
        Is_Default = False

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)

        '*****************************************
        Read_LCIC_WIM2(sR4_MaximumLoad_CH(giCurChan), txtMaximumLoad, sResolution_Format, strAnswer, "1000")
        Add_Step_Show_ProgrBar(strForm, StepSize)

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)

        '*****************************************
        Read_Calib_Parameter_TextBox(strAnswer, Is_Default, 1, cMaxLoadApplied, cMaxLoadApplied, fCurMaximumLoad, txtMaximumLoad, sResolution_Format)
        Board_Param_Is_Default(4) = Is_Default
        Is_Default = False

        fWGT_SPreal_Max = CStr(fCurMaximumLoad)
        fWGT_SPcard_Max = CStr(fCurMaximumLoad)

        Old_i = Old_i + 1
        ChangeFormSize(zast2, Old_i)

        ' The resolution is read a second time with a fallback of 11; this result overwrites the
        ' combo, default flag 5 and fCurResolution, and it supplies iResolutionCode.
        Read_LCIC_WIM2(sR5_Resolution_CH(giCurChan), LBLWork, "00", strAnswer, "7")
        Add_Step_Show_ProgrBar(strForm, StepSize)
        If IsNumeric2(strAnswer) Then
            Try
                fResponse = System.Convert.ToSingle(strAnswer)
                If (0.0# <= fResponse) And (fResponse <= 17) Then
                Else
                    fResponse = 11
                    Is_Default = True
                End If
            Catch ex As Exception
                fResponse = 11
                Is_Default = True
            End Try
        Else
            fResponse = 11
            Is_Default = True
        End If
        Board_Param_Is_Default(5) = Is_Default
        ' Yellow and red on the resolution combo mark a value that was replaced by a default.
        If Is_Default Then
            CbxResolution.BackColor = System.Drawing.Color.Yellow
            CbxResolution.ForeColor = System.Drawing.Color.Red
        End If
        Is_Default = False


        CbxResolution.Text = ResolutionCalib(fResponse)

        Dim iResolutionCode As Integer = 0
        iResolutionCode = fResponse
        fCurResolution = CSng(CbxResolution.Text)


        '*****************************************

        Read_LCIC_WIM2(sR6_Zero_A2D_CH(giCurChan), LbLZeroA2D_LC, "0000000", strAnswer, "0")
        Add_Step_Show_ProgrBar(strForm, StepSize)
        ' The zero A2D count is accepted from -7,000,000 to 7,000,000 and falls back to the lower
        ' limit.
        Read_Calib_Parameter_TextBox(strAnswer, Is_Default, -7000000, 7000000, -7000000, Zero_A2D_Final, LbLZeroA2D_LC, "0000000")
        Board_Param_Is_Default(6) = Is_Default
        Is_Default = False

        Zero_A2D_Final = CInt(LbLZeroA2D_LC.Text)
        Read_LCIC_WIM2(sR7_Gain_CH(giCurChan), LbLGainStep1Val, "0.0000000000", strAnswer, "0.0012345")

        If IsNumeric2(strAnswer) Then
            Try
                dGain_old = System.Convert.ToSingle(strAnswer)
                ' A gain in (0, 1] is kept as a Single and shown as its reciprocal rounded to an
                ' integer: 0.0012345 shows as 810.
                If (0# < dGain_old) And (dGain_old <= 1.0) Then
                    LbLGainStep1Val.Text = dGain_old.ToString("0.0000000000")
                    LbLGainStep1Val_Text = CSng(LbLGainStep1Val.Text)
                    LbLGainStep1Val.Text = (1 / dGain_old).ToString("0")
                Else
                    ' An out-of-range gain is shown as read and still kept in dGain_old, but it is
                    ' flagged as a default.
                    LbLGainStep1Val.Text = CStr(dGain_old)
                    Is_Default = True
                End If
            Catch ex As Exception
                LbLGainStep1Val.Text = CStr(0.01)
                Is_Default = True
            End Try
        Else
            ' With a non-numeric answer, the label gets 0.01 and dGain_old is read back from that
            ' label text, with 0.012345 used if the text does not parse.
            LbLGainStep1Val.Text = CStr(0.01)
            If IsNumeric2(LbLGainStep1Val.Text) Then
                dGain_old = CDbl(LbLGainStep1Val.Text)
            Else
                dGain_old = 0.012345
            End If
            Is_Default = True
        End If
        Board_Param_Is_Default(7) = Is_Default
        Is_Default = False

        Add_Step_Show_ProgrBar(strForm, StepSize)

        ReadDateTimeCalib(giCurChan) 'gets sDate_Time AND CALIB Counter #
        Add_Step_Show_ProgrBar(strForm, StepSize)
        Read_LCIC_WIM3(sR9_CalibNumber_CH(giCurChan), sA9_CalibNumber_CH(giCurChan), LbLCounterD, "0", strAnswer)
        If IsNumeric2(strAnswer) Then
            Try
                fResponse = System.Convert.ToSingle(strAnswer)
                ' Calibration counters from 0 to 10,000,000 are accepted; anything else shows 0
                ' and is flagged.
                If (0 <= fResponse) And (fResponse <= 10000000) Then
                    LbLCounterD.Text = fResponse.ToString("0")
                Else
                    LbLCounterD.Text = "0"
                    Is_Default = True
                End If
            Catch ex As Exception
                LbLCounterD.Text = "0"
                Is_Default = True
            End Try
        Else
            LbLCounterD.Text = "0"
            Is_Default = True
        End If

        Try
            iCalibrationNnumber = CInt(LbLCounterD.Text)
            txtCalibCounter.Text = CStr(iCalibrationNnumber)
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try

        ' Only the first counter read after a start-mode reset is kept as StartCalibCounter.
        If StartCalibCounter = 0 Then StartCalibCounter = iCalibrationNnumber

        sCur_Calib_Serial_Number_New = LbLCounterD.Text
        sCur_Calib_Serial_Number_Old = LbLCounterD.Text
        Board_Param_Is_Default(9) = Is_Default
        Is_Default = False

        Dim iDate As Integer, iTime As Integer
        iDate = CInt(LbLDate.Text)
        LbLDate.Text = Get_Date_as_Month_DD_Year(iDate)
        '*********************************
        iTime = CInt(LbLTime.Text)
        LbLTime.Text = Get_Time_as_HH_mm(iTime)

        Gain_Final = CStr(dGain_old)
        sCur_Calib_Name_old = sCur_Calib_Name
        sCur_Calib_Name_New = sCur_Calib_Name

        'set tooltips taxt to
        toolTip1.SetToolTip(LbLCalibrationNameD, sCur_Calib_Name)

        ' Each parameter is copied into matching _old and _new fields, so later edits change _new
        ' and can be compared with the values read from the board.
        iZeroA2D_Old = Zero_A2D_Final
        iZeroA2D_new = Zero_A2D_Final
        fCurResolution_old = fCurResolution
        fCurResolution_new = fCurResolution
        '**********************************************
        fCurMaximumLoad_old = fCurMaximumLoad
        fCurMaximumLoad_new = fCurMaximumLoad
        '******************************************
        fCurLoadCellsCapacity_old = fCurLoadCellsCapacity
        fCurLoadCellsCapacity_new = fCurLoadCellsCapacity

        '******************************************
        fcbxCurLoadCellmV_V_old = fCurLoadCellmV_V
        fcbxCurLoadCellmV_V_new = fCurLoadCellmV_V

        '******************************************
        sCur_Unit_old = sCur_Unit
        sCur_Unit_new = sCur_Unit

        dGain_new = dGain_old
        Show_Calibration_Efficiancy(lbLCalib_EfficiencyDold, CInt(LbLZeroA2D_LC.Text), CSng(txtMaximumLoad.Text), CSng(dGain_old), CSng(CbxResolution.Text))

        Dim sLCChans As String, sLCChansmVSymbol As String
        sLCChansmVSymbol = " mV/V"
        sLCChans = " " & Cbx_Unit.Text

        ' A mV/V value of 0 or less selects the combo item at that index and shows it without the
        ' " mV/V" suffix.
        If fCurLoadCellmV_V <= 0 Then
            CbxLoadCellmV_V.Text = CStr(CbxLoadCellmV_V.Items.Item(CInt(fCurLoadCellmV_V)))
            LbLLoadCellmV_V_S1_D.Text = (CbxLoadCellmV_V.Text)
        Else
            LbLLoadCellmV_V_S1_D.Text = (CbxLoadCellmV_V.Text) & sLCChansmVSymbol
        End If

        Add_Step_Show_ProgrBar(strForm, StepSize)

        Dim sTempFinalWeight As String
        'Get the final weight by ROUND RESOLUTION and STRING FOMAT
        sTempFinalWeight = Get_WeightInReosolutionFormat(fCurLoadCellsCapacity_old, iResolutionCode)
        LbLLoadCellsCapacity_S1_D.Text = sTempFinalWeight & sLCChans
        sTempFinalWeight = Get_WeightInReosolutionFormat(fCurMaximumLoad_old, iResolutionCode)
        LbLMaximumLoad_S1_D.Text = sTempFinalWeight & sLCChans
        LbLResolution_S1_D_unit.Text = CbxResolution.Text & sLCChans

        Dim Temp_Not_Calibrated As String
        Temp_Not_Calibrated = Create_Non_Calibrated_String()
        Dim str_Not_Calibrated As String
        str_Not_Calibrated = s_Board_not_calibrated

        '****************************************
        If (Temp_Not_Calibrated <> "") Then
            ' Any non-empty list of uncalibrated items is put in place of the XXXXX marker in the
            ' not-calibrated message.
            str_Not_Calibrated = str_Not_Calibrated.Replace("XXXXX", Temp_Not_Calibrated)
            Is_Default = True
        End If


        ' The non-linear table points are reset before the table size is read, and both happen
        ' only when the application supports non-linear scales.
        If Flag_AppLSupports_NonLinearScale Then
            Init_cW_NLC_A2Dpoints()
            Read_NLC_TableSize(strForm, StepSize)
        End If
        ' The reference calibration for Fast Digital Calibration: its check box shows when the board holds one.
        Read_SIM_CALIBRATION()


    End Sub

    ''' <summary>
    ''' Readings at or beyond ±8388408 show the overflow or underflow text. Otherwise CurStep
    ''' decides which of the LED or the label is visible, and the overflow flag is cleared.
    ''' </summary>
    Private Sub Overflow_test(ByVal a2d As Integer)

        If a2d >= 8388408 Then
            Do_Overflow_disable(False)
            LbLWeight.Text = csOverflow
        ElseIf a2d <= -8388408 Then
            Do_Overflow_disable(False)
            LbLWeight.Text = csUnderflow
        Else
            If CurStep = 1 Then
                DLED_Weight.Visible = True
            ElseIf CurStep = 5 Then
                ' In step 5 after a calibration, the LED is shown and Next is disabled with an
                ' explanation; otherwise a zero MaxProgrBar selects the LED and any other value
                ' selects the label.
                If AfterCalibration_flag Then
                    DLED_Weight.Visible = True
                    LbLWeight.Visible = False
                    btnNext.Enabled = False
                    LbLNext.Text = csAfterCalibration
                    LbLNext.Visible = True
                Else
                    If MaxProgrBar = 0 Then
                        DLED_Weight.Visible = True
                        LbLWeight.Visible = False
                    Else
                        DLED_Weight.Visible = False
                        LbLWeight.Visible = True
                    End If
                End If
            Else
                LbLWeight.Visible = False
            End If
            Overflow_Flag = False
            LbLWeight.ForeColor = System.Drawing.Color.Black
        End If

    End Sub

    ''' <summary>
    ''' FT True shows the LED, hides the label and clears Overflow_Flag; FT False does the reverse,
    ''' which is how the overflow path sets the flag.
    ''' </summary>
    Private Sub Do_Overflow_disable(ByVal FT As Boolean)
        DLED_Weight.Visible = FT
        LbLWeight.Visible = Not FT
        Overflow_Flag = Not FT
    End Sub

    Private Sub Do_ZeroA2D_Tip()

        ' The old tip always reflects the zero A2D label's current text.
        Old_ZeroA2D_Tip = gsOld_ZeroA2D__Tip & LbLZeroA2D_LC.Text

        Dim Final_Tooltip As String

        ' A new tip, when present, goes on a second line after a carriage return.
        If (New_ZeroA2D_Tip = "") Then
            Final_Tooltip = Old_ZeroA2D_Tip
        Else
            Final_Tooltip = Old_ZeroA2D_Tip & vbCr & New_ZeroA2D_Tip
        End If


        'set tooltips taxt to
        toolTip1.SetToolTip(LbLZeroZeroA2D, Final_Tooltip)
        ' The same text is set on the group and both buttons, so hovering any zero control shows
        ' the same old and new values.
        toolTip1.SetToolTip(GrZero, Final_Tooltip)
        toolTip1.SetToolTip(btnZero, Final_Tooltip)
        toolTip1.SetToolTip(btnReady, Final_Tooltip)
    End Sub

End Class
