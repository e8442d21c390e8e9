' Turns a raw weight into text that matches the selected display resolution, handles the exit and
' baud/sampling-rate menu commands, writes new baud and sampling rates to the board, waits through
' the board reset, and loads setpoint parameters into the setpoint form. Weight formatting runs as
' a fixed chain: a resolution index gives a resolution string and a decimal count, trailing zeros
' are split off that string to build a Format pattern, and the value is rounded to the resolution
' step before the zeros are appended back. Board changes first write a command; Do_Board_Reset
' then sends reset commands, waits through about 110 delay cycles for the board at the new baud
' rate, and updates the shared baud-rate and RS485 address fields. Much of the state lives in
' form-wide flags and fields, such as the pending save and baud flags, the password lock and the
' setpoint-ready flags.
#Region " Imports "

Imports System.Threading
Imports System.ComponentModel


#End Region ' Imports

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

#Region " Consts and Vars"


#End Region ' Consts and Vars


#Region " Utilities "

    ''' <summary>
    ''' Chains four helpers: the index gives a resolution string and a start decimal count,
    ''' GetNewFormat splits trailing zeros off the resolution and builds a Format pattern, and
    ''' GetFinalStrain rounds the value to the resolution step and appends the zeros back. The order
    ''' matters because each step reads the ByRef outputs of the step before it.
    ''' </summary>
    Private Function Get_WeightInReosolutionFormat(ByVal Strain As Single, ByVal ResolutionIndex As Byte) As String
        'Convert The number to the format of the resolution
        '--------------------------------------------------
        Dim StartDecimal As Byte
        Dim lastDigits, FinalFormat, NewStrain As String
        Dim FinalDecimal As Byte
        Dim strFinalResolution As String
        Dim FinalResolution As String
        '*****************************
        Call GetFinalResolution(ResolutionIndex, strFinalResolution)
        StartDecimal = GetDecimals(ResolutionIndex)
        Call GetNewFormat(StartDecimal, strFinalResolution, FinalDecimal, FinalResolution _
                                                                               , FinalFormat, lastDigits)
        Call GetFinalStrain(Strain, StartDecimal, FinalDecimal, FinalResolution _
                                      , lastDigits, FinalFormat, NewStrain)
        Return NewStrain
    End Function

    ''' <summary>
    ''' Receives the resolution already stripped of its trailing zeros (lastDigits) and the matching
    ''' pattern NewFormat. The resolution string selects one of three rounding rules: plain Format
    ''' rounding for steps of 1, rounding to an even last digit for steps of 2, and a
    ''' nearest-multiple search for steps of 5.
    ''' </summary>
    Private Sub GetFinalStrain(ByVal sngStrain As Single, ByVal StartDecimal As Byte, ByVal FinalDecimal As Byte, ByVal strFinalResolution As String _
                                , ByVal lastDigits As String, ByVal NewFormat As String, ByRef strFinalStrain As String)

        Dim sngNewStrain As Single
        Dim i As Integer
        Dim NewStartDecimal As Byte
        Dim LokFinalStrain As Byte
        Dim sngDifference As Single
        Dim FirstStatistic, SecondStatistic As Single
        '&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&

        LokFinalStrain = FinalDecimal
        ' Decimal codes above 4 mean a whole-number resolution with trailing zeros. The value is
        ' divided by 10^(code-10) so that only the leading digit is rounded; for example, code 12
        ' turns 3456 into 34.56, which is later formatted as "35" and followed by lastDigits "00".
        ' LokFinalStrain is forced to 0 so that the 5-step branch works on whole numbers.
        Select Case StartDecimal
            Case Is <= 4
            Case Else
                NewStartDecimal = StartDecimal - 10
                LokFinalStrain = 0
                sngStrain = sngStrain / 10 ^ NewStartDecimal
        End Select

        Select Case strFinalResolution
            Case "1", "0.1", "0.01", "0.001", "0.0001"
                ' Format rounds to the pattern's decimals, which already match the step; for
                ' example, 1.2345 with "0.00" gives "1.23".
                strFinalStrain = Format(sngStrain, NewFormat) & lastDigits
            Case "0.0002", "0.002", "0.02", "0.2", "2"
                Dim strNewSTrain As String
                Dim LastDigit As Byte

                ' Rounds to the step's decimal place first, then moves an odd last digit to the
                ' neighbouring even one on the side of the original value. With "0.02", 1.234
                ' formats as 1.23, which is below 1.234, so 0.01 is added to give 1.24; 1.226 also
                ' formats as 1.23, which is above it, so 0.01 is subtracted to give 1.22.
                strNewSTrain = Format(sngStrain, NewFormat)
                sngNewStrain = CSng(strNewSTrain)
                strNewSTrain = Right_VB7(strNewSTrain, 1)
                ' Subtracting 48 from the ASCII code turns the final digit character into its
                ' numeric value.
                LastDigit = Asc(strNewSTrain) - 48
                If (LastDigit Mod 2) <> 0 Then
                    Dim RES As String
                    ' Half the step equals one unit of the last shown digit, which is the distance
                    ' from an odd digit to an even one.
                    RES = Val(strFinalResolution) / 2
                    If sngNewStrain < sngStrain Then
                        sngNewStrain = sngNewStrain + CDbl(RES)
                    Else
                        sngNewStrain = sngNewStrain - CDbl(RES)
                    End If
                End If
                strFinalStrain = Format(sngNewStrain, NewFormat) & lastDigits
            Case "0.0005", "0.005", "0.05", "0.5", "5", "0.050", "0.500"

                sngNewStrain = sngStrain
                If LokFinalStrain <> 0 Then
                    ' Builds the multiplier that truncates to one decimal place coarser than the
                    ' step. For "0.05", Right gives "05", "105"/10 is 10.5, and the Integer
                    ' assignment rounds half to even to give 10, so 1.23 truncates to a base of
                    ' 1.2.
                    i = ("1" & Right_VB7(strFinalResolution, LokFinalStrain)) / 10
                    sngStrain = Int(sngNewStrain * i) / i

                Else
                    ' With no decimals the base is truncated to the tens; for example, 37 becomes
                    ' 30 for a step of 5.
                    i = 10 ^ (LokFinalStrain + 1)
                    sngStrain = Int(sngNewStrain / i) * i
                End If

                ' The candidates are base, base+step and base+2*step, and the branch below picks
                ' the one nearest the original value. With step 0.05 and base 1.2, 1.21 gives
                ' 1.20, 1.23 gives 1.25, 1.26 gives 1.25, and 1.28 gives 1.30.
                FirstStatistic = sngStrain + Val(strFinalResolution)
                SecondStatistic = sngStrain + 2 * Val(strFinalResolution)
                sngDifference = FirstStatistic - sngNewStrain
                ' The exact Single comparison holds only when the value already lies on base+step.
                If sngDifference = 0 Then
                    sngNewStrain = FirstStatistic
                Else
                    If sngDifference > 0 Then
                        If sngDifference > sngNewStrain - sngStrain Then
                            sngNewStrain = sngStrain
                        Else
                            sngNewStrain = FirstStatistic
                        End If
                    Else
                        If System.Math.Abs(sngDifference) > SecondStatistic - sngNewStrain Then
                            sngNewStrain = SecondStatistic
                        Else
                            sngNewStrain = FirstStatistic
                        End If
                    End If
                End If
                Dim strNewSTrain As String
                strNewSTrain = Format(sngNewStrain, NewFormat)
                strFinalStrain = strNewSTrain & lastDigits
        End Select

        ' When the result has no decimals and starts with "0", the appended zeros are dropped so
        ' that zero shows as a single "0"; for example, "0" & "00" becomes "0".
        If LokFinalStrain = 0 Then
            If Left_VB7(strFinalStrain, 1) = "0" Then
                strFinalStrain = "0"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the first i characters; String.Substring throws ArgumentOutOfRangeException when s
    ''' is shorter than i, unlike Right_VB7.
    ''' </summary>
    Private Function Left_VB7(ByVal s As String, ByVal i As Integer) As String
        Return s.Substring(0, i)
    End Function


    ''' <summary>
    ''' Maps a resolution index to a decimal count, with indices grouped in threes that share a
    ''' count. Results 0 to 4 are real decimal places, while results above 4 encode a whole-number
    ''' resolution with (result-10) trailing zeros, as GetNewFormat and GetFinalStrain decode them.
    ''' Indices 134 to 139 all give 3.
    ''' </summary>
    Private Function GetDecimals(ByVal indexResol As Byte) As Byte

        Select Case indexResol

            Case 0, 1, 2
                GetDecimals = 4
            Case 3, 4, 5, 134, 135, 136, 137, 138, 139
                GetDecimals = 3
            Case 6, 7, 8
                GetDecimals = 2
            Case 9, 10, 11
                GetDecimals = 1
            Case 12, 13, 14
                GetDecimals = 0
            Case 15, 16, 17
                GetDecimals = cN11_Time
            Case 18, 19, 20
                GetDecimals = 12
            Case 21, 22, 23
                GetDecimals = 13
            Case 24, 25, 26
                GetDecimals = 14
            Case 27
                GetDecimals = 15
            ' Unknown indices show a message and fall back to 4 decimals.
            Case Else
                MsgBox("Bad decimal Resolution Index" & indexResol)
                GetDecimals = 4
                indexResol = 0
        End Select


    End Function

    ''' <summary>
    ''' Indices up to LastResolutionIndex read ResolutionCalib directly. Indices 134 to 139 reuse
    ''' entries 6 to 11: 134 to 136 append one "0" and 137 to 139 append "00", so 134 gives entry 6
    ''' plus "0". Any other index shows a message and gives "1".
    ''' </summary>
    Private Sub GetFinalResolution(ByVal bytResolutionIndex As Byte, ByRef strFinalResolution As String)
        'Code from SetPoints

        Dim strFinal As String
        If bytResolutionIndex < 0 Then
            MsgBox("Index of Array <0")
            Return
        End If

        If bytResolutionIndex <= GlobalConsts.LastResolutionIndex Then
            strFinal = GlobalConsts.ResolutionCalib(bytResolutionIndex)
        Else
            If bytResolutionIndex >= 134 And bytResolutionIndex <= 139 Then
                If bytResolutionIndex <= 136 Then
                    strFinal = GlobalConsts.ResolutionCalib(bytResolutionIndex - 128) & "0"
                Else
                    strFinal = GlobalConsts.ResolutionCalib(bytResolutionIndex - 128) & "00"
                End If
            Else
                MsgBox("Index of Array out of limits")
                strFinal = "1"
                strFinalResolution = strFinal
            End If
        End If
        strFinalResolution = strFinal
    End Sub

    ''' <summary>
    ''' Moves trailing zeros from the resolution into lastDigits so the number itself is formatted
    ''' only to its significant step, and builds the matching "0.000"-style pattern.
    ''' </summary>
    Private Sub GetNewFormat(ByVal StartDecimal As Byte, ByVal StartResolution As String, ByRef FinalDecimal As Byte, ByRef FinalResolution As String _
                              , ByRef FinalFormat As String, ByRef lastDigits As String)
        'So, we have the sepoint as String, Start/End Decimal
        '-----------------------------------------------------------------
        '1. Initialization
        '2. Cut the zeros from the end
        '3. Update the FinalDecimal
        '4. Create the Format: 0.0000
        FinalDecimal = StartDecimal
        FinalResolution = StartResolution
        ' For decimal resolutions, two trailing zeros are removed if present, otherwise one. For
        ' example, "0.500" at 3 decimals becomes "0.5" with 1 decimal and lastDigits "00", and
        ' "0.050" becomes "0.05" with 2 decimals and lastDigits "0".
        If StartDecimal <= 4 Then
            lastDigits = Right_VB7(StartResolution, 2)
            If lastDigits = "00" Then
                FinalResolution = Left_VB7(StartResolution, 3)

                FinalDecimal = StartDecimal - 2
            Else
                lastDigits = Right_VB7(StartResolution, 1)
                If lastDigits = "0" Then
                    FinalResolution = Left_VB7(StartResolution, 4)

                    FinalDecimal = StartDecimal - 1
                Else
                    lastDigits = ""
                End If
            End If
        Else
            ' Whole-number codes keep only the leading digit and move the (code-10) trailing
            ' characters into lastDigits; for example, "200" at code 12 gives "2" plus "00",
            ' formatted with "0".
            lastDigits = Right_VB7(StartResolution, StartDecimal - 10)
            FinalResolution = Left_VB7(StartResolution, 1)
            FinalDecimal = 0
        End If

        ' A single character gives the pattern "0"; a string whose second character is a dot gets
        ' "0." plus FinalDecimal zeros, so "0.05" gives "0.00".
        If Len(FinalResolution) > 1 Then
            If Mid(FinalResolution, 2, 1) = "." Then
                Dim strDecimals As String
                strDecimals = New String("0"c, FinalDecimal)
                FinalFormat = "0." & strDecimals
            End If
        Else
            FinalFormat = "0"
        End If

    End Sub

    ''' <summary>
    ''' Returns the last i characters, or "" when s is shorter, so callers can probe short strings
    ''' such as "1" without an exception.
    ''' </summary>
    Private Function Right_VB7(ByVal s As String, ByVal i As Integer) As String
        Dim Len As Integer

        Len = s.Length
        If Len >= i Then
            Return s.Substring(Len - i)
        Else
            Return ""
        End If

    End Function
#End Region ' Utilities

#Region " Menu Events "

    ''' <summary>
    ''' Refuses to close while a board save or a baud-rate change is pending. Otherwise it asks for
    ''' confirmation and either ends the application or sets e.Cancel.
    ''' </summary>
    Private Sub FrmLCIC_Closing(ByVal e As System.ComponentModel.CancelEventArgs)
        Dim Prompt As String

        If Save_Board_Flag = True Then
            e.Cancel = True
            Exit Sub
        End If
        If New_baudRate_Flag = True Then
            e.Cancel = True
            Exit Sub
        End If

        ' The long prompt, which includes the changed-data warning, is used only when
        ' Are_data_changed reports unsaved changes; otherwise the short question is used.
        Prompt = PleaseNote & vbCrLf
        Prompt = Prompt & sAreUsure2ExitXXchangedData1 & vbCrLf
        Prompt = Prompt & sAreUsure2ExitXXchangedData2 & vbCrLf
        Prompt = Prompt + vbCrLf + csAreUsureUwant2Exit
        If Are_data_changed() Then
            gsAreUsureUwant2Exit = Prompt
        Else
            gsAreUsureUwant2Exit = csAreUsureUwant2Exit
        End If

        If gWarningBeforeExit(Me, "?") Then   'OK- Exit
            Do_End_Application()
            Exit Sub
        Else
            e.Cancel = True
        End If

    End Sub


    ''' <summary>
    ''' Refreshes the password timeout before Close starts the form's closing sequence.
    ''' </summary>
    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        Update_PW_Timeout()
        Me.Close()

    End Sub


    ''' <summary>
    ''' Asks the user to confirm the rate shown in the clicked menu item's Text, which replaces the
    ''' "XXXXX" placeholder. No is the default button, and only Yes records the new rate and sets
    ''' the flags.
    ''' </summary>
    Private Sub Check_menu_SamplingRate(ByVal sender As Object)
        Dim sTemp As String
        Dim NewSamplinRate As DialogResult

        Me.Refresh()
        Update_PW_Timeout()
        sTemp = sNewSamplingRate_WarningLeft & " " & sNewSamplingRate_WarningRight
        sTemp = sTemp.Replace("XXXXX", CStr(sender.Text))
        NewSamplinRate = MessageBox.Show(sTemp, cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        Update_PW_Timeout()
        Me.Refresh()
        Select Case NewSamplinRate
            Case Windows.Forms.DialogResult.Yes
                sTemp = sender.Text
                ' Numeric text is taken as the rate; non-numeric text containing "17578" maps to
                ' cSR17578Max, and any other text leaves iNewSamplingRate unchanged.
                If IsNumeric2(sTemp) Then
                    iNewSamplingRate = Convert.ToInt32(sTemp)
                Else
                    If sTemp.IndexOf("17578") >= 0 Then
                        iNewSamplingRate = cSR17578Max
                    End If
                End If
                ' FLag_TMP_Save_Board is raised only when Flag_PARAM_LOCK_CORRECT_PW is set.
                New_SampRate_Flag = True
                If Flag_PARAM_LOCK_CORRECT_PW Then
                    FLag_TMP_Save_Board = True
                End If
                Me.BringToFront()
            Case Else
                Application.DoEvents()
                Me.Focus()
                Me.Refresh()
                Exit Sub
        End Select

        ' The clicked item is kept in SamplingRateSENDER, and Flag_Sampling_Rate is cleared, only
        ' after confirmation.
        SamplingRateSENDER = sender
        Flag_Sampling_Rate = ""
        Application.DoEvents()
        Me.Focus()
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Every baud-rate item passes the clicked item to Check_menu_Baudrate.
    ''' </summary>
    Private Sub MenuBR19200_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBR19200.Click
        Check_menu_Baudrate(sender)
    End Sub
    Private Sub MenuBR38400_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBR38400.Click
        Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR57600_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBR57600.Click
        Check_menu_Baudrate(sender)
        ' Only the 57600 item also stores its sender in New_Baudrate, after the check.
        New_Baudrate = sender
    End Sub


    Private Sub MenuBR115200_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBR115200.Click
        Check_menu_Baudrate(sender)
    End Sub
    ''' <summary>
    ''' Unlike the other baud-rate handlers, this one has no Handles clause linking it to a menu
    ''' item.
    ''' </summary>
    Private Sub MenuBR230400_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR28800_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBR28800.Click
        Check_menu_Baudrate(sender)
    End Sub
