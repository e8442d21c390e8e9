' Reads every parameter group back from the board into the form and lays out the form for each
' card type, showing progress as it goes. It also sends single raw commands over the serial port,
' checks replies and toggles between groups that share one screen position. The
' bReadAfterSave_Flag array, one entry per board address, is shared state: Init_ReadAfterSave_Flag
' fills it, and Read_LCIC_WIM_TXTBOX reads an address only while its entry is 1 and then clears
' it. The Output4 sub-form is built by Create_Output4_Form, filled by
' Read_FILL_OUTPUT4_Parameters, written by Save2Board_FILL_OUTPUT4_Parameters and released by
' Close_Output4_Form, which expects the three text boxes added to Coll at creation to still be the
' last three entries.
Imports NineRays.Windows.Forms
Imports System.IO.Ports
Imports System.Threading
Imports VB = Microsoft.VisualBasic


Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the parameter groups one after another, moving the progress bar up by a tenth of its
    ''' Maximum after most steps; with Maximum 100 the bar goes 10, 20, 30 and so on up to 70 before
    ''' the card-specific reads.
    ''' </summary>
    Private Sub Read_Param_from_Board()
        ErrorHiControl = LBLWork
        ErrorLoControl = LBLWork

        ProgressBar1.Visible = True
        ' The bar value is a fraction of Maximum, so these steps stay right whatever Maximum the
        ' designer set.
        ProgressBar1.Value = 0.1 * ProgressBar1.Maximum
        ' Marks the recovery-timeout address as due for reading; Read_LCIC_WIM_TXTBOX only reads
        ' an address whose entry is 1 and resets it to 0 afterwards.
        bReadAfterSave_Flag(cA_RecoveryTimeout) = 1
        ReadSPIRecovery_Timeout()
        Read_RS_485_address()
        ProgressBar1.Value = 0.2 * ProgressBar1.Maximum
        Read_Calib_Zero_and_Gain()
        ProgressBar1.Value = 0.3 * ProgressBar1.Maximum

        Read_Common_Parameters()
        ProgressBar1.Value = 0.4 * ProgressBar1.Maximum
        Read_Filters_Parameters2()
        Read_StaticModeParams()

        ProgressBar1.Value = 0.5 * ProgressBar1.Maximum
        Read_Auto_Zero_Parameters()

        ProgressBar1.Value = 0.6 * ProgressBar1.Maximum
        Read_Timeout_Start_GetResultIm()
        ProgressBar1.Value = 0.7 * ProgressBar1.Maximum

        ' Only some card versions have extra parameters; the COW, CATCH version 4 and CHECK cases
        ' read nothing more, and any version not listed also falls through silently.
        Select Case Me.gsSelsCard_version
            Case gc1FILL_Card_version1
                Read_FILL_Parameters()
            Case gc2COW_Card_version2

            Case gc3WIM_Card_version3
                Read_Wim_Parameters()
                ' The WIM card reads the static-mode parameters a second time, after its own WIM
                ' parameters.
                Read_StaticModeParams()
            Case gc4CATCH_Card_version4
            Case gc5CHECK_Card_version5

            Case gc6CATCH_Card_version6
                Read_CATCH_W_Parameters()

            Case gc7SORT_Card_version7
                Read_Sort_W_Parameters()
                Read_New_Sort_W_Parameters()
            Case "9"
                Read_FLW_Parameters()
        End Select
        ' When the splash form zast still exists, its own bar is pushed to 95 percent so it moves
        ' too while the main form reads.
        If Not zast Is Nothing Then
            zast.ProgressBar1.Visible = True
            zast.ProgressBar1.Value = 0.95 * zast.ProgressBar1.Maximum

            Delay(cSR200)
        End If
        ProgressBar1.Value = 0.8 * ProgressBar1.Maximum
        Delay(cSR200)
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Visible = False

        ' The error label is cleared only when no save to the board has started, so messages from
        ' a save in progress stay on screen.
        If iFlag_SaveToBoardStarted = 0 Then lblErrMessage.Text = ""

        If Validation_Test_Before_save2board() = False Then
        End If
    End Sub

    ''' <summary>
    ''' Sends the single command "S" through the high-speed command path; the reply lands in
    ''' sResponse.
    ''' </summary>
    Private Sub Do_Total_Board_Reset()
        Dim sResponse As String

        Do_High_Speed_LCIC_WIM_Command("S", sResponse)
    End Sub

    ''' <summary>
    ''' Sets the form up for the LiW card: hides the groups that card has no use for, puts the info
    ''' button exactly over the timeout group, shortens the title and narrows the form.
    ''' </summary>
    Private Sub Set_Gr_LIW_Param()

        GrParameters.Visible = False
        FraFillingDefinition.Visible = False
        Me.GrNewWimParam.Visible = False
        btnLiW_Information.Top = GrTimeout.Top
        btnLiW_Information.Left = GrTimeout.Left
        btnLiW_Information.Text = "LiW Info"
        btnLiW_Information.Width = (GrTimeout.Width)
        btnLiW_Information.Height = (GrTimeout.Height)

        Gr_Start_End_Mode.Visible = False
        btnLiW_Information.Visible = True
        Dim sTxt As String = Me.Text
        sTxt = sTxt.Replace("Version LCIC-4CH/", "Ver. ")
        Me.Text = sTxt

        ' The form is cut off at the right edge of the auto-zero group, with a right margin equal
        ' to the error label's left margin.
        Dim frm_Width As Integer = GrAutoZero.Left + GrAutoZero.Width + lblErrMessage.Left
        Me.Width = frm_Width
    End Sub

    ''' <summary>
    ''' Puts the zero-reset group at the filtering group's position; the two share one place on
    ''' screen and Show_Filtering decides which one shows.
    ''' </summary>
    Sub InitZeroResetParam()
        GrZeroResetTime.Top = GrFiltering.Top
        GrZeroResetTime.Left = GrFiltering.Left
    End Sub

    Private Sub GrZeroResetTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrZeroResetTime.Click
        Show_Filtering(True)
    End Sub

    Private Sub GrFiltering_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrFiltering.Click
        Show_Filtering(False)
    End Sub

    Private Sub txtInput3_ZT_sec_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput3_ZT_sec.TextChanged
        Txt_box_Changed(sender, fInput3_ZT_ms_min, fInput3_ZT_ms_max, fInput3_ZT_ms)
    End Sub

    Private Sub txtAverZeroTime_ms_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAverZeroTime_ms.TextChanged
        Txt_box_Changed(sender, fAverZeroTime_ms_min, fAverZeroTime_ms_max, fAverZeroTime_ms)
    End Sub

    Private Sub txtResetInp4Time_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResetInp4Time.TextChanged
        Txt_box_Changed(sender, fResetInp4Time_min, fResetInp4Time_max, fResetInp4Time)
    End Sub
    ''' <summary>
    ''' FT True shows the filtering group and hides the zero-reset group, False does the opposite.
    ''' </summary>
    Sub Show_Filtering(ByVal FT As Boolean)
        ' Switching is refused while the error label shows invalid data or an out-of-range
        ' message, so the group that holds the bad entry stays visible.
        If lblErrMessage.Text = CommonMessages.csInvalid_Data Then Exit Sub
        If (lblErrMessage.Text.IndexOf(CommonMessages.csValue_out_of_range) >= 0) Then
            Exit Sub
        End If
        GrZeroResetTime.Visible = Not FT
        GrFiltering.Visible = FT
        GrFiltering.Visible = FT

    End Sub
    Private Sub LbLFilter1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Show_Filtering(False)
    End Sub

    Private Sub LbLFilter2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Show_Filtering(False)
    End Sub

    Private Sub LbLDecimator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Show_Filtering(False)
    End Sub

    Private Sub LbLAverZeroTime_ms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbLAverZeroTime_ms.Click
        Show_Filtering(True)
    End Sub

    Private Sub LbLResetInp4Time_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbLResetInp4Time.Click
        Show_Filtering(True)
    End Sub

    Private Sub LbLInput3_ZT_sec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbLInput3_ZT_sec.Click
        Show_Filtering(True)
    End Sub

    Private Sub GrStabilization_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrStabilization.Click

    End Sub
    ''' <summary>
    ''' Tracks the lowest and highest LED weight over a time window and, once the window has passed,
    ''' shows cMinSamplingRate times (max - min) / setpoint 1 with three decimals, then starts a new
    ''' window.
    ''' </summary>
    Sub GetStabilizationDeltaWeight()
        Dim sVal As String = Get_Weight_for_LED()
        Dim fdelta_Wgt As Single
        Dim fAverage_wgt As Single
        ' An empty weight reading is skipped, so CSng never sees an empty string.
        If sVal = "" Then Exit Sub
        Dim fVal As Single = CSng(sVal)
        Dim fSampling_Rate As Single
        ' Only one bound can move per sample; that works because InitStabilizationCriterium starts
        ' both bounds at the same weight.
        If fVal > StabilizationCriteriumMaxWgt Then
            StabilizationCriteriumMaxWgt = fVal
        ElseIf fVal < StabilizationCriteriumMinWgt Then
            StabilizationCriteriumMinWgt = fVal
        End If
        ' Until StabilizationCriteriumTimeLimit milliseconds have passed since the window began,
        ' the sample only widens the range.
        If GetTickCount() - StabilizationCriteriumStartTime <= StabilizationCriteriumTimeLimit Then Exit Sub
        fAverage_wgt = CSng(txtSetpoint1.Text)
        fdelta_Wgt = StabilizationCriteriumMaxWgt - StabilizationCriteriumMinWgt
        ' Example: max 10.2, min 9.8, setpoint 10 gives a delta of 0.4 and a result of 0.04 times
        ' cMinSamplingRate; a setpoint of 0 would divide by zero.
        fSampling_Rate = cMinSamplingRate * fdelta_Wgt / fAverage_wgt
        fraStabilizationCriterion.Text = fSampling_Rate.ToString("0.000")
        ' Restarts the window from now and resets both bounds to the current LED weight.
        StabilizationCriteriumStartTime = GetTickCount()
        InitStabilizationCriterium()

    End Sub

    ''' <summary>
    ''' Clicking the frame stops an active measurement by turning the text black, or starts a new
    ''' one when none is active.
    ''' </summary>
    Private Sub fraStabilizationCriterion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fraStabilizationCriterion.Click
        If StabilizationCriterium_Flag Then
            StabilizationCriterium_Flag = False
            fraStabilizationCriterion.ForeColor = Color.Black
        Else
            InitStabilizationCriterium()
        End If

    End Sub
    ''' <summary>
    ''' Starts a measurement window: red text marks it active, the clock starts now, and both bounds
    ''' begin at the weight shown on the LED.
    ''' </summary>
    Sub InitStabilizationCriterium()
        StabilizationCriterium_Flag = True
        fraStabilizationCriterion.ForeColor = Color.Red
        StabilizationCriteriumStartTime = GetTickCount()
        StabilizationCriteriumMinWgt = CSng(Me.DLED_WGT.Text)
        StabilizationCriteriumMaxWgt = CSng(Me.DLED_WGT.Text)
    End Sub

    ''' <summary>
    ''' Picks the message from text found in the button caption; the checks run in order LiW, CHW,
    ''' CAW, FLW and the first match wins, so a caption with none of them shows nothing.
    ''' </summary>
    Private Sub btnLiW_Information_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLiW_Information.Click
        If Me.btnLiW_Information.Text.IndexOf("LiW") >= 0 Then
            Show_XXX_info_Message("LiW-mode.", "LiW-Setting")
            Exit Sub
        End If
        If Me.btnLiW_Information.Text.IndexOf("CHW") >= 0 Then
            Show_XXX_info_Message("CHW-mode.", "LCIC-4CH-CHECK-WEIGHER")
            Exit Sub
        End If
        If Me.btnLiW_Information.Text.IndexOf("CAW") >= 0 Then
            Show_XXX_info_Message("CAW-mode.", "LCIC-4CH-CATCH-WEIGHER")
            Exit Sub
        End If
        If Me.btnLiW_Information.Text.IndexOf("FLW") >= 0 Then
            Show_XXX_info_Message("FLW-mode.", "LCIC-4CH-FLOW")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same layout as Set_Gr_LIW_Param, but the info button gets the caption passed in, and the
    ''' error label and progress bar are moved into a narrower form.
    ''' </summary>
    Sub Set_Gr_CXH_W_Param(ByVal CHW_Info As String)

        Me.GrNewWimParam.Visible = False
        GrParameters.Visible = False
        FraFillingDefinition.Visible = False
        btnLiW_Information.Top = GrTimeout.Top
        btnLiW_Information.Left = GrTimeout.Left
        btnLiW_Information.Text = CHW_Info
        btnLiW_Information.Width = (GrTimeout.Width)
        btnLiW_Information.Height = (GrTimeout.Height)

        Gr_Start_End_Mode.Visible = False
        btnLiW_Information.Visible = True

        Dim sTxt As String = Me.Text
        sTxt = sTxt.Replace("Version LCIC-4CH/", "Ver. ")
        Me.Text = sTxt
        ' The form is first set to cSR400 so that the error label width can be worked out from it:
        ' width = cSR400 - 2 * 12 - 5.
        Me.Width = cSR400
        lblErrMessage.Left = 12
        lblErrMessage.Width = Me.Width - 2 * lblErrMessage.Left - 5
        lblErrMessage.Height = cSR1500_B
        Me.ProgressBar1.Width = lblErrMessage.Width
        Me.ProgressBar1.Left = lblErrMessage.Left
        ' The progress bar sits two bar heights plus 50 pixels above the bottom of the form, and
        ' the error label is placed one bar height above the bar.
        Me.ProgressBar1.Top = Me.Height - 2 * Me.ProgressBar1.Height - 50

        Me.lblErrMessage.Top = Me.ProgressBar1.Top - Me.ProgressBar1.Height - Me.lblErrMessage.Height
        ' Once the labels are placed, the form width is worked out again from the auto-zero group,
        ' overriding cSR400.
        Dim frm_Width As Integer = GrAutoZero.Left + GrAutoZero.Width + lblErrMessage.Left
        Me.Width = frm_Width
        ' Every branch below 5220 gives False; for example 4500 gives False and 5220 or higher
        ' gives True.
        If iCard_version_EX < 4310 Then
            Flag_Version_APPL = False
        Else
            If iCard_version_EX < 4410 Then
                Flag_Version_APPL = False
            Else
                If iCard_version_EX < 5220 Then
                    Flag_Version_APPL = False
                Else
                    Flag_Version_APPL = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the message from the two resource texts, putting sMode in place of "XXXXX" and
    ''' sProgramName in place of "YYYYY", with a note heading above them.
    ''' </summary>
    Public Sub Show_XXX_info_Message(ByVal sMode As String, ByVal sProgramName As String)
        Dim sMsg As String = "        " & CommonMessages.PleaseNote & vbLf & vbCr

        sMsg &= Messages.XXXinfoMsg2.Replace("XXXXX", sMode) & vbLf & vbCr
        sMsg &= Messages.XXXinfoMsg3.Replace("YYYYY", sProgramName)

        MessageBox.Show(sMsg, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Opens the log in append mode, writes one line and closes it again, so each call adds exactly
    ''' one line and no handle stays open between calls.
    ''' </summary>
    Sub Print_Log_A2D_Wgt(ByVal sA2D_Wgt As String)
        FileOpen(iA2DFile, sA2DFile, OpenMode.Append)
        PrintLine(iA2DFile, sA2D_Wgt)
        FileClose(iA2DFile)
    End Sub

    ''' <summary>
    ''' The End statement ends the process at once, without raising form closing events.
    ''' </summary>
    Sub End_Application()
        End
    End Sub

    ''' <summary>
    ''' Sends the first character of the command, waits cSR4000_B milliseconds, then sends the rest.
    ''' </summary>
    Sub Write_R_W(ByVal CommandString As String)
        Dim r_comand As String
        Dim stmp As String
        r_comand = CommandString.Substring(0, 1)
        m_CommPort.WriteCOM(r_comand)
        stmp = CommandString.Substring(1)
        Thread.Sleep(cSR4000_B)
        m_CommPort.WriteCOM(stmp)

        ' Lets the UI handle pending messages, then pauses 20 ms more before the caller carries on
        ' with the port.
        Application.DoEvents()
        Thread.Sleep(20)
    End Sub
    ''' <summary>
    ''' Sends "[" to switch all setpoints on or "]" to switch them off, and returns True only when
    ''' the reply contains the matching "OK SP-&gt;on" or "OK SP-&gt;off".
    ''' </summary>
    Function Get_Flag_ActivateAllSetpoints(ByVal ON_OFF As Boolean) As Boolean
        Dim iResponseSize As Integer
        Dim response As String
        Dim W1134s As String = "]"
        Dim W1134ontxt As String = "OK SP->off"
        If ON_OFF Then
            W1134s = "["
            W1134ontxt = "OK SP->on"
        End If
        Get_Flag_ActivateAllSetpoints = False

        ' Stale input is cleared first so that an older reply is not read as this command's
        ' confirmation.
        m_CommPort.ClearInputBuffer()
        m_CommPort.WriteCOM(W1134s)
        Delay(100)
        Try
            ' The text is cut to the reported size before it is searched; when nothing arrives,
            ' the function returns the False set earlier.
            iResponseSize = m_CommPort.ReadCOM(22)

            If iResponseSize > 0 Then

                response = m_CommPort.InputStreamString

                response = response.Substring(0, iResponseSize)
                If response.IndexOf(W1134ontxt) < 0 Then
                    Return False
                Else
                    Return True
                End If


            End If
        Catch ex As System.Exception
            Delay(100)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Opens the sensors form, disables the button so a second copy can't be opened, and sets a
    ''' flag that asks for the sensor parameters to be read; any error calls DoStop.
    ''' </summary>
    Private Sub btnSensors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSensors.Click
        Try
            Frm_Sensors = New FrmSensors()
            Frm_Sensors.Show()
            btnSensors.Enabled = False
            Flag_Read_Sensors_parameters = True
        Catch ex As System.Exception
            DoStop()
        End Try

    End Sub
    ''' <summary>
    ''' Reads one address into a text box and its Single value, but only when the address is marked
    ''' in bReadAfterSave_Flag; the mark is cleared afterwards, so a second call reads nothing until
    ''' the flag is set again.
    ''' </summary>
    Sub Read_LCIC_WIM_TXTBOX(ByVal iAddress As Integer, ByRef Txt_Box As TextBox, ByRef fTxtValue As Single, ByVal sDefaultValue As String, ByVal sReadFormat As String)
        Dim iIndex As Integer
        Dim sAddress As String
        Dim sResponse As String
        If bReadAfterSave_Flag(iAddress) = 1 Then
            ' The read command is "R" plus the address plus a carriage return, e.g. "R1080"
            ' followed by CR.
            sAddress = "R" & iAddress.ToString & ControlChars.Cr
            Read_LCIC_WIM(sAddress, Txt_Box, sReadFormat, sResponse, sDefaultValue)
            fTxtValue = Convert.ToSingle(Txt_Box.Text)
            ' When the board's reply contains the text -1.797693e+308 after its first character,
            ' the text box value is written straight back to the same address with a "W" command.
            If sResponse.IndexOf("-1.797693e+308") > 0 Then
                ' The colon joins both statements to the single-line If, so the save right is
                ' requested only when the parameter lock password is correct; the write below runs
                ' either way.
                If Flag_PARAM_LOCK_CORRECT_PW Then FLag_TMP_Save_Board = True : Get_Right_To_Save()
                Dim Sw_command As String = "W" & iAddress.ToString & ControlChars.Cr
                Write_LCIC_WIM(Sw_command, Txt_Box, sReadFormat, sResponse)
            End If
            bReadAfterSave_Flag(iAddress) = 0
        End If
    End Sub
    ''' <summary>
    ''' Sets the entries 0 through ciReadAfterSave_Max, inclusive, to RW; the loop body runs at
    ''' least once.
    ''' </summary>
    Private Sub Init_ReadAfterSave_Flag(ByVal RW As Byte)
        Dim iIndex As Integer
        iIndex = 0
        Do
            bReadAfterSave_Flag(iIndex) = RW
            iIndex += 1
        Loop While iIndex <= ciReadAfterSave_Max

    End Sub
    ''' <summary>
    ''' Writes one value in two steps: first the address part up to and including the carriage
    ''' return, then the value, and rebuilds the reply so the echoed value can be shown in
    ''' txtControl.
    ''' </summary>
    Public Sub Write_LCIC_WIM4(ByVal W_command As String, ByVal txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String)
        Dim iResponse As Integer
        Dim iResponseSize As Integer
        Dim Stmp As String
        Dim Str_R_Command As String
        Dim sQ As String
        ' A negative total size turns the call into counting only: the counter goes up and nothing
        ' is sent.
        If Total_Default_Parameters_Size < 0 Then
            Total_Default_Parameters_Counter = Total_Default_Parameters_Counter + 1
            Exit Sub
        End If

        Dim iCounterTry As Integer = 0
        Dim iSemicolumn As Integer = 0
        Dim sAddres As String
        Dim LastPos As Integer
        Dim iTailW1076Max As Integer
        Try
            ' For "W1080" CR "3000": sAddres is "1080", Str_R_Command is "W1080" CR and sQ is
            ' "3000".
            LastPos = W_command.IndexOf(vbCr)
            If LastPos >= 1 Then
                sAddres = W_command.Substring(1, LastPos - 1)
                Str_R_Command = W_command.Substring(0, LastPos + 1)
                sQ = W_command.Substring(LastPos + 1)
            End If
            iTailW1076Max = W_command.Length + 1
get_Recponse:
            If Get_Response_From_LCIC(Str_R_Command, iTailW1076Max, sResponse) Then

                LastPos = sResponse.IndexOf(vbCr)
                ' A reply without a carriage return is asked for again, up to five tries in all.
                If LastPos >= 1 Then
                    sResponse = sResponse.Substring(0, LastPos)
                Else
                    iSemicolumn += 1
                    If iSemicolumn < 5 Then GoTo get_Recponse
                End If
                ' When the board echoes the bare address, the stored command is swapped for that
                ' echo and used below as the prefix of the rebuilt reply.
                If sResponse = sAddres Then
                    Str_R_Command = sResponse
                End If

            End If
            ' A local decimal symbol other than "." is changed to "." before the value goes to the
            ' board.
            If DecSym <> "." Then If sQ.IndexOf(DecSym) > 0 Then sQ = sQ.Replace(DecSym, ".")
            If Get_Response_From_LCIC(sQ, iTailW1076Max, sResponse) Then
            End If
            ' With "1080", CR and "3000 OK", "OK" is found at index 10 and the value starts at 4 +
            ' 1, length 10 - 4 - 2, which gives "3000".
            sResponse = Str_R_Command & ControlChars.Cr & sResponse
            Stmp = sResponse
            iResponseSize = sResponse.Length()
            Dim iAddress_Size As Integer = sAddres.Length
            iResponse = Stmp.IndexOf("OK")
            ' The text between the address and "OK" is shown with sResponseFormat when it is
            ' numeric, and as it is otherwise.
            If iResponse > 2 Then
                Stmp = Stmp.Substring(iAddress_Size + 1, iResponse - iAddress_Size - 2)
                If IsNumeric2(Stmp) Then
                    txtControl.Text = Convert.ToSingle(Stmp).ToString(sResponseFormat)
                Else
                    txtControl.Text = Stmp
                End If
            End If
            ' While default parameters are being saved, each write moves the counter and the bar
            ' forward by fProgressBarDeltaValue; once another step would pass Maximum, the bar
            ' goes back to 0.
            If Save_Default_Parameters_Counter > 0 Then
                Save_Default_Parameters_Counter += 1
                If ProgressBar1.Value + fProgressBarDeltaValue <= ProgressBar1.Maximum Then
                    If Save_Default_Parameters_Counter <= Total_Default_Parameters_Size Then
                        lblErrMessage.Text = Save_Default_Parameters_Counter & " of " & Total_Default_Parameters_Size
                    End If
                    ProgressBar1.Value += fProgressBarDeltaValue
                Else
                    ProgressBar1.Value = 0
                End If
            End If
        Catch ex As System.Exception
            DoStop()
        End Try
    End Sub
    ''' <summary>
    ''' The setpoint index may only be 1 to 3; the combo box takes the text box's back color so both
    ''' show the same state.
    ''' </summary>
    Private Sub txtSetPointIndex_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetPointIndex.TextChanged
        Txt_box_Changed(sender, 1, 3, itxtSetPointIndex)
        cbxSetPointIndex.BackColor = txtSetPointIndex.BackColor
    End Sub

    Private Sub txtSetpoint1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetpoint1.TextChanged
        Txt_box_Changed(sender, f_Setpoint1_Min, f_Setpoint1_Max, f_Setpoint1)
        Do_Setpoint_toolTip()
    End Sub
    ''' <summary>
    ''' Creates the Output4 form hidden, reads its three values from the board and sets its
    ''' tooltips.
    ''' </summary>
    Sub Create_Output4_Form()
        Dim fSaved As Boolean
        Are_data_changed()
        ' Reading the values can change the Save button, so its enabled state is saved here and
        ' put back at the end.
        fSaved = Me.btnSaveToBoard.Enabled
        Flag_Before_OUTPUT4_Formload = False
        frm_Output4 = New OUTPUT4()

        frm_Output4.Show()
        frm_Output4.Visible = False
        ' These three text boxes are added last to Coll; Close_Output4_Form removes the last three
        ' entries and counts on this.
        Coll.Add(frm_Output4.txtOutput4onAfterEndFiLL)
        Coll.Add(frm_Output4.txtDelay_before_picking_up_the_Result)
        Coll.Add(frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms)
        ' The flag stays True while the board values are loaded and is cleared at the end.
        frm_Output4.Flag_Before_Read_Board_OUT4 = True

        frm_Output4.Left = Me.Left + Me.Width - 20
        Try
            Read_FILL_OUTPUT4_Parameters()
        Catch ex As Exception
            DoStop()
        End Try

        Do_ToolTips_for_Output4()

        Dim sZeroTxt As String = "(Takes effect only when Auto Zero / Activate is NOT checked)"
        Dim sOutput4OnAfterAnimation As String = "Specify 0 to get Output4 CONSTANTLY ON upon End of Filling"
        Dim sDelay As String = "After filling is over, wait XXXXX millisecond before picking up the result"
        ' The tooltip shows the delay that was just read in place of "XXXXX".
        sDelay = sDelay.Replace("XXXXX", frm_Output4.txtDelay_before_picking_up_the_Result.Text)
        frm_Output4.ToolTip1.SetToolTip(frm_Output4.txtOutput4onAfterEndFiLL, sOutput4OnAfterAnimation)
        frm_Output4.ToolTip1.SetToolTip(frm_Output4.txtDelay_before_picking_up_the_Result, sDelay)
        frm_Output4.ToolTip1.SetToolTip(frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms, sZeroTxt)
        Flag_Before_OUTPUT4_Formload = True
        frm_Output4.Do_txt_enabled(Flag_PARAM_LOCK_CORRECT_PW)

        Me.btnSaveToBoard.Enabled = fSaved
        Do_Button9rays_Enabled(Me.btnSaveToBoard, fSaved)
        frm_Output4.Flag_Before_Read_Board_OUT4 = False
    End Sub
    ''' <summary>
    ''' Reads addresses 1080, 309 and 1116 into the Output4 text boxes in whole-number format, with
    ''' defaults 3000, 500 and 3000, and copies each into the form's integer field.
    ''' </summary>
    Private Sub Read_FILL_OUTPUT4_Parameters()
        Dim response As String
        Read_LCIC_WIM("R1080" & Chr(13), frm_Output4.txtOutput4onAfterEndFiLL, "0", response, "3000")
        frm_Output4.txtOutput4onAfterEndFiLL.BackColor = Color.White
        frm_Output4.iOutput4onAfterEndFiLL = CInt(frm_Output4.txtOutput4onAfterEndFiLL.Text)

        Read_LCIC_WIM("R309" & Chr(13), frm_Output4.txtDelay_before_picking_up_the_Result, "0", response, "500")
        frm_Output4.iDelay_before_picking_up_the_Result = CInt(frm_Output4.txtDelay_before_picking_up_the_Result.Text)
        frm_Output4.txtDelay_before_picking_up_the_Result.BackColor = Color.White

        Read_LCIC_WIM("R1116" & Chr(13), frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms, "0", response, "3000")
        frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms.BackColor = Color.White
        frm_Output4.iOutp4FlashesIfScaleIsEmpty_X_ms = CInt(frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms.Text)

    End Sub
    ''' <summary>
    ''' Gets the right to save, writes each of the three values only when it has changed, then reads
    ''' them all back so the form shows what the board holds.
    ''' </summary>
    Private Sub Save2Board_FILL_OUTPUT4_Parameters()
        frm_Output4.BringToFront()
        FLag_TMP_Save_Board = True
        Get_Right_To_Save()
        If_fParam_is_New_Then_Save_to_Board(frm_Output4.txtOutput4onAfterEndFiLL, frm_Output4.iOutput4onAfterEndFiLL, "W1080" & ControlChars.Cr)
        If_fParam_is_New_Then_Save_to_Board(frm_Output4.txtDelay_before_picking_up_the_Result, frm_Output4.iDelay_before_picking_up_the_Result, "W309" & ControlChars.Cr)
        If_fParam_is_New_Then_Save_to_Board(frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms, frm_Output4.iOutp4FlashesIfScaleIsEmpty_X_ms, "W1116" & ControlChars.Cr)
        Read_FILL_OUTPUT4_Parameters()
        frm_Output4.BringToFront()
    End Sub
    ''' <summary>
    ''' No Handles clause is attached; when no Output4 form exists yet it only sets the flag that
    ''' asks for one to be created, and otherwise it restores a minimized form.
    ''' </summary>
    Private Sub BtnOutput4____Click()
        Update_PW_Timeout()
        If frm_Output4 Is Nothing Then
            Flag_Create_Output4_Form = True
        Else
            If frm_Output4.WindowState = FormWindowState.Minimized Then
                frm_Output4.WindowState = FormWindowState.Normal
            End If
        End If

    End Sub
    Private Sub BtnOutput4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOutput4.Click
        Update_PW_Timeout()
        ' A form that is not minimized is shown or hidden in turn; a minimized one is only
        ' restored.
        If frm_Output4.WindowState <> FormWindowState.Minimized Then
            frm_Output4.Visible = Not frm_Output4.Visible
        Else
            frm_Output4.WindowState = FormWindowState.Normal
        End If
        If frm_Output4.Visible Then

            ' A visible form is docked to the right edge of Master_M_Form, and the button tooltip
            ' tells what the next click will do.
            frm_Output4.Left = Master_M_Form.Left + Master_M_Form.Width
            toolTip_Big.SetToolTip(Me.BtnOutput4, gsClickToHideAdvanceParameters)
        Else
            toolTip_Big.SetToolTip(Me.BtnOutput4, gsClickToShowAdvanceParameters)
        End If
        Do_ToolTips_for_Output4()

    End Sub


    ''' <summary>
    ''' Removes the item at position Count three times, taking off the three text boxes that
    ''' Create_Output4_Form appended to Coll; any error calls DoStop.
    ''' </summary>
    Sub Close_Output4_Form()
        Dim iCount As Integer
        Try
            iCount = Coll.Count
            Coll.Remove(iCount)
            iCount = Coll.Count
            Coll.Remove(iCount)
            iCount = Coll.Count
            Coll.Remove(iCount)

            Me.BtnOutput4.Enabled = True
            Flag_User_is_Closing_Output4Form = False
        Catch ex As System.Exception
            DoStop()
        End Try
    End Sub
    ''' <summary>
    ''' Clicks are ignored until the form has been activated; after that, the checkbox is stored as
    ''' 1 or 0 and compared with txt_Splitted1stBatch.
    ''' </summary>
    Sub ChkSplitted_1st_Batch__Click()
        If Not Activated_form_Flag Then Exit Sub
        If chkSplitted_1st_Batch.CheckState = CheckState.Checked Then
            i_Splitted1stBatch = 1
        Else
            i_Splitted1stBatch = 0
        End If
        ' A value that differs is shown on a light gray background and marks the data as changed;
        ' a matching value gets the form background back.
        If i_Splitted1stBatch <> txt_Splitted1stBatch Then
            chkSplitted_1st_Batch.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else
            Data1_are_changed_Flag = False
            chkSplitted_1st_Batch.BackColor = Me.BackColor
        End If
        Are_data_changed()
    End Sub

    Private Sub chkSplitted_1st_Batch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSplitted_1st_Batch.Click
        ChkSplitted_1st_Batch__Click()
        Update_PW_Timeout()
    End Sub


End Class
