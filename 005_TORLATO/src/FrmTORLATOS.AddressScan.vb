' Lets an operator edit catch-mode parameters, pick which RS485 board the form talks to, probe a
' serial port for attached boards, and launch the sort-ranges form. The checkbox handlers compare
' each control with the value read from the board, grey any control that differs and report
' through Are_data_changed. CreateItemsForConMenu fills MenuItem64, indexed by address minus one,
' from the address checklist; SelectRS485address_Click and DisableContextMenu then index that
' array, so it must run first. AddressScan alternates two probe strings on m_CommPort, reopens the
' port between passes and classifies each reply. Set_Board_Addresses turns "*n" entries into
' coloured, checked address boxes.
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Threading.Thread
Imports NineRays.WinForms
Imports NineRaysConnectionMonitor
Imports COMM_PARAMS
Imports GlobalConsts
Imports NineRays
Imports SerialPortLib

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each TextChanged handler here passes its box, the field's min and max, and the target field
    ''' to Txt_box_Changed, so all range handling lives in that one routine.
    ''' </summary>
    Private Sub txtThreshold_In_CATCH_W_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtThreshold_In_CW.TextChanged
        Txt_box_Changed(sender, f_CATCH_W_Threshold_In_Min, f_CATCH_W_Threshold_In_Max, f_CATCH_W_Threshold_In)
    End Sub
    Private Sub txtSamplingRate_CATCH_W_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSamplingRate_CW.TextChanged
        Txt_box_Changed(sender, f_CATCH_W_SamplingRate_Min, f_CATCH_W_SamplingRate_Max, f_CATCH_W_SamplingRate)
    End Sub
    Private Sub txtImpactLevel_CATCH_W_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImpactLevel_CW.TextChanged
        Txt_box_Changed(sender, f_CATCH_W_ImpactLevel_Min, f_CATCH_W_ImpactLevel_Max, f_CATCH_W_ImpactLevel)
    End Sub
    ''' <summary>
    ''' Compares the checkbox with txt_CATCH_W_StartByReSet as read from the board, greys the box
    ''' when they differ, and lets Are_data_changed act on the shared flag.
    ''' </summary>
    Private Sub Chk_CATCH_W_modeStartsByReSet__Click()
        ' No comparison is made until Activated_form_Flag is set.
        If Activated_form_Flag = False Then Exit Sub

        Dim iStartByReSet As Integer
        ' CheckState value 1 is Checked; Unchecked and Indeterminate both count as 0.
        If chkCW_modeStartsByReSet.CheckState = 1 Then
            iStartByReSet = 1
        Else
            iStartByReSet = 0
        End If

        If iStartByReSet <> txt_CATCH_W_StartByReSet Then

            chkCW_modeStartsByReSet.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else

            Data1_are_changed_Flag = False
            chkCW_modeStartsByReSet.BackColor = Me.BackColor
        End If
        Are_data_changed()
    End Sub
    ''' <summary>
    ''' The click handler only delegates, so the comparison can also be run without event arguments.
    ''' </summary>
    Private Sub chkCW_modeStartsByReSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCW_modeStartsByReSet.Click
        Chk_CATCH_W_modeStartsByReSet__Click()
    End Sub

    Private Sub txtMinTimeMS_onScale_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinTimeMS_onScale.TextChanged
        Txt_box_Changed(sender, f_CATCH_W_MinTimeMS_onScale_Min, f_CATCH_W_MinTimeMS_onScale_Max, f_CATCH_W_MinTimeMS_onScale)
    End Sub

    Private Sub txtOpticSensorTimeout_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOpticSensorTimeout.TextChanged
        Txt_box_Changed(sender, f_CATCH_W_OpticSensorTimeout_Min, f_CATCH_W_OpticSensorTimeout_Max, f_CATCH_W_OpticSensorTimeout)
    End Sub
    ''' <summary>
    ''' The optic sensor and the input threshold exclude each other: ticking the sensor disables the
    ''' threshold box and enables the timeout box, and unticking reverses both.
    ''' </summary>
    Private Sub ChkOpticSensorInUse__Click()
        If Activated_form_Flag = False Then Exit Sub

        Dim iStartByReSet As Integer
        If ChkOpticSensorInUse.CheckState = 1 Then
            txtThreshold_In_CW.Enabled = False ' ether Threshold_In or NoData_Optic
            iStartByReSet = 1
        Else
            iStartByReSet = 0
            txtThreshold_In_CW.Enabled = True
        End If
        ' The right side is a Boolean comparison, so the timeout box is editable only while the
        ' sensor is ticked.
        txtOpticSensorTimeout.Enabled = iStartByReSet = 1

        ' The reference is iReaD_CATCH_W_OpticSensorInUse, the value read from the board; a match
        ' restores the form background.
        If iStartByReSet <> iReaD_CATCH_W_OpticSensorInUse Then
            ChkOpticSensorInUse.BackColor = Color.LightGray
            Data1_are_changed_Flag = True
        Else
            Data1_are_changed_Flag = False
            ChkOpticSensorInUse.BackColor = Me.BackColor
        End If
        Are_data_changed()
    End Sub
    Private Sub ChkOpticSensorInUse_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkOpticSensorInUse.Click
        ChkOpticSensorInUse__Click()
    End Sub

    ''' <summary>
    ''' Builds one context-menu item for each ticked entry among the first 64 of
    ''' ChkLstbxRS485Address. Items are stored at MenuItem64(m), where m is the address minus one,
    ''' so unticked addresses leave empty slots. For example, ticks at indexes 2 and 5 produce
    ''' "RS485-&gt;3" at menu position 0 and "RS485-&gt;6" at position 1. The list must hold at
    ''' least 64 items, or GetItemCheckState throws.
    ''' </summary>
    Sub CreateItemsForConMenu()
        Dim m As Integer
        Dim chkState As CheckState

        iFirstRS485Address = iFirstRS485Address
        iPrev_RS485Address = iFirstRS485Address
        ' -1 means the current address is not among the ticked entries; iPrev_RS485Address then
        ' keeps the value set above.
        Dim iSelectedRS485Address As Integer = -1
        Dim MenuItemIndex As Integer = 0
        For m = 0 To 63
            chkState = F_SEL_RS485Address.ChkLstbxRS485Address.GetItemCheckState(m)
            If chkState = CheckState.Checked Then
                MenuItem64(m) = New MenuItem

                Me.ContextMenuSelectAddress.MenuItems.AddRange(New MenuItem() {MenuItem64(m)})
                MenuItem64(m).Index = MenuItemIndex
                MenuItemIndex = MenuItemIndex + 1
                ' SelectRS485address_Click parses the number after this "RS485->" prefix, so the
                ' two must stay in step.
                MenuItem64(m).Text = "RS485->" & (m + 1)
                If m + 1 = iFirstRS485Address Then iSelectedRS485Address = m

                AddHandler MenuItem64(m).Click, AddressOf SelectRS485address_Click

            End If
        Next
        ' The active address is shown disabled and checked, so it cannot be chosen again, and
        ' iPrev_RS485Address is stored one-based.
        If iSelectedRS485Address >= 0 And iSelectedRS485Address <= 63 Then
            MenuItem64(iSelectedRS485Address).Enabled = False
            MenuItem64(iSelectedRS485Address).Checked = Not MenuItem64(iSelectedRS485Address).Enabled
            iPrev_RS485Address = iSelectedRS485Address + 1
        End If
    End Sub

    ''' <summary>
    ''' Switches the form to another RS485 board. It parses the address from the item text, checks
    ''' that the board answers and what mode it is in, then swaps which menu item is disabled and
    ''' rereads the parameters. Any exception ends in DoStop.
    ''' </summary>
    Private Sub SelectRS485address_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMenuItem1.Click
        Dim iPos As Integer
        Dim S_Address As String = sender.text
        Dim FullText As String = sender.text

        ' The password timeout is refreshed even when the click is then ignored.
        ParamLockPW.Update_PW_Timeout()

        ' While the button shows the resume caption, the form is suspended and no address change
        ' is taken.
        If btnSuspendResume.Text = csResume Then
            Exit Sub
        End If

        Try
            ' The previous item is re-enabled first; each failure path below disables and checks
            ' it again, so the menu still marks the old board.
            MenuItem64(iPrev_RS485Address - 1).Enabled = True
            MenuItem64(iPrev_RS485Address - 1).Checked = Not MenuItem64(iPrev_RS485Address - 1).Enabled

            ' "RS485->" is 7 characters long, so Substring(iPos + 7) leaves just the number;
            ' "RS485->12" yields "12".
            iPos = S_Address.IndexOf("RS485->")
            If iPos >= 0 Then
                FullText = S_Address.Substring(iPos + 7)
                ' Implicit string-to-integer conversion; text that is not numeric throws and
                ' reaches DoStop.
                iPos = FullText
                ' A result of 0 means the new address gave no response, and the old address stays
                ' current.
                If ActivateNewAddress_New(iPos) = 0 Then
                    sFirstRS485Address = FullText
                    MessageBox.Show("No response from address " & sFirstRS485Address & vbLf + vbCr & "Please select another address.", cAttention, MessageBoxButtons.OK)
                    MenuItem64(iPrev_RS485Address - 1).Enabled = False
                    MenuItem64(iPrev_RS485Address - 1).Checked = Not MenuItem64(iPrev_RS485Address - 1).Enabled

                    Exit Sub
                End If
                ' iEnd1_or_Ignore0 is held at 0 only for the mode query and is set back to 1 right
                ' after it.
                iEnd1_or_Ignore0 = 0
                Dim iAns As Integer = Is_theBoard_in_Gen_Mode()
                iEnd1_or_Ignore0 = 1

                ' A result of 0 means the board echoed "V" or Test_1st_Char gave 0. The previous
                ' address is activated again and kept.
                If iAns = 0 Then

                    sFirstRS485Address = FullText
                    MenuItem64(iPrev_RS485Address - 1).Enabled = False
                    MenuItem64(iPrev_RS485Address - 1).Checked = Not MenuItem64(iPrev_RS485Address - 1).Enabled
                    ActivateNewAddress_New(iPrev_RS485Address)
                    Exit Sub
                End If

                ' The order here matters: the menu swap and iPrev_RS485Address are updated before
                ' DisableContextMenu(False) locks the menu for the parameter read.
                New_address_Flag = True
                iFirstRS485Address = iPos
                MenuItem64(iPrev_RS485Address - 1).Enabled = True
                MenuItem64(iPrev_RS485Address - 1).Checked = Not MenuItem64(iPrev_RS485Address - 1).Enabled
                MenuItem64(iFirstRS485Address - 1).Enabled = False
                MenuItem64(iFirstRS485Address - 1).Checked = Not MenuItem64(iFirstRS485Address - 1).Enabled

                iPrev_RS485Address = iFirstRS485Address
                AddressChanged_Flag = True
                DisableContextMenu(False)
                ProgressBar1.Visible = True

                ' The Double product is converted to an integer; with Maximum 100 the bar shows
                ' 20, then 80 after reading.
                ProgressBar1.Value = 0.2 * ProgressBar1.Maximum
                Read_Param_from_Board()

                ProgressBar1.Value = 0.8 * ProgressBar1.Maximum
                Update_RS485Address(iFirstRS485Address)
                ProgressBar1.Value = ProgressBar1.Maximum
                AddressChanged_Flag = False
                ProgressBar1.Value = ProgressBar1.Maximum
                ' DisableContextMenu(True) enables every item again except the one for the new
                ' address.
                DisableContextMenu(True)
                ProgressBar1.Visible = False
            Else
                ' Item text without the "RS485->" prefix stops the form.
                DoStop()
            End If
        Catch ex As Exception
            DoStop()
        End Try
    End Sub

    ''' <summary>
    ''' Probes the port for boards. It returns "UserStoppedAddScan" when the user stops, "RS232adr0"
    ''' when a board answers directly without an RS485 address, and the raw reply when it contains
    ''' "*" address entries. It returns an empty string after three unusable passes.
    ''' </summary>
    Public Function AddressScan(ByVal NewAddress As Integer) As String
        Dim iSelectedAddress As Integer = 0
        Dim j As Integer
        Dim Flag_LCIC_WIM_FirstResponse As Boolean
        Dim RS485Address As String = ""
        Dim iDelayMs As Integer = 40
        Dim iCurrentCalibratedAddress As Integer
        Dim icount As Integer = 0
        Dim iDelayBetweenAddress As Integer = cSR800_B * iDelayMs
        Dim tickStart As Integer
        Dim iAns As Integer
        Dim resp As String
        Dim i_nrec As Integer
        Dim iErroorHandlingCounter As Integer = 0
        Dim iDefault_ResponseCount As Integer = 0

        ' Each Continue Do starts a fresh pass, which closes and reopens the port at the current
        ' iBaudRateCur.
        Do
            Flag_LCIC_WIM_FirstResponse = False
            iSelectedAddress = 0
            m_CommPort.Close()
            iCurrentCalibratedAddress = 0
            A2D_WGT_Flag = True
            TotalAddressNumber = 0
            Dim sWaitMsg As String = CommonMessages.csRS485Please_Wait1
            sWaitMsg = sWaitMsg.Replace("XXXXX", "'" + F_SEL_RS485Address.btnStop.Text + "'")
            GlobalConsts.F_SEL_RS485Address.LbLMsg.Text = CommonMessages.csRS485Please_Wait0
            GlobalConsts.F_SEL_RS485Address.LbLMsg.Text &= vbCrLf & sWaitMsg

            ' The port is opened with 8 data bits, no parity, one stop bit and a 4096 buffer.
            m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            ' iErroorHandlingCounter records the last stage reached, so the Catch can tell a
            ' failed ReadCOM (stage 4) from later failures.
            iErroorHandlingCounter = 1
            icount = 1