#End Region ' Menu Events

#Region "Saving Changes"


    ''' <summary>
    ''' Writes the new rate with W115 and reads it back with R115 into LBLWork. The board is reset
    ''' only if the read-back value differs from the previous iSPI_Baudrate; an unchanged value
    ''' calls DoStop instead.
    ''' </summary>
    Private Sub SaveNewBaudrate2Board(ByVal NewBaudRate As Integer)
        Dim Old_Board_Baudrate As Integer

        Get_Right_To_Save()
        Old_Board_Baudrate = iSPI_Baudrate
        Dim strCmdOutput As String
        Dim strReadOutput As String

        Write_LCIC_WIM("W115" & vbCr & NewBaudRate.ToString("0") & vbCr, LBLWork, "0", strCmdOutput)

        Read_LCIC_WIM("R115" & vbCr, LBLWork, "0", strReadOutput, "115200")

        ' CInt throws if the read-back text in LBLWork is not numeric.
        iSPI_Baudrate = CInt(LBLWork.Text)
        iBaudRateCur = iBaudRateCur
        If Old_Board_Baudrate = iSPI_Baudrate Then
            DoStop()
            Exit Sub
        End If
        Do_Board_Reset(NewBaudRate)
    End Sub

    ''' <summary>
    ''' Converts the rate to its parameter-20 code, writes it, resets the board at the current baud
    ''' rate, and reads the rate back so the display shows what the board holds.
    ''' </summary>
    Private Sub SaveNewSampRate2Board(ByVal NewSampRate As Integer)
        Dim iNewSampRate As Integer

        iNewSampRate = GetNewSampRatePar20(NewSampRate)

        Dim strCmdOutput As String
        Write_LCIC_WIM(cW20_SamplingRate & iNewSampRate.ToString("0") & vbCr, LBLWork, "0", strCmdOutput)
        Do_Board_Reset(iBaudRateCur)

        ReadSampRate()
    End Sub

    ''' <summary>
    ''' Resets the board and waits for it to come back while showing progress. During the wait it
    ''' moves communication to NewBaudRate and rechecks the RS485 address.
    ''' </summary>
    Private Sub Do_Board_Reset(ByVal NewBaudRate As Integer)
        Dim New_iFirstRS485Address_Is_Exist As Boolean
        Dim j As Integer
        Dim ComResponse As String = ""

        Thread.Sleep(cSR200)
        ProgressBar1.Value = 5
        ProgressBar1.Visible = True
        ProgressBar1.Maximum = 100
        Application.DoEvents()

        ' LbLBaudRate's colour shows the command results: yellow for a failed "x" and blue for
        ' success, then red for a failed "S" and green for success.
        If Not Do_High_Speed_LCIC_WIM_Command("x", ComResponse) Then
            LbLBaudRate.BackColor = Color.Yellow
        Else
            LbLBaudRate.BackColor = Color.Blue
        End If
        LbLBaudRate.Refresh()

        Delay(1000)

        If Not Do_High_Speed_LCIC_WIM_Command("S", ComResponse) Then
            LbLBaudRate.BackColor = Color.Red
            iBaudRateCur = iBaudRateCur
        Else
            LbLBaudRate.BackColor = Color.Green
        End If

        Application.DoEvents()

        New_iFirstRS485Address_Is_Exist = False

        lblErrMessage.Visible = True
        lblErrMessage.Text = csRS485Please_Wait0
        ' The loop runs about 110 cycles of Delay(cSR4000_B) plus 100, however soon the board
        ' answers. Exceptions inside an iteration are swallowed, so a failed step does not end the
        ' wait.
        For j = 1 To 110
            Try
                Delay(cSR4000_B)
                Application.DoEvents()
                ProgressBar1.Value = j
                ' From cycle 31 onward, while a positive RS485 address is known and no port has
                ' been confirmed yet, the current baud switches to NewBaudRate. Ports whose name
                ' lacks "USB port COM" are then probed with Is_LCIC_Port.
                If j > 30 Then
                    If Not iFirstRS485Address <= 0 Then
                        If Not New_iFirstRS485Address_Is_Exist Then
                            iBaudRateCur = NewBaudRate
                            If Not sShortPortName.IndexOf("USB port COM") < 0 Then
                            Else
                                If Is_LCIC_Port(m_CommPort.Port) Then
                                    New_iFirstRS485Address_Is_Exist = True
                                End If
                            End If
                        End If
                    End If
                End If
                ' At cycle 40 the port is closed and "x" is retried at the new baud up to 15
                ' times. A success stops the retries and is logged only when the reply lacks "ms".
                If j = 40 Then
                    m_CommPort.Close()
                    iBaudRateCur = NewBaudRate
                    Dim Cntr As Integer = 0
                    Do
                        If Do_High_Speed_LCIC_WIM_Command("x", ComResponse) Then
                            If ComResponse.IndexOf("ms") < 0 Then
                                Add_to_LogFile("Do_Board_Reset() (True) Exit_counter = " & Cntr)
                            End If
                            Exit Do
                        End If
                        Cntr += 1
                        If Cntr >= 15 Then Exit Do
                        Add_to_LogFile("Do_Board_Reset() (False) Exit_counter = " & Cntr)
                    Loop
                End If
            Catch ex As Exception
            End Try
            Delay(100)
        Next
        ProgressBar1.Value = ProgressBar1.Maximum
        ' If i_RS485_address differs from iFirstRS485Address, it is adopted. A confirmed LCIC port
        ' gets a brief yellow flash of lblErrMessage; otherwise DoStop is called.
        If Not iFirstRS485Address = i_RS485_address Then
            iFirstRS485Address = i_RS485_address
            If Is_LCIC_Port(m_LCICPort) Then
                lblErrMessage.Visible = True
                lblErrMessage.BackColor = Color.Yellow
                lblErrMessage.Refresh()
                Application.DoEvents()
                Delay(100)
                lblErrMessage.BackColor = Color.White
            Else
                DoStop()
            End If
        End If
        LbLBaudRate.BackColor = GrCommunication.BackColor
        ProgressBar1.Visible = False
        lblErrMessage.Text = ""
        lblErrMessage.Visible = False
        A2D_WGT_Flag = True
    End Sub

#End Region ' Saving Changes

#Region " Main Menu & MDIChild Events "

    ''' <summary>
    ''' Disables the menu item and opens a new setpoint form. The WiM mode controls are shown only
    ''' for card versions above 3121 and below cSR4000, and are then laid out.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSetpoints.Click
        Dim s As String
        MenuSetpoints.Enabled = False

        Update_PW_Timeout()

        SPActive_Flag = False
        SetpointForm = New frmSetPoints()
        SetpointForm.Show()


        Dim iWiM_modeIndication_is_Set As Boolean
        iWiM_modeIndication_is_Set = ((iCard_version_EX > 3121) And iCard_version_EX < cSR4000)

        SetpointForm.LbLWiM_modeIndication.Visible = iWiM_modeIndication_is_Set
        SetpointForm.txtWiM_modeIndication.Visible = iWiM_modeIndication_is_Set
        SetpointForm.ChkEnableGenSPinMode.Visible = iWiM_modeIndication_is_Set

        ' The label and the checkbox sit 50 pixels to the right of the save button's right edge,
        ' and the text box follows the label.
        Dim GAP As Integer = 50
        SetpointForm.LbLWiM_modeIndication.Left = GAP + SetpointForm.btnSaveToBord.Left + SetpointForm.btnSaveToBord.Width
        SetpointForm.txtWiM_modeIndication.Left = SetpointForm.LbLWiM_modeIndication.Left + SetpointForm.LbLWiM_modeIndication.Width
        SetpointForm.ChkEnableGenSPinMode.Left = GAP + SetpointForm.btnSaveToBord.Left + SetpointForm.btnSaveToBord.Width

        ' Editing is enabled according to Flag_PARAM_LOCK_CORRECT_PW.
        SetpointForm.Do_txt_enabled(Flag_PARAM_LOCK_CORRECT_PW)


        ' The tooltip lists mode 0 and modes 1 to 4, each built from GrOutput_Txt with its "XXXXX"
        ' placeholder replaced by the output number.
        s = TooltipsSettings.Tip_WiM_modeIndicationTxt & vbCrLf
        s = s & TooltipsSettings.sNone0 & " " & vbCrLf
        s = s & "1: " & GrOutput_Txt.Replace("XXXXX", "1") & " " & vbCrLf
        s = s & "2: " & GrOutput_Txt.Replace("XXXXX", "2") & " " & vbCrLf
        s = s & "3: " & GrOutput_Txt.Replace("XXXXX", "3") & " " & vbCrLf
        s = s & "4: " & GrOutput_Txt.Replace("XXXXX", "4") & " " & vbCrLf
        SetpointForm.toolTipSP.SetToolTip(SetpointForm.txtWiM_modeIndication, s)
        SetpointForm.toolTipSP.SetToolTip(SetpointForm.LbLWiM_modeIndication, s)

        s = TooltipsSettings.TipChkEnableGenSPinModeTxt
        SetpointForm.toolTipSP.SetToolTip(SetpointForm.ChkEnableGenSPinMode, s)
    End Sub
