' Reads and writes controller parameters through a text protocol and drives the calibration form's
' nonlinear scale (NLSA) controls. A read sends "R<address>" + CR, and the reply must echo the
' address before its value. A write sends "W<address>" + CR, the value, and CR.
' bReadAfterSave_Flag links the two: a read clears an address's flag, and a save sets it again so
' the next read asks the board. Read_NLC_TableSize loads the current channel's table (size, date,
' time, nine A2D points and nine gains) at 1000 × channel plus an offset. The Update_NLSA_*
' methods recompute those points and write back the ones that changed.
Imports System.Threading

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

#Region "Methods"

#Region "Read function"
    ''' <summary>
    ''' Queries the board only while the address's flag is 1, then clears it, so repeated calls
    ''' reuse the cached value until a save sets the flag again. The box stays yellow until
    ''' Read_LCIC_WIM gets a good reply, which turns it white. When the read fails, the default text
    ''' is what gets parsed into fTxtValue.
    ''' </summary>
    Private Sub Read_LCIC_WIM_TXTBOX(ByVal iAddress As Integer, ByRef Txt_Box As TextBox, ByRef fTxtValue As Single, ByVal sDefaultValue As String, ByVal sReadFormat As String)
        Dim R_command As String
        If bReadAfterSave_Flag(iAddress) = 1 Then                                               'bReadAfterSave_Flag(Address) = 0 - parameter was set and can't be read
            R_command = "R" & iAddress.ToString & Chr(13)

            Txt_Box.BackColor = Color.Yellow
            Read_LCIC_WIM(R_command, Txt_Box, sReadFormat, "", sDefaultValue)
            Dim k As Integer
            fTxtValue = Convert.ToSingle(Txt_Box.Text)
            ' The cap keeps the value below Int32.MaxValue (2,147,483,647), so callers that pass
            ' Integer variables by reference can take the result back.
            If fTxtValue > 2000000000 Then
                fTxtValue = 2000000000
            End If
            bReadAfterSave_Flag(iAddress) = 0
            ' Tag keeps the address the box was last filled from.
            Txt_Box.Tag = iAddress
        End If
    End Sub

    Public Sub Read_LCIC_WIM(ByVal R_command As String, ByRef txtControl As Control, ByVal sResponseFormat As String, _
                              ByRef sResponse As String, ByVal defaultValue As String)
        Dim iAddr_iFrom1 As String
        Dim CharCntr As Int32

        Dim pos As Integer
        ' The address is the text between the leading command letter and the CR, so "R22" + CR
        ' gives "22".
        pos = R_command.IndexOf(Chr(13))
        If pos >= 0 Then
            iAddr_iFrom1 = R_command.Substring(1, pos - 1)
        End If

        ' CharCntr is the number of echoed address characters the reply must start with: "R1005" +
        ' CR gives "1005" and 4, while addresses below 10 use 1.
        If CInt(iAddr_iFrom1) >= 10 Then
            CharCntr = 2
            CharCntr = iAddr_iFrom1.Length
        Else
            CharCntr = 1
        End If

        Dim iResponseLength As Int32
        Dim iCount As Integer
TryMe:
        sResponse = ""
        ' The expected reply length grows with the echoed address: 25 + 4 = 29 for "1005". On
        ' failure the control shows the default and no retry is made.
        If Get_Response_From_LCIC(R_command, 25 + CharCntr, sResponse) = False Then
            txtControl.Text = defaultValue
            Exit Sub
        End If

        iResponseLength = sResponse.Length
        ' A reply counts only when it starts with the echoed address.
        If sResponse.Substring(0, CharCntr) = iAddr_iFrom1 Then
            ''''''''''''''''''' Good read
            Dim ipos2 As Int32
            Dim s2send As String
            ' The value is the text after the address and one separator character, up to the last
            ' CR. For "1005x12.5" + CR, ipos2 is 9 and Substring(5, 4) gives "12.5".
            ipos2 = sResponse.LastIndexOf(Chr(13))
            s2send = sResponse.Substring(CharCntr + 1, ipos2 - 1 - CharCntr)
            sResponse = sResponse.Substring(CharCntr + 1)
            sResponse = s2send

            ' The board sends '.' as the decimal point, and it is swapped for the local symbol so
            ' Convert.ToSingle parses the text under the current culture.
            If sResponse.IndexOf(".") > 0 Then
                If DecSym <> "." Then
                    sResponse = sResponse.Replace(".", DecSym)
                End If
            End If

            Try
                ' Reformats with the caller's pattern, so 1.5 with "0.00" shows as "1.50". A parse
                ' failure shows the default and leaves the colours as they were.
                txtControl.Text = System.Convert.ToSingle(sResponse).ToString(sResponseFormat)
                txtControl.ForeColor = Color.Black
                txtControl.BackColor = Color.White
                Add_Step_Show_ProgrBar2(5)
            Catch ex As Exception
                txtControl.Text = defaultValue
            End Try
        Else
            ' A reply that does not echo the address gets a 100 ms pause, with UI messages pumped,
            ' before the retry.
            Thread.Sleep(100)
            Application.DoEvents()

            '''''''''' Look "Cow" "Wim"
            Dim ipos_pos As Int32
            ipos_pos = sResponse.IndexOf("Cow")
            If ipos_pos >= 0 Then
                MessageBox.Show("Controller is buzy in Cow-mode", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' iCount is declared above TryMe, so it keeps its value across every GoTo. After a
            ' successful mode exit it is still 10 or more, and the next mismatch goes straight
            ' back to the mode-exit branch.
            iCount += 1
            If iCount >= 10 Then
                Dim iExistWimCow As Integer
                ' A result of 1 retries the read and 0 ends the application. Any other value tries
                ' leaving Cow-mode the same way before reporting a read error.
                iExistWimCow = Exit_From_XXX_mode(sResponse, "Wim-mode")
                If iExistWimCow = 1 Then
                    GoTo TryMe
                ElseIf iExistWimCow = 0 Then
                    Do_End_Application()
                Else
                    iExistWimCow = Exit_From_XXX_mode(sResponse, "Cow-mode")
                    If iExistWimCow = 1 Then
                        GoTo TryMe
                    ElseIf iExistWimCow = 0 Then
                        Do_End_Application()
                    Else
                    End If
                End If

                MessageBox.Show("Error reading", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Loops back; it ends on a reply that echoes the address, a "Cow" reply, a failed
            ' Get_Response_From_LCIC, or after ten other replies on the mode-exit result.
            GoTo TryMe
        End If
    End Sub

    ''' <summary>
    ''' Clamps at the bar's Maximum: with Maximum 100 and Value 97, adding 5 gives 100, not 102.
    ''' </summary>
    Private Sub Add_Step_Show_ProgrBar2(ByVal add_x As Integer)

        If F_SEL_PRT.ProgressBar1.Value + add_x > F_SEL_PRT.ProgressBar1.Maximum Then
            F_SEL_PRT.ProgressBar1.Value = F_SEL_PRT.ProgressBar1.Maximum
        Else
            F_SEL_PRT.ProgressBar1.Value += add_x
        End If
    End Sub

#End Region 'Read function

#Region "Save functions"
    ''' <summary>
    ''' Setting 1 makes the next Read_LCIC_WIM_TXTBOX call query every address from 0 to
    ''' ciReadAfterSave_Max, while 0 suppresses those reads.
    ''' </summary>
    Private Sub Init_ReadAfterSave_Flag(ByVal RW As Byte)
        Dim i As Integer
        For i = 0 To ciReadAfterSave_Max
            bReadAfterSave_Flag(i) = RW
        Next
    End Sub

#End Region 'Save functions


    Public Sub Read_NLC_TableSize(ByVal FRM As Form, ByVal dx As Single)
        Dim sCurMessage As String
        Dim sCurGain As String
        Dim iVal As Integer
        Dim sCurName As String = FRM.Name
        Dim iStartAddress As Integer

        ' Each channel has its own block of 1000 addresses: channel 1 starts at 1000 and channel 2
        ' at 2000.
        iStartAddress = 1000 * (giCurChan - 1) + 1000


        zast2.ProgressBar1.Value = 0
        zast2.ProgressBar1.Visible = True
        Read_LCIC_WIM_TXTBOX(iStartAddress + cA_NLC_TableSize, txtWork, NLC_TableSize, "0", "0")
        Add_Step_Show_ProgrBar(FRM, dx)

        ' The date and time fall back to their cD_ defaults when unread and feed the NLSA button
        ' tooltip below.
        Read_LCIC_WIM_TXTBOX(iStartAddress + cA_NLC_DateYYMMDD, txtWork, iNLC_DateYYMMDD, cD_NLC_DateYYMMDD, "0")
        sCurMessage = "Last NLSA Change:" & Chr(13) & Chr(10)
        sCurMessage = sCurMessage & "Date: " & Get_Date_as_Month_DD_Year(iNLC_DateYYMMDD) & Chr(13) & Chr(10)
        Add_Step_Show_ProgrBar(FRM, dx)

        Read_LCIC_WIM_TXTBOX(iStartAddress + cA_NLC_TimeHHmm, txtWork, iNLC_TimeHHmm, cD_NLC_TimeHHmm, "0")
        Add_Step_Show_ProgrBar(FRM, dx)
        sCurMessage = sCurMessage & "Time: " & Get_Time_as_HH_mm(iNLC_TimeHHmm)
        toolTip_Big.SetToolTip(btnNLAdjustment, sCurMessage)

        ' MaxSlope is read at its fixed address, without the channel base.
        Read_LCIC_WIM_TXTBOX(cA_NLC_MaxSlope, txtWork, fNLC_MaxSlope, "0", "0.00")
        Add_Step_Show_ProgrBar(FRM, dx)
        ' The board's table size counts the zero-calibration point, so a size of 5 gives 4 user
        ' points. A size of 1 holds only the zero point and marks that status, and anything below
        ' 1 gives 0.
        If NLC_TableSize > 1 Then
            NLC_TableSizeUser = NLC_TableSize - 1 '-1, 0 - Zero Calibration

        Else
            If NLC_TableSize = 1 Then
                iFlag_CurrZeroNLSAStatus = ciFlag_YesZeroNLSAStatus
            End If
            NLC_TableSizeUser = 0
        End If

        ' Must run after NLC_TableSizeUser is set, because the button caption shows that count.
        Update_btnNLAdjustment()
        ' Keeps the board's full table size, which MAC_Test uses as the row limit.
        NLC_CardTableSize = NLC_TableSize
        ' Nine A2D points and nine gains sit at consecutive addresses from their offsets, and each
        ' read still depends on its own flag.
        For iVal = 0 To 8
            Try
                Read_LCIC_WIM_TXTBOX(iStartAddress + cA_NLC_A2Dpoints + iVal, txtWork, iA2Dpoints(iVal), "0", "0")
                Add_Step_Show_ProgrBar(FRM, dx)

                Read_LCIC_WIM_TXTBOX(iStartAddress + cA_NLC_GainPoints + iVal, txtWork, fGainPoints(iVal), "0", "0.0000000000")
                Add_Step_Show_ProgrBar(FRM, dx)

            Catch ex As Exception
                Debugger.Break()
            End Try
        Next iVal
        sCurGain = CStr(fGainPoints(0))
        If dGain_old <> fGainPoints(0) Then
        End If
    End Sub

    ''' <summary>
    ''' Support is a set of card-version ranges. 3500 and 1220 give True, while 3400 falls in no
    ''' range and gives False, since most bounds are exclusive.
    ''' </summary>
    Public Function GetAppLSupports_NonLinearScale() As Boolean
        If iCard_version_EX > 3400 And iCard_version_EX < 4000 Then
            Return True
        ElseIf iCard_version_EX > 3122 And iCard_version_EX < 3400 Then
            Return True
        ElseIf iCard_version_EX >= 1220 And iCard_version_EX < 2000 Then
            Return True
        ElseIf iCard_version_EX > 4275 And iCard_version_EX < ciReadAfterSave_Max Then
            Return True
        ElseIf iCard_version_EX > 5220 And iCard_version_EX < 6000 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Caches the write prefixes for the nine points of the current channel, so it must run again
    ''' whenever giCurChan changes.
    ''' </summary>
    Public Sub Init_cW_NLC_A2Dpoints()
        Dim iStartAddress As Integer
        Dim ii As Integer = 0
        For iStartAddress = 0 To 8
            ii = 1000 * (giCurChan - 1) + 1000
            cW_NLC_A2Dpoints(iStartAddress) = "W" & (ii + cA_NLC_A2Dpoints + iStartAddress).ToString & Chr(13)
            cW_NLC_Gainpoints(iStartAddress) = "W" & (ii + cA_NLC_GainPoints + iStartAddress).ToString & Chr(13)
        Next
    End Sub

    ''' <summary>
    ''' Writes an integer box to the board when its value differs from fOld_param. The comparison
    ''' value is set to the current value minus one to force a write when the box shows the default
    ''' colour or Save_all_parameters_Flag is set. Save_all_parameters_Flag2 forces a write
    ''' directly. A non-numeric box calls DoStop instead.
    ''' </summary>
    Public Sub If_i32Param_is_New_Then_Save_to_Board(ByVal txtBox As Control, ByVal fOld_param As Integer, ByVal W_Command As String, ByVal pbProgressBAR As ProgressBar)
        Dim iCurVal_param As Int32
        Dim iBadVal_param As Int32
        Dim Response_W As String
        Dim iFromAddr_for_Response As Integer
        If IsNumeric2(txtBox.Text) = True Then
            iCurVal_param = Convert.ToInt32(txtBox.Text)
            iBadVal_param = fOld_param
            If txtBox.BackColor.Equals(cDefaultValueBackColor) Then
                iBadVal_param = iCurVal_param - 1
            End If

            If Save_all_parameters_Flag = True Then
                iBadVal_param = iCurVal_param - 1
            End If

            If (iCurVal_param <> iBadVal_param) Or Save_all_parameters_Flag2 = True Then
                txtBox.BackColor = Color.Green

                ' With W_Command "W1005" + CR and the value 7, the full command is "W1005" + CR +
                ' "7" + CR.
                Write_LCIC_WIM4(W_Command & iCurVal_param.ToString("0") & Chr(13), LBLWork, "0", Response_W)
                Dim ipos As Int32
                ipos = W_Command.IndexOf(Chr(13))
                ' Substring(1, ipos) keeps the trailing CR, which Convert.ToInt32 accepts as
                ' whitespace, giving 1005. Without a CR past position 1 the address stays 0.
                If ipos > 1 Then
                    iFromAddr_for_Response = Convert.ToInt32(W_Command.Substring(1, ipos))
                End If
                ' Marks the written address so the next read refreshes it from the board.
                bReadAfterSave_Flag(iFromAddr_for_Response) = 1
                ' The bar advances only while a full step fits: with Maximum 100, dPBval 10 and
                ' Value 85 it becomes 95, and at 90 it stays.
                If pbProgressBAR.Maximum - dPBval > pbProgressBAR.Value Then
                    pbProgressBAR.Value += dPBval
                End If

                Delay(iProgressBAR_Save_Delay)
            End If
        Else
            DoStop()
        End If

    End Sub

#Region "NonLinearScaleAdjustment"

    Private Sub btnNLAdjustment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNLAdjustment.Click
        NonLinearScaleAdjustment_Show()
    End Sub

    ''' <summary>
    ''' Opens the table form only when the board supports NLSA and the counter label still equals
    ''' StartCalibCounter. Otherwise it explains that the calibration changed. A non-numeric counter
    ''' label throws, and the handler below logs it.
    ''' </summary>
    Public Sub NonLinearScaleAdjustment_Show()
        '--- Call Form with Table
        Try
            If Flag_AppLSupports_NonLinearScale = False Then
                MessageBox.Show(BoardNotSuportsNLSA, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                Dim iStartCounter As Int32 = LbLCounterD.Text
                If iStartCounter = StartCalibCounter Then
                    btnNext.Enabled = False
                    frm_NonLinearScaleAdjustment.Show()
                    frm_NonLinearScaleAdjustment.Top = 0
                    frm_NonLinearScaleAdjustment.Text = frmNLC_Adjustment & CurrentChannelCaption

                    frm_NonLinearScaleAdjustment.txtTableSizeUser.Text = NLC_TableSizeUser
                    frm_NonLinearScaleAdjustment.txtNLC_DateYYMMDD.Text = iNLC_DateYYMMDD
                    frm_NonLinearScaleAdjustment.txtNLC_TimeHHmm.Text = iNLC_TimeHHmm
                    frm_NonLinearScaleAdjustment.WindowState = FormWindowState.Normal
                    frm_NonLinearScaleAdjustment.BringToFront()
                    frm_NonLinearScaleAdjustment.UpDateGraph()
                    If frm_NonLinearScaleAdjustment.LbLErrMessage.Text <> "" Then
                        App_To_ErrorLogFile("NonLinearScaleAdjustment_Show()=", 1)
                    End If
                Else
                    Dim sMessage As String = ""
                    sMessage = sNLSACalibWasChanged1
                    sMessage = sMessage & Chr(13) & Chr(10) & sNLSACalibWasChanged2
                    sMessage = sMessage & Chr(13) & Chr(10) & sNLSACalibWasChanged3
                    Dim MyAnswr As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show(sMessage, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                End If
            End If
            Me.Update()
        Catch ex As Exception
            App_To_ErrorLogFile("NonLinearScaleAdjustment_Show() ex=" & ex.Message, 1)

        End Try
    End Sub
    ''' <summary>
    ''' Puts the first three space-separated words of frmNLC_Adjustment on separate lines and adds
    ''' "(sNow N)" with the user point count. With fewer than three words the indexing throws, the
    ''' error is logged and the caption stays unchanged.
    ''' </summary>
    Public Sub Update_btnNLAdjustment()
        Try
            Dim sCurMessage As String = ""
            Dim sMessage() As String
            sMessage = frmNLC_Adjustment.Split(Chr(32))
            sCurMessage = sMessage(0) & Chr(13) & Chr(10)

            sCurMessage = sCurMessage & sMessage(1) & Chr(13) & Chr(10)
            sCurMessage = sCurMessage & sMessage(2) & Chr(13) & Chr(10)

            sCurMessage = sCurMessage & "(" & sNow & " " & NLC_TableSizeUser & ")"
            If NLC_TableSizeUser > 0 Then
                iFlag_CurrZeroNLSAStatus = ciFlag_StartZeroNLSAStatus
            End If

            btnNLAdjustment.Text = sCurMessage
        Catch ex As Exception
            App_To_ErrorLogFile("Update_btnNLAdjustment() ex=" & ex.Message, 1)

        End Try
    End Sub
    ''' <summary>
    ''' Moves every A2D point by the zero shift, so a point of 5000 with a shift of 120 becomes
    ''' 4880. It then saves each point that differs from iA2Dpoints. Nothing happens when the table
    ''' size box is 0 or less.
    ''' </summary>
    Public Sub Update_NLSA_A2Dpoints_in_Table(ByVal A2D_OldZro__NewDZro As Integer)
        Dim ipoint As Integer = 0
        Dim fNewGain As Single = 1
        Dim iTableSize As Integer = frm_NonLinearScaleAdjustment.txtTableSize.Text
        If iTableSize > 0 Then
            For ipoint = 0 To 8
                Try
                    fNewGain = frm_NonLinearScaleAdjustment.LbLA2Dpoints(ipoint).Text - A2D_OldZro__NewDZro
                    frm_NonLinearScaleAdjustment.LbLA2Dpoints(ipoint).Text = fNewGain
                    '---Save to Controller:
                    If_i32Param_is_New_Then_Save_to_Board(frm_NonLinearScaleAdjustment.LbLA2Dpoints(ipoint), iA2Dpoints(ipoint), cW_NLC_A2Dpoints(ipoint), frm_NonLinearScaleAdjustment.ProgressBar1)
                Catch ex As Exception
                    Debugger.Break()
                End Try
            Next ipoint
        End If
    End Sub

    ''' <summary>
    ''' Scales every gain by the old/new resolution ratio, so 0.5 × 2 shows as "1.0000000000". This
    ''' runs whatever the table size, and each gain is saved if it changed.
    ''' </summary>
    Public Sub Update_NLSA_Gains_in_Table(ByVal Old_Resol_div_New_Resol As Single)
        Dim ipoint As Integer = 0
        Dim fNewGain As Single = 1
        Dim iTableSize As Integer = frm_NonLinearScaleAdjustment.txtTableSize.Text
        For ipoint = 0 To 8
            fNewGain = Old_Resol_div_New_Resol * frm_NonLinearScaleAdjustment.LbLGainPoints(ipoint).Text
            frm_NonLinearScaleAdjustment.LbLGainPoints(ipoint).Text = fNewGain.ToString("0.0000000000")
            '---Save to Controller:
            If_fParam_is_New_Then_Save_to_Board(frm_NonLinearScaleAdjustment.LbLGainPoints(ipoint), fGainPoints(ipoint), cW_NLC_Gainpoints(ipoint), frm_NonLinearScaleAdjustment.ProgressBar1)

        Next ipoint

    End Sub

    ''' <summary>
    ''' Builds the table-size write command for the current channel. The value sent comes from
    ''' txtTableSize, compared with NLC_TableSize.
    ''' </summary>
    Public Sub DoZeroTableSize(ByVal TableSize As Int32)
        Dim iStartAddress As Integer
        frm_NonLinearScaleAdjustment.txtTableSizeUser.Text = TableSize
        iStartAddress = 1000 * (giCurChan - 1) + 1000
        sW_NLC_TableSize = "W" & (iStartAddress + cA_NLC_TableSize).ToString & Chr(13)

        If_i32Param_is_New_Then_Save_to_Board(frm_NonLinearScaleAdjustment.txtTableSize, NLC_TableSize, sW_NLC_TableSize, frm_NonLinearScaleAdjustment.ProgressBar1)
        Dim i As Int32 = frm_NonLinearScaleAdjustment.txtTableSize.Text

    End Sub

    Private Sub frm_LCIC_WIM_CALIB_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        If FlagOpenNonLinearScaleAdjustment = True Then
            Flag_XXXX = True
        End If
    End Sub

    ''' <summary>
    ''' For an unsupported board it shows the notice, then re-evaluates support from the card
    ''' version and enables the button to match.
    ''' </summary>
    Private Sub LbLbtnNLAdjustment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbLbtnNLAdjustment.Click
        If Flag_AppLSupports_NonLinearScale = False Then
            MessageBox.Show(BoardNotSuportsNLSA, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Flag_AppLSupports_NonLinearScale = GetAppLSupports_NonLinearScale()
            btnNLAdjustment.Enabled = Flag_AppLSupports_NonLinearScale
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the new maximum load is below the old one. It returns the first table row
    ''' from 1 to NLC_CardTableSize − 1 whose real weight exceeds the new load, or 0. With a new
    ''' load of 600 and rows of 200, 400, 700 and 900 it returns 3, and the message names a table of
    ''' 2 points.
    ''' </summary>
    Public Function MAC_Test() As Integer
        Dim fOldMAC As Single
        Dim fOldLoad As Single
        Dim fNewLoad As Single
        Dim fOldLoadCOMPLA_BUG As Single
        fOldMAC = fCurMaximumLoad_old
        ' The text is converted to Single implicitly, so non-numeric text throws to the caller.
        fNewLoad = txtMaximumLoad.Text
        Dim i2Idx As Integer
        Dim i2Idx_for_COMPLA_BUG As Integer
        i2Idx = 0
        i2Idx_for_COMPLA_BUG = 0

        If fNewLoad < fOldMAC Then
            For i2Idx = 1 To NLC_CardTableSize - 1
                fOldLoad = frm_NonLinearScaleAdjustment.txtWGTreal(i2Idx).Text
                fOldLoadCOMPLA_BUG = frm_NonLinearScaleAdjustment.txtWGTreal(i2Idx).Text
                'Compare with a New Load 
                If fOldLoad > fNewLoad Or fOldLoadCOMPLA_BUG > fNewLoad Then
                    i2Idx_for_COMPLA_BUG = i2Idx
                    Exit For
                End If
            Next i2Idx
        Else
        End If
        If i2Idx_for_COMPLA_BUG > 0 Then
            '---------------
            '|Cause error in
            '| Next table Non-Linear Scale
            'When the Maximum Load was decreased, the table gave an error with 9 linear rows.
            'The application has reduced automatically the Number of Linear Scale Points
            ' because new  maximum load new is under the previous table (MAC)


            Dim sMess2User As String = Messages.MsgUsereducedMAC1 & Chr(13) & Chr(10)
            sMess2User = sMess2User & Messages.MsgUsereducedMAC2 & Chr(13) & Chr(10)
            sMess2User = sMess2User & Messages.MsgUsereducedMAC3 & Chr(13) & Chr(10)
            sMess2User = sMess2User & Messages.MsgUsereducedMAC4 & Chr(13) & Chr(10)
            sMess2User = sMess2User & Messages.MsgUsereducedMAC5 & Chr(13) & Chr(10)
            'Messages.MsgUsereducedMAC6 = . Excluded first Zero Point. Name of final NLSA Table: "XXXXX"
            sMess2User = sMess2User & Messages.MsgUsereducedMAC6.Replace("XXXXX", i2Idx_for_COMPLA_BUG - 1)

            MessageBox.Show(sMess2User, CommonMessages.cAttention, MessageBoxButtons.OK, CType(cA_WIM_AUTOZERO_WGT_LO_N, MessageBoxIcon))

        End If
        MAC_Test = i2Idx_for_COMPLA_BUG
    End Function
#End Region 'NonLinearScaleAdjustment

    Private Sub ChkFast_digital_calibration_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkFast_digital_calibration.CheckedChanged
        Dim iFTp As Boolean = ChkFast_digital_calibration.Checked
        ShowFastCalibParam(iFTp)
    End Sub

    ''' <summary>
    ''' Fast calibration shows the zero-balance and real mV/V fields and hides the mV/V combo. On
    ''' step 2 it also switches Next to the save-to-board caption.
    ''' </summary>
    Public Sub ShowFastCalibParam(ByVal FT As Boolean)
        'LbLZeroBalance.visible = True only if ChkFast = True and display in  LbLZeroVoltage_REAL_unit. In C-code and PC-calibration: CalCLE
        LbLZeroBalance.Visible = FT
        txtZeroBalance_REAL.Visible = FT

        txtLoadCellmV_V_REAL.Visible = FT
        LbLZeroVoltage_REAL_unit.Visible = FT
        CbxLoadCellmV_V.Visible = Not FT 'LbLLoadCellmV_V


        If CurStep = 2 Then
            If FT = True Then
                btnNext.Text = btnNextSave2Board_Text
            Else
                btnNext.Text = btnNext_Text
            End If
        End If
    End Sub


    Public Function Get_DSP_float(ByVal PC_float As String) As Single

        ' Keys.Return is 13, so the command uses the same CR terminator as the other commands. The
        ' value is written to address 200 and read back, and the function returns what the board
        ' reports after storing it.
        Dim W_command As String = "W200" & Chr(Keys.Return) & PC_float & Chr(Keys.Return)
        Dim R_command As String = "R200" & Chr(Keys.Return)
        Dim W_Response As String
        Dim R_Response As String

        W_Response = ""
        R_Response = ""

        Try
            Write_LCIC_WIM_6(W_command, "200", txtWork, "0", W_Response, ProgressBar1)
            txtWork.Text = W_Response

            Read_LCIC_WIM(R_command, txtWork, "0.0000000000", R_Response, 0.012345)
        Catch ex As Exception
            Debugger.Break()
        End Try

        Get_DSP_float = R_Response


    End Function


    Public Function GetCalibtationType() As String
        Dim s1 As String = ""
        Dim sCurrCalibType As String = ""

        'Type of last calibration: 1 - Normal CAL-2, 0 - Weight from Table, 22 - Fast CAL-C
        Read_LCIC_WIM3("R22" & Chr(13), "22", LbLLastTypeCalib, "0.00", s1)
        ' A result containing "--" leaves the label as Read_LCIC_WIM3 set it, and that label text
        ' is what the function returns.
        sCurrCalibType = Get_Float_Value_from_board(s1)

        GrLastCalibration.Text = GrLastCalibration_Text
        If sCurrCalibType.IndexOf("--") < 0 Then
            LbLLastTypeCalib.Text = Convert.ToDouble(sCurrCalibType).ToString("0")
            If LbLLastTypeCalib.Text = 22 Then
                GrLastCalibration.Text = csLastFastDigitalCalibration

                '1-LoadCellmV_V detected from the board
                LbLLoadCellmV_V_S1_D.Text = txtCL_mV_V_Text & "  " & LbLmV_V.Text
            End If
        End If

        GetCalibtationType = LbLLastTypeCalib.Text


    End Function

    ''' <summary>
    ''' Reads up to 11 name words (k from 0 to 10) and stops after a word reads as 0. A non-numeric
    ''' word, or one whose magnitude exceeds 16777215 (the 24-bit maximum), is stored as the fixed
    ''' fallback code. zi is passed by reference, so the caller sees how many steps were taken.
    ''' </summary>
    Public Sub ReadCalibrationName(ByVal frm As Form, ByRef zi As Integer, ByVal dx As Single)
        Dim sResp As String = ""
        Dim k As Integer
        Dim iCalibName As Double
        Dim s2 As String
        k = 0
        s2 = "1"
        Do While s2 <> 0 And k <= 10
            zi += 1
            ChangeFormSize(zast2, zi)
            Read_LCIC_WIM3(iCalib_NameR(k, giCurChan), iNameAddr(giCurChan) + k, LBLWork, "0", sResp)
            Add_Step_Show_ProgrBar(frm, dx)
            s2 = sResp
            If IsNumeric2(sResp) = True Then
                iCalibName = CDbl(sResp)
            Else
                iCalibName = 6250335
            End If
            If Math.Abs(iCalibName) > 16777215 Then
                iCalib_Name(k, giCurChan) = 6250335
            Else
                If IsNumeric2(s2) = True Then
                    s2 = CStr(iCalibName)
                Else
                    s2 = CStr(6250335)
                End If
                iCalib_Name(k, giCurChan) = CInt(s2)
            End If
            k += 1
        Loop
        ' The stored words are joined back into the calibration name, which is shown in both the
        ' text box and the label.
        txtCalib_Name.Text = Get_Clib_Name_From_Int32_Array()
        sCur_Calib_Name = txtCalib_Name.Text
        txtCalib_Name.BackColor = Color.White
        LbLCalibrationNameD.Text = sCur_Calib_Name
    End Sub

    Private Sub LbLNext2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbLNext2.TextChanged
    End Sub


    Private Sub LbLNext_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbLNext.TextChanged
    End Sub

    ''' <summary>
    ''' Gives the nine step-2 caption labels the same look: trailing dots, left alignment, height 18
    ''' and a light background.
    ''' </summary>
    Public Sub Do_Step2_Collection()
        Dim dv As New Collection
        dv.Add(LbLCalibName)
        dv.Add(LbL_Unit)
        dv.Add(LbLGainC_NC)
        dv.Add(LbLLoadCellmV_V)
        dv.Add(LbLLoadCellsCapacity)
        dv.Add(LbLMaximumLoad)
        dv.Add(LbLResolution)
        dv.Add(LbLZeroA2D_C_LC)
        dv.Add(LbLZeroBalance)
        Try
            For Each Lbl As Label In dv
                AddDots2end(Lbl)
                Lbl.TextAlign = ContentAlignment.MiddleLeft
                Lbl.Height = 18
                Lbl.BackColor = System.Drawing.SystemColors.ControlLight
            Next
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' The preview tip appears only on step 5 while LbLWeight is visible and shows a number. In
    ''' every other case an empty tip clears it, and both handlers below refresh it.
    ''' </summary>
    Public Sub Show_tipPreview()
        Dim sCurTip As String = ""
        If LbLWeight.Visible = True Then
            If CurStep = 5 Then
                If IsNumeric2(LbLWeight.Text) = True Then
                    sCurTip = Tooltips.gTipPreview
                End If
            End If
        End If
        toolTip1.SetToolTip(LbLWeight, sCurTip)
    End Sub

    Private Sub LbLWeight_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLWeight.VisibleChanged
        Show_tipPreview()
    End Sub

    Private Sub LbLWeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLWeight.TextChanged
        Show_tipPreview()
    End Sub

#End Region 'Methods

End Class