' Timeouts and "?100" replies jump back here to resend a probe without reopening the port.
repeat_Send_Command:
            RS485Address = ""
            tickStart = GetTickCount()
            ' icount starts at 1, so ":999" plus CR goes out first; each retry bumps icount and
            ' switches to "::", then back again.
            If icount Mod 2 = 0 Then
                m_CommPort.WriteCOM_New("::")
            Else
                m_CommPort.WriteCOM(":999" & vbCr)
            End If
            iErroorHandlingCounter = 3
            j = 0
            While True
                If Flag_UserStoppedAddressScanning Then
                    Flag_UserStoppedAddressScanning = False
                    Return "UserStoppedAddScan"
                End If
                ' A disabled Stop button switches to manual selection. RS485Address is still empty
                ' at this point, so "" is returned.
                If F_SEL_RS485Address.btnStop.Enabled = False Then

                    Do_Manual_Address_Selection()
                    Return RS485Address
                End If
                ' While the board answers, the address boxes 1 to giMaximalAddress (at most 64)
                ' are flashed one at a time, 40 ms each, and undetected boxes are left marked not
                ' detected. With a limit of 32 this takes about 1.3 s, and DoEvents keeps the Stop
                ' button responsive.
                iCurrentCalibratedAddress = 1
                While iCurrentCalibratedAddress <= 64
                    If Flag_UserStoppedAddressScanning = True Then Exit While

                    Dim clrAddress As Color = F_SEL_RS485Address.chkAddressList(iCurrentCalibratedAddress).BackColor
                    If Not clrAddress.Equals(GlobalConsts.ColChecked_And_Detected) Then
                        F_SEL_RS485Address.chkAddressList(iCurrentCalibratedAddress).BackColor = GlobalConsts.ColUnchecked
                        F_SEL_RS485Address.chkAddressList(iCurrentCalibratedAddress).Refresh()
                        F_SEL_RS485Address.chkAddressList(iCurrentCalibratedAddress).BackColor = ColChecked_And_Not_Detected
                    End If
                    Delay(iDelayMs)

                    System.Windows.Forms.Application.DoEvents()
                    If iCurrentCalibratedAddress >= giMaximalAddress Then Exit While
                    iCurrentCalibratedAddress = iCurrentCalibratedAddress + 1
                End While
                If Flag_UserStoppedAddressScanning Then
                    Flag_UserStoppedAddressScanning = False
                    Return "UserStoppedAddScan"
                End If
                Try
                    ' A further 500 ms pause comes before the read, so the reply has time to
                    ' arrive.
                    Delay(500)

                    iErroorHandlingCounter = 4
                    i_nrec = m_CommPort.ReadCOM(500)
                    iErroorHandlingCounter = 5
                    resp = m_CommPort.InputStreamString
                    iErroorHandlingCounter = 6
                    ' The input string is trimmed to the count actually received.
                    resp = resp.Substring(0, i_nrec)

                    iErroorHandlingCounter = 7

                    ' A "Catch-mode" reply means the board answered directly in that mode.
                    ' Exit_From_XXX_mode returning 1 gives "RS232adr0"; any other result calls
                    ' DoStop, and the reply still goes through the address check below.
                    If resp.IndexOf("Catch-mode") >= 0 Then
                        Flag_LCIC_WIM_FirstResponse = True
                        iAns = Exit_From_XXX_mode(resp, "Catch-mode")
                        If iAns = 1 Then
                            SerialPortAddr0_FLag = True
                            Return "RS232adr0"
                        Else
                            DoStop()
                        End If

                    ElseIf (resp.IndexOf("00 OK") >= 0) Or (resp.IndexOf("FALSE") >= 0) Or (resp.IndexOf("RS485") >= 0) Then
                        ' "00 OK", "FALSE" or "RS485" in the reply means a board on address 0.
                        ' Automatic baud selection is switched on if it was off.
                        Flag_LCIC_WIM_FirstResponse = True

                        SerialPortAddr0_FLag = True
                        iFirstRS485Address = 0
                        If F_SEL_PRT.Flag_Baudrate_Auto = 0 Then F_SEL_PRT.Flag_Baudrate_Auto = 1
                        Return "RS232adr0"

                    ElseIf resp.IndexOf("?100") >= 0 Then
                        ' For "?100", the other probe string is sent next.
                        icount = icount + 1

                        GoTo repeat_Send_Command
                    End If
                    RS485Address = RS485Address & resp
                    If RS485Address <> "" Then
                        ' "*" marks address entries in the form that Set_Board_Addresses parses;
                        ' the port is saved as the last one that worked.
                        If RS485Address.IndexOf("*") >= 0 Then
                            Flag_LCIC_WIM_FirstResponse = True
                            F_SEL_RS485Address.AddressesScanning(RS485Address)
                            F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                            Return RS485Address
                        End If
                        ' Replies without "*" count as failures: the first two restart the pass,
                        ' and the third resets the count and returns "".
                        iDefault_ResponseCount = iDefault_ResponseCount + 1
                        If iDefault_ResponseCount <= 2 Then Continue Do
                        iDefault_ResponseCount = 0
                        Return ""
                    Else
                        iDefault_ResponseCount = iDefault_ResponseCount + 1
                        If iDefault_ResponseCount <= 2 Then Continue Do
                        iDefault_ResponseCount = 0
                        Return ""

                    End If

                Catch ex As Exception
                    ' Read timeouts resend the probe until icount passes 8, which allows up to
                    ' seven retries in a pass.
                    If ex.Message.IndexOf("Read Error: Timeout error") >= 0 Then
                        icount = icount + 1
                        If icount <= 8 Then GoTo repeat_Send_Command
                    End If

                    ' A failure inside ReadCOM itself repeats the sweep and the read up to twice
                    ' more without sending a new probe.
                    If iErroorHandlingCounter = 4 Then
                        j = j + 1
                        If j < 3 Then
                            System.Windows.Forms.Application.DoEvents()
                            Continue While
                        End If
                    End If
                    ' Other failures share the three-strike count with unusable replies.
                    iDefault_ResponseCount = iDefault_ResponseCount + 1
                    If iDefault_ResponseCount <= 2 Then Continue Do
                    iDefault_ResponseCount = 0
                    ' If nothing in this pass set Flag_LCIC_WIM_FirstResponse and the rate is
                    ' 19200 or below, the scan tells the user, switches to 115200 and starts over.
                    If Not Flag_LCIC_WIM_FirstResponse Then
                        If iBaudRateCur <= 19200 Then
                            iBaudRateCur = 115200
                            Dim sMsg As String = sMsgNoComm_tion_BR19200_1 & vbLf & vbCr
                            sMsg = sMsg & sMsgNoComm_tion_BR19200_2 & vbLf & vbCr
                            sMsg = sMsg & sMsgNoComm_tion_BR19200_3 & vbLf & vbCr
                            sMsg = sMsg & sMsgNoComm_tion_BR19200_4 & vbLf & vbCr
                            sMsg = sMsg & sMsgNoComm_tion_BR19200_5 & vbLf & vbCr
                            sMsg = sMsg & sMsgNoComm_tion_BR19200_6 & vbLf & vbCr
                            sMsg = sMsg & sMsgNoComm_tion_BR19200_7
                            MessageBox.Show(sMsg, cAttention, MessageBoxButtons.OK)
                            F_SEL_RS485Address.LbLPCBaudrate.Text = "PC Baudrate = " & iBaudRateCur
                            iDefault_ResponseCount = 0
                            Continue Do
                        End If

                    Else
                        Return ""
                    End If
                    ' Reached when the rate is already above 19200. Exit Function returns the
                    ' String default, Nothing, rather than "".
                    Exit Function

                End Try
            End While
        Loop

    End Function

    ''' <summary>
    ''' Marks every box from sti to endi inclusive as not detected, unless it is already marked
    ''' detected.
    ''' </summary>
    Private Sub FixUnExistAddressess(ByVal sti As Integer, ByVal endi As Integer)
        Dim i As Integer
        Dim clrAddress As Color
        For i = sti To endi
            clrAddress = F_SEL_RS485Address.chkAddressList(i).BackColor
            If Not clrAddress.Equals(GlobalConsts.ColChecked_And_Detected) Then
                F_SEL_RS485Address.chkAddressList(i).BackColor = GlobalConsts.ColChecked_And_Not_Detected
                F_SEL_RS485Address.chkAddressList(i).Refresh()
            End If
        Next  ' next i
    End Sub
    ''' <summary>
    ''' Parses replies shaped like "*3" CR "*7" CR, with ci2 as the lowest address not yet settled.
    ''' From ci2 1, entry 3 marks boxes 1 to 3 and then sets 3 as detected, and ci2 becomes 3. Entry
    ''' 7 then marks 3 to 7, where 3 keeps its detected colour, and sets 7 as detected. The loop
    ''' ends when the remainder is empty.
    ''' </summary>
    Private Sub Set_Board_Addresses(ByVal ci2 As Integer, ByVal SResp As String)
        Dim sRemaining As String = SResp
        Dim ind1 As Integer
        Dim ind2 As Integer
        Dim i As Integer

        While True
            Try
                ind1 = sRemaining.IndexOf("*")
                If ind1 >= 0 Then
                    ind2 = sRemaining.IndexOf(vbCr, ind1)
                    ' An entry needs a CR after its digits; a missing CR, or an address below ci2,
                    ' ends the parse with the rest unread.
                    If ind2 > 1 Then
                        ' The digits are converted implicitly; a non-numeric entry throws and goes
                        ' to DoStop.
                        i = sRemaining.Substring(ind1 + 1, ind2 - ind1 - 1)
                        If i >= ci2 Then
                            FixUnExistAddressess(ci2, i)
                            F_SEL_RS485Address.chkAddressList(i).BackColor = ColChecked_And_Detected
                            F_SEL_RS485Address.chkAddressList(i).Checked = True
                            F_SEL_RS485Address.chkAddressList(i).Enabled = False
                            TotalAddressNumber = TotalAddressNumber + 1
                            ' TotalAddressNumberMax keeps the highest count seen across scans, and
                            ' the label shows that value.
                            If TotalAddressNumberMax < TotalAddressNumber Then TotalAddressNumberMax = TotalAddressNumber
                            F_SEL_RS485Address.LbLTotalAddressNumber.Text = TotalAddressNumberMax
                            F_SEL_RS485Address.LbLTotalAddressNumber.Visible = True
                            F_SEL_RS485Address.LbLTotalAddress.Visible = True
                            ' iDefault_Active_Address ends as the highest detected address.
                            If iDefault_Active_Address < i Then
                                iDefault_Active_Address = i
                            End If
                            ci2 = i
                            sRemaining = sRemaining.Substring(ind2 + 1)
                            If sRemaining <> "" Then
                                Continue While
                            End If
                        End If
                    End If
                Else
                    ' A remainder with no "*" calls DoStop.
                    DoStop()
                End If
            Catch ex As Exception
                DoStop()
            End Try
            ' Every path that does not continue leaves the loop after one pass.
            Exit While
        End While


    End Sub
    Sub Do_Manual_Address_Selection()
        F_SEL_RS485Address.Show_Address_List(True)
    End Sub
    ''' <summary>
    ''' Enables or disables all existing address items, but always keeps the current address
    ''' disabled. It does nothing on USB ports other than USB2SCI, or when the address is 0 (direct
    ''' connection).
    ''' </summary>
    Private Sub DisableContextMenu(ByVal FT As Boolean)

        If (sShortPortName.IndexOf("USB") >= 0) AndAlso (sShortPortName.IndexOf("USB2SCI") < 0) Then
            Exit Sub
        End If
        Dim ii As Integer
        If iFirstRS485Address = 0 Then Exit Sub
        For ii = 0 To 63
            If Not MenuItem64(ii) Is Nothing Then
                MenuItem64(ii).Enabled = FT
            End If

        Next
        MenuItem64(iFirstRS485Address - 1).Enabled = False

    End Sub

    Private Sub Update_RS485Address(ByVal iRS485Address As Integer)
        ' The caption text is expected to end with an open bracket that this closing ")"
        ' completes.
        GrCurWeight.Text = Messages.GrCurWeight_Text & iRS485Address & ")"
    End Sub

    ''' <summary>
    ''' Sends "n" and expects exactly "#" plus the address plus CR each time. It returns 0 after
    ''' four matching replies, 1 for a wrong or empty reply, 2 for a reply longer than expected, and
    ''' 3 on an exception. For address 5 the expected reply is 3 characters, so a 4-character reply
    ''' gives 2.
    ''' </summary>
    Function Command_n_222(ByVal Rs485adr As Integer) As Integer
        Dim S As String = "#" & Rs485adr & ChrW(13)
        Dim s1 As String
        Dim k1 As Integer = S.Length
        Dim iRec As Integer
        Dim j As Integer = 0

        Try
            While True
                m_CommPort.WriteCOM("n")
                ' Each attempt waits 700 ms, so a full match takes about 2.8 s.
                Delay(700)
                iRec = m_CommPort.Read(229)
                If iRec > k1 Then
                    Return 2
                ElseIf iRec > 0 Then
                    s1 = m_CommPort.InputStreamString
                    s1 = s1.Substring(0, iRec)
                    If s1 = S Then    ' addresses matched
                        j = j + 1
                        If j <= 3 Then Continue While
                        Return 0
                    Else   '  Board response is wrong
                        Return 1

                    End If
                Else
                    Return 1
                End If
            End While
        Catch ex As Exception
            Return 3

        End Try
    End Function

    ''' <summary>
    ''' Sleeps on the calling thread, so the UI does not repaint during the wait.
    ''' </summary>
    Public Sub Delay(ByVal iTime As Integer)
        System.Threading.Thread.Sleep(iTime)
    End Sub

    ''' <summary>
    ''' Pumps pending messages once, then sleeps.
    ''' </summary>
    Public Sub DoEventsAndDelay(ByVal iTime As Integer)
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(iTime)
    End Sub

    ''' <summary>
    ''' Sends "V" and classifies the reply: 5 if it contains "LCIC-4CH", 0 if the first character is
    ''' "V", otherwise the Test_1st_Char result. Results other than 1, -10 or 0 also close the port.
    ''' An empty reply makes Substring throw, and after DoStop the function falls through returning
    ''' 0.
    ''' </summary>
    Private Function Is_theBoard_in_Gen_Mode() As Integer
        Dim iRec As Integer
        Dim s As String
        Dim Ans As Integer
        Try
            m_CommPort.WriteCOM("V")
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
            iRec = m_CommPort.ReadCOM(20)
            ' sCard_version keeps the whole raw reply, not just the first character.
            sCard_version = m_CommPort.InputStreamString
            If sCard_version.IndexOf("LCIC-4CH") >= 0 Then Return 5
            s = sCard_version.Substring(0, 1)
            If s = "V" Then    ' board has answered "V"   is not in WIM-mode

                Return 0
            Else
                Ans = Test_1st_Char(s)

                If Ans = 1 Then
                    Return 1

                ElseIf Ans = -10 Then

                    Return -10
                ElseIf Ans = 0 Then

                    Return 0
                Else

                    m_CommPort.Close()
                    Return Ans
                End If
            End If
        Catch ex As Exception
            DoStop()
        End Try
    End Function

    Private Sub InitToolTipInstructions4ALL_mode()
        Dim TTSR As String = "  " & vbLf & vbCr & "  " & vbLf & vbCr & "  "
        ' The tooltip is set only while the group caption equals Messages.GrBaudrate_Txt.
        If GrBaudrate.Text = Messages.GrBaudrate_Txt Then
            toolTip1.SetToolTip(Me.GrBaudrate, TooltipsSettings.csShow_Recovery_timeout_value)
        End If

    End Sub

    ''' <summary>
    ''' Builds the multi-line WIM-mode tooltips by joining resource strings with vbCrLf; most labels
    ''' share their text with the matching unit label. The start-mode tip follows the reset checkbox
    ''' state at the time of the call.
    ''' </summary>
    Private Sub InitToolTipInstructions4Wim_mode()
        Dim csTip, TTSR As String

        If ChkWiMmodeStartByReset.CheckState = CheckState.Checked Then
            toolTip1.SetToolTip(Me.Gr_Start_End_Mode, TooltipsSettings.sTipWIMmodeHowTostart_chk)
        Else
            toolTip1.SetToolTip(Me.Gr_Start_End_Mode, TooltipsSettings.sTipWIMmodeHowTostart_unchk)
        End If

        TTSR = TooltipsSettings.sTipWIMmodeTimeout1 & vbCrLf
        TTSR = TTSR & TooltipsSettings.sTipWIMmodeTimeout2 & vbCrLf
        TTSR = TTSR & TooltipsSettings.sTipWIMmodeTimeout3

        toolTip1.SetToolTip(Me.GrTimeout, TTSR)

        toolTip1.SetToolTip(Me.LbLWim_Timeout, TTSR)

        Dim TTip As String = ""
        TTip = TooltipsSettings.TipGetResultImmediately1 & vbCrLf
        TTip = TTip & TooltipsSettings.TipGetResultImmediately2 & vbCrLf
        TTip = TTip & TooltipsSettings.TipGetResultImmediately3 & vbCrLf
        TTip = TTip & TooltipsSettings.TipGetResultImmediately4

        toolTip1.SetToolTip(Me.ChkGetResultsimmediately, TTip)

        TTip = ""

        TTip = TooltipsSettings.TipLbLThreshold1 & vbCrLf
        TTip = TTip & TooltipsSettings.TipLbLThreshold2 & vbCrLf
        TTip = TTip & TooltipsSettings.TipLbLThreshold3
        toolTip1.SetToolTip(Me.LbLThreshold, TTip)
        toolTip1.SetToolTip(Me.LbLUnit_threshold, TTip)
        ' AutoPopDelay and ShowAlways apply to every tip on toolTip1, not just the ones set above.
        toolTip1.AutoPopDelay = cSR5000
        toolTip1.ShowAlways = True

        csTip = ""
        csTip = csTip & TooltipsSettings.TipScaleWidth1 & vbCrLf
        csTip = csTip & TooltipsSettings.TipScaleWidth2
        toolTip1.SetToolTip(Me.LbLScaleWidth, csTip)
        toolTip1.SetToolTip(Me.LbLUnit_ScaleWidth, csTip)

        csTip = ""
        csTip = csTip & TooltipsSettings.TipMaxSpeed1 & vbCrLf
        csTip = csTip & TooltipsSettings.TipMaxSpeed2 & vbCrLf
        csTip = csTip & TooltipsSettings.TipMaxSpeed3
        toolTip1.SetToolTip(Me.LbLMaxSpeed, csTip)
        toolTip1.SetToolTip(Me.LbLUnit_MaxSpeed, csTip)

        csTip = ""
        csTip = csTip & TooltipsSettings.TipSpeedCorrectionFactor1 & vbCrLf
        csTip = csTip & TooltipsSettings.TipSpeedCorrectionFactor2 & vbCrLf
        csTip = csTip & TooltipsSettings.TipSpeedCorrectionFactor3
        toolTip1.SetToolTip(Me.LbLSpeedCorrectionFactor, csTip)

        Dim TTip_Limit_ms As String = ""
        TTip_Limit_ms = TooltipsSettings.TipTime_Limit_ms1 & vbCrLf
        TTip_Limit_ms = TTip_Limit_ms & TooltipsSettings.TipTime_Limit_ms2

        toolTip1.SetToolTip(Me.LbLTime_Limit_ms, TTip_Limit_ms)
        toolTip1.SetToolTip(Me.LbLUnitStartUp_ms, TTip_Limit_ms)

        csTip = ""
        csTip = TooltipsSettings.TipImpactLevel_wim1 & vbCrLf
        csTip = csTip & TooltipsSettings.TipImpactLevel_wim2

        toolTip1.SetToolTip(Me.LbLImpactLevel_wim, csTip)

        csTip = ""
        csTip = csTip & TooltipsSettings.TipSensitivity1 & vbCrLf
        csTip = csTip & TooltipsSettings.TipSensitivity2
        toolTip1.SetToolTip(Me.LbLSensitivity, csTip)

        csTip = ""
        csTip = TooltipsSettings.TipIntegration1 & vbCrLf
        csTip = csTip & TooltipsSettings.TipIntegration2

        toolTip1.SetToolTip(Me.LbLIntegration, csTip)
        toolTip1.SetToolTip(Me.LbLExpectedSpeed, TooltipsSettings.TipExpectedSpeed)

    End Sub

    Private Sub btnSortRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSortRange.Click
        ' When selection range size has to be remembered:
        PARAM_RangeSize = txtRangeSize.Text
        If ChkGroup.Checked Then
            ' If the program called from the M_Form with "Groups" flag set, the group may be selected
            ' The default value is 0
            PARAM_ListboxGroup_SelectedIndex = Master_M_Form.ListboxGroup.SelectedIndex
        Else
            PARAM_ListboxGroup_SelectedIndex = 0
        End If
        ' Called only after PARAM_RangeSize and PARAM_ListboxGroup_SelectedIndex are assigned.
        CreateSortParamFile()

        Dim midiFile As String
        ' 2. check if the Range Size  has been changed?
        ' if yes --- save it to the Board
        ' The main loop waits meanwhile: its weight and output requests would fall between the
        ' write's address and value. A click taken during a pass (the port's waits pump events)
        ' leaves the timer off, as that pass turns it on when it ends.
        Dim bMainLoopTimerOn As Boolean = TimerMainLoop.Enabled
        TimerMainLoop.Enabled = False
        ' Light gray marks a range size edited since the last read; only then is it written to the
        ' board and read back.
        If txtRangeSize.BackColor.Equals(Color.LightGray) Then
            If_fParam_is_New_Then_Save_to_Board(txtRangeSize, GlobalConsts.RealArraySortRangeSize, cW_SORT_RANGE_SIZE_N)

            Read_LCIC_WIM(cR_SORT_RANGE_SIZE_N, txtRangeSize, "0", midiFile, cD_SORT_RANGE_SIZE)

            ' CInt throws if the read-back text is not numeric.
            GlobalConsts.RealArraySortRangeSize = CInt(txtRangeSize.Text)
        End If
        TimerMainLoop.Enabled = bMainLoopTimerOn

        Me.Refresh()
        ' The port is closed before the sort-ranges form is created and run.
        m_CommPort.Close()
        RunSortRangesForm_Flag = True
        CreateRunSortRangesForm()
        Me.Refresh()
        Delay(cSR200)
        RunSortRangesForm()
        ' ChildFileClosed.txt is deleted only after RunSortRangesForm returns.
        DeleteFile("ChildFileClosed.txt")
        btnSuspendResume.Enabled = False
        Me.Refresh()

    End Sub
End Class