#End Region ' Main Menu & MDIChild Events
    ''' <summary>
    ''' Loads the WiM mode, the enable flag, and each output's mode and setpoint from the board into
    ''' SetpointForm. Flag_SP_form_ready and Flag_Read_Setpoint_parameters stay False, and
    ''' Flag_Before_Read_Board_SP stays True, until every read has finished.
    ''' </summary>
    Sub Read_Setpoint_parameters()
        Dim strCmdOutput As String
        Dim i As Byte
        Dim i0 As Boolean

        Flag_SP_form_ready = False
        Flag_Read_Setpoint_parameters = False
        SetpointForm.ProgressBar1.Visible = True
        SetpointForm.ProgressBar1.Maximum = 100
        SetpointForm.ProgressBar1.Value = 0
        SetpointForm.Flag_Before_Read_Board_SP = True
        ' CInt throws if the R116 text is not numeric.
        Read_LCIC_WIM("R116" & vbCr, SetpointForm.txtWiM_modeIndication, "0", strCmdOutput, "0")
        iWiMmodeIndication = CInt(SetpointForm.txtWiM_modeIndication.Text)

        ' This sets the WiM controls' visibility again, by an exact card-version match, replacing
        ' whatever MenuItem1_Click set whenever this runs afterwards.
        i0 = (gsSelsCard_version = gc3WIM_Card_version3)
        SetpointForm.txtWiM_modeIndication.Visible = i0
        SetpointForm.LbLWiM_modeIndication.Visible = i0
        SetpointForm.ChkEnableGenSPinMode.Visible = i0
        Read_LCIC_WIM("R121" & vbCr, SetpointForm.txtWork, "0", strCmdOutput, "0")

        ' An R121 value of zero unchecks the box and stores 0; any other value checks it and
        ' stores 10. The old and new values are then equal, so no change is pending.
        If CDbl(SetpointForm.txtWork.Text) = 0 Then
            SetpointForm.ChkEnableGenSPinMode.CheckState = CheckState.Unchecked
            iOldEnabledSPinWiMmode = 0
        Else
            SetpointForm.ChkEnableGenSPinMode.CheckState = CheckState.Checked
            iOldEnabledSPinWiMmode = 10
        End If
        iNewEnabledSPinWiMmode = iOldEnabledSPinWiMmode
        SetpointForm.ChkEnableGenSPinMode.BackColor = SetpointForm.BackColor

        ' SPCurrIndex is set to each output before its reads. Each output adds 20 to the progress
        ' bar, which reaches 80 after the loop.
        For i = 1 To 4

            SPCurrIndex = i
            Read_LCIC_WIM(R_OutputMode(i), OUTSTR(i).CbxOutputMode, "0", strCmdOutput, D_OutputMode(i))
            CbxOutputMode_OldText(i) = OUTSTR(i).CbxOutputMode.Text
            ' Manual mode stores 0 and disables the setpoint box; any other mode text stores 1 and
            ' enables it.
            If CbxOutputMode_OldText(i) = cManual Then
                OUTSTR(i).iOutputMode = 0
                OUTSTR(i).txtSetpoint.Enabled = False
            Else
                OUTSTR(i).iOutputMode = 1
                OUTSTR(i).txtSetpoint.Enabled = True
            End If
            OUTSTR(i).StartOutModeBackColor = OUTSTR(i).CbxOutputMode.BackColor

            SetpointForm.ProgressBar1.Value += 10
            ' The setpoint is read using sCurResolutionFormat, and CSng then parses the text into
            ' fSetpoint.
            Read_LCIC_WIM(R_Setpoint(i), OUTSTR(i).txtSetpoint, sCurResolutionFormat, strCmdOutput, D_Setpoint(i))
            SetpointForm.ProgressBar1.Value += 10

            OUTSTR(i).fSetpoint = CSng(OUTSTR(i).txtSetpoint.Text)

        Next i

        SetpointForm.ProgressBar1.Value += 10
        ' The final value comes from this form's ProgressBar1.Maximum, not SetpointForm's.
        SetpointForm.ProgressBar1.Value = ProgressBar1.Maximum
        Delay(cSR300)
        SetpointForm.ProgressBar1.Visible = False
        ' The save button starts disabled after a fresh load.
        Do_mm_button_Enabled(SetpointForm.btnSaveToBord, False)

        Flag_Read_Setpoint_parameters = True
        SetpointForm.Flag_Before_Read_Board_SP = False
        Flag_SP_form_ready = True
    End Sub

    ''' <summary>
    ''' Keeps the previous and current output status strings from Read_I_O_Status("O") and redraws
    ''' only when the current one has at least 4 characters. Any exception is ignored.
    ''' </summary>
    Private Sub Do_Outputs()
        Try
            Prev_Output_Status_String = Cur__Output_Status_String
            Cur__Output_Status_String = Read_I_O_Status("O")
            If Cur__Output_Status_String.Length < 4 Then
            Else
                Show_Outputs_Status()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
