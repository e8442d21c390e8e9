' Mirrors four output states onto LED-style controls, pushes setpoint and output-mode parameters
' to the board, and keeps the RS-485 address, the setpoint index selector and the tooltip texts in
' step with their text boxes. Output state travels as a four-character string of '1' and '0'.
' Get_LanroBex_Status builds that string and Show_Outputs_Status walks it, where character
' position i maps to OUTSTR(5 - i). Saving sends each parameter through a shared helper with its
' W-command and advances SetpointForm.ProgressBar1, then reads the parameters back and resets the
' board. The setpoint index combo box picks which of three setpoint boxes is shown and which value
' feeds the tooltip arithmetic.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.Control
Imports System.Collections.ObjectModel
Imports system.Math
Imports System.Threading.Thread

Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Prev_Output_Status_String is taken from the controls' current Checked flags, so the method
    ''' leaves early when Cur__Output_Status_String already matches them. Only positions whose
    ''' character differs are repainted.
    ''' </summary>
    Private Sub Show_Outputs_Status()
        Prev_Output_Status_String = Get_LanroBex_Status()
        If Cur__Output_Status_String = Prev_Output_Status_String Then Exit Sub
        ' "2222" matches neither '1' nor '0', so an empty previous string makes all four positions
        ' count as changed.
        If Prev_Output_Status_String = "" Then Prev_Output_Status_String = "2222"
        Dim i As Integer, c As Char, shift As Integer, ON_Color As System.Drawing.Color, OFF_Color As System.Drawing.Color

        ON_Color = Drawing.Color.Red : OFF_Color = Drawing.Color.Green

        For i = 1 To 4
            c = Cur__Output_Status_String.Substring(i - 1, 1)
            If Prev_Output_Status_String.Substring(i - 1, 1) <> c Then
                ' Character 1 is output 4 and character 4 is output 1: i = 1 gives shift = 4, the
                ' same order Get_LanroBex_Status writes.
                shift = 5 - i

                ' A '1' paints both LED colours red and checks the control; any other character
                ' paints both green and unchecks it.
                If c = "1" Then
                    OUTSTR(shift).LanroBexOutput.ActiveLedColor = ON_Color
                    OUTSTR(shift).LanroBexOutput.InactiveLedColor = ON_Color
                    OUTSTR(shift).LanroBexOutput.Checked = True
                Else
                    OUTSTR(shift).LanroBexOutput.ActiveLedColor = OFF_Color
                    OUTSTR(shift).LanroBexOutput.InactiveLedColor = OFF_Color
                    OUTSTR(shift).LanroBexOutput.Checked = False
                End If
            End If
            ' Pumps pending window messages so each LED change can be drawn before the next one.
            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' Builds the string from the Checked flags; for example, outputs 4 and 2 checked and 3 and 1
    ''' unchecked give "1010".
    ''' </summary>
    Private Function Get_LanroBex_Status() As String
        Dim i As Integer, strResult As String
        strResult = ""
        For i = 4 To 1 Step -1
            ' One character per output, OUTSTR(4) first, as Show_Outputs_Status reads it.
            If OUTSTR(i).LanroBexOutput.Checked Then strResult = strResult & "1" Else strResult = strResult & "0"
        Next
        Return strResult

    End Function

    '--------------------------------******************---------------------------------
    Public Sub SaveToBoard_Setpoint_parameters()
        ' Step added to the progress bar by this method's explicit increments; UpDate_ProgressBar1
        ' is handed the same value.
        Dim iMaxIndex As Integer = 5
        SetpointForm.ProgressBar1.Visible = True
        SetpointForm.ProgressBar1.Maximum = 100
        SetpointForm.ProgressBar1.Value = 0
        ' Sends the WiM mode indication with command W116, passing the text box, the stored value
        ' and the command to the shared save helper.
        If_Param_is_New_Then_Save_to_Board(SetpointForm.txtWiM_modeIndication, iWiMmodeIndication, "W116" & vbCr)
        UpDate_ProgressBar1(iMaxIndex)
        ' txtWork is a scratch box: it is loaded with the new enabled-setpoint value so the same
        ' helper can weigh it against iOldEnabledSPinWiMmode and send it with W121.
        SetpointForm.txtWork.Text = iNewEnabledSPinWiMmode
        Try
            If_Param_is_New_Then_Save_to_Board(SetpointForm.txtWork, iOldEnabledSPinWiMmode, "W121" & vbCr)
            UpDate_ProgressBar1(iMaxIndex)
        Catch ex As Exception
            Stop
        End Try

        Dim i As Byte
        For i = 1 To 4

            ' SPCurrIndex records which output is being handled while its two parameters are
            ' written.
            SPCurrIndex = i
            ' Output mode goes out as 0 when the combo box reads cManual and as 1 for any other
            ' text; the combo box's background colour is copied onto txtWork along with the value.
            If OUTSTR(i).CbxOutputMode.Text = cManual Then
                SetpointForm.txtWork.Text = 0
            Else
                SetpointForm.txtWork.Text = 1
            End If
            SetpointForm.txtWork.BackColor = OUTSTR(i).CbxOutputMode.BackColor
            If_Param_is_New_Then_Save_to_Board(SetpointForm.txtWork, OUTSTR(i).iOutputMode, W_OutputMode(i))
            SetpointForm.ProgressBar1.Value += iMaxIndex
            ' The setpoint uses the floating-point form of the helper, with the output's own text
            ' box, its fSetpoint and the command from W_Setpoint(i).
            If_fParam_is_New_Then_Save_to_Board(OUTSTR(i).txtSetpoint, OUTSTR(i).fSetpoint, W_Setpoint(i))
            UpDate_ProgressBar1(iMaxIndex)
        Next
        SetpointForm.ProgressBar1.Value += iMaxIndex
        SetpointForm.ProgressBar1.Value = ProgressBar1.Maximum
        Delay(cSR300)
        SetpointForm.ProgressBar1.Visible = False
        ' After the writes, the parameters are read back and the board is reset at iBaudRateCur.
        Read_Setpoint_parameters()
        Do_Board_Reset(iBaudRateCur)
    End Sub
    '--------------------------------******************---------------------------------
    Private Sub Restore_Forecolor_4_textbox()
        ' Skipped while the form is hidden. Both error-pointer controls are parked on LBLWork.
        ' Each control in Coll then gets red text if its Tag is "Yellow" and black text otherwise.
        ' An exception on one control goes to DoStop and the loop moves on.
        If Not Visible Then Exit Sub
        Dim ctrl As Control
        ErrorHiControl = LBLWork
        ErrorLoControl = LBLWork
        For Each ctrl In Coll
            Try
                If ctrl.Tag = "Yellow" Then
                    ctrl.ForeColor = Color.Red
                Else
                    ctrl.ForeColor = Color.Black
                End If
                Application.DoEvents()
            Catch ex As Exception
                DoStop()
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Reads the address into s. A numeric reply outside i_RS485_address_Min..i_RS485_address_Max
    ''' is replaced by 0: the box is hidden, W301 with value 0 is written back, and a cSR200 delay
    ''' follows. An in-range reply is shown and stored.
    ''' </summary>
    Private Sub Read_RS_485_address()
        Dim c As System.Drawing.Color, a As Double, s As String
        Read_LCIC_WIM(cR_RS485_address, txtRS485address, "0", s, "0")
        If IsNumeric2(s) Then
            a = CDbl(s) : If a < i_RS485_address_Min Or a > i_RS485_address_Max Then
                i_RS485_address = 0
                txtRS485address.Visible = False
                Write_LCIC_WIM("W301" & vbCr & "0" & vbCr, LBLWork, "0", s)
                Delay(cSR200)
            Else
                txtRS485address.Visible = True
                i_RS485_address = CInt(a)
            End If
            Update_RS485Address(i_RS485_address)
        End If

        ' Round-trips the address through txtRS485address and LBLWork. A non-zero address sets
        ' txt_RS485_address1 to 1 and txt_RS485_address to the value, while 0 clears both;
        ' i_RS485_address ends equal to txt_RS485_address.
        txtRS485address.Text = i_RS485_address
        LBLWork.Text = txtRS485address.Text
        i_RS485_address = CInt(LBLWork.Text)
        If LBLWork.Text <> "0" Then
            txt_RS485_address1 = 1
            txt_RS485_address = CInt(txtRS485address.Text)
        Else
            txt_RS485_address = 0
            txt_RS485_address1 = 0
        End If
        i_RS485_address = txt_RS485_address
        c = LBLWork.BackColor
        ' A yellow LBLWork leaves the box colours untouched; any other colour resets them to white
        ' and the communication group's fore colour.
        If c.Equals(System.Drawing.Color.Yellow) Then

        Else
            txtRS485address.BackColor = System.Drawing.Color.White
            txtRS485address.ForeColor = GrCommunication.ForeColor
        End If
        ' A non-numeric reply keeps the box hidden even after the text updates above.
        If Not IsNumeric2(s) Then txtRS485address.Visible = False
    End Sub
    Private Sub txtRS485address_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRS485address.TextChanged
        ' The range check against the address limits is delegated to Txt_box_Changed, which also
        ' receives i_RS485_address.
        Txt_box_Changed(sender, i_RS485_address_Min, i_RS485_address_Max, i_RS485_address)
    End Sub
    ''' <summary>
    ''' Indices 1 to 3 are copied to txtSetPointIndex and change detection runs; anything else goes
    ''' to DoStop. Either way the chosen setpoint box is shown and the tooltips are recalculated.
    ''' </summary>
    Private Sub cbxSetPointIndex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSetPointIndex.SelectedIndexChanged
        Dim j As Integer
        j = CInt(cbxSetPointIndex.Text)
        If j >= 1 And j <= 3 Then
            txtSetPointIndex.Text = j
            Are_data_changed()
        Else
            DoStop()
        End If
        ShowCurrentSetpoint(j)
        Do_Setpoint_toolTip()
    End Sub

    Private Sub cbxSetPointIndex_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSetPointIndex.TextChanged
        ' Ignored until the form has been activated. Any text other than "1", "2" or "3", numeric
        ' or not, is reset to "1" before the matching box is shown.
        If Not Activated_form_Flag Then Exit Sub
        Update_PW_Timeout()
        Dim s As String
        s = cbxSetPointIndex.Text
        If Not IsNumeric2(s) Then
            s = "1"
            cbxSetPointIndex.Text = "1"
        End If
        Dim ss As String = sender.text
        Select Case s
            Case "1"
            Case "2"
            Case "3"
            Case Else
                s = "1"
                cbxSetPointIndex.Text = "1"

        End Select
        ShowCurrentSetpoint(CInt(s))
        ' A light grey background marks an index that differs from the stored i_Setpoint_Index;
        ' white marks a match.
        If i_Setpoint_Index <> CInt(cbxSetPointIndex.Text) Then cbxSetPointIndex.BackColor = Drawing.Color.LightGray Else cbxSetPointIndex.BackColor = Drawing.Color.White

        Are_data_changed()
    End Sub
    ''' <summary>
    ''' All three boxes are hidden and moved to the combo box's top, then only the box for x is
    ''' shown, so the three share one spot. An x outside 1 to 3 leaves all three hidden.
    ''' </summary>
    Private Sub ShowCurrentSetpoint(ByVal x As Integer)
        Try
            txtSetpoint1.Visible = False
            txtSetpoint2.Visible = False
            txtSetpoint3.Visible = False
            txtSetpoint1.Top = cbxSetPointIndex.Top
            txtSetpoint2.Top = cbxSetPointIndex.Top
            txtSetpoint3.Top = cbxSetPointIndex.Top
            Select Case x
                Case 1
                    txtSetpoint1.Visible = True
                    txtSetpoint1.Top = cbxSetPointIndex.Top

                Case 2
                    txtSetpoint2.Visible = True
                    txtSetpoint2.Top = cbxSetPointIndex.Top
                Case 3
                    txtSetpoint3.Visible = True
                    txtSetpoint3.Top = cbxSetPointIndex.Top

            End Select

            FraWgt_time.Refresh()
        Catch ex As Exception
            Stop
        End Try
    End Sub

    Private Sub txtSetpoint2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetpoint2.TextChanged
        ' Checks the text against this setpoint's limits, then refreshes the tooltips from the new
        ' value.
        Txt_box_Changed(sender, f_Setpoint2_Min, f_Setpoint2_Max, f_Setpoint2)
        Do_Setpoint_toolTip()
    End Sub

    Private Sub txtSetpoint3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetpoint3.TextChanged
        Txt_box_Changed(sender, f_Setpoint3_Min, f_Setpoint3_Max, f_Setpoint3)
        Do_Setpoint_toolTip()
    End Sub
    ''' <summary>
    ''' Only port names containing "SCI" get the handshake; other names return True with nothing
    ''' written. It sends ":", "999" and a carriage return with short pauses, waits 700 ms and
    ''' reads. A reply with "-mode" after its first character, or any "*", means success.
    ''' </summary>
    Private Function Activate485_adress() As Boolean
        Dim j As Integer
        Dim sResponse As String = ""

        sShortPortName = sShortPortName
        j = 0
        If sShortPortName.IndexOf("SCI") >= 0 Then
again:

            m_CommPort.WriteCOM(":")
            System.Threading.Thread.Sleep(20)
            m_CommPort.WriteCOM("999")
            System.Threading.Thread.Sleep(20)
            m_CommPort.WriteCOM(vbCr)
            System.Threading.Thread.Sleep(700)
            Application.DoEvents()
            j += 1
            Dim NumBytes As Integer
            Try
                ' Any exception from the read ends the whole call with False after DoStop.
                NumBytes = m_CommPort.ReadCOM(220)
                If NumBytes > 0 Then
                    sResponse = m_CommPort.InputStreamString
                    If sResponse.IndexOf("-mode") > 0 Then
                        Activate485_adress = True
                        Exit Function
                    End If
                    If sResponse.IndexOf("*") >= 0 Then
                        Activate485_adress = True
                        Exit Function
                    End If
                Else
                    If Not sResponse = "" Then DoStop()
                End If
            Catch ex As Exception
                DoStop()
                Activate485_adress = False
                Exit Function
            End Try

                ' "OK" counts only from the second character on. Each failed pass adds a second
                ' step to j, so with j starting at 0 there are three attempts (j = 2, 4, 6) before
                ' False.
                If sResponse.IndexOf("OK") < 1 Then
                    j += 1
                    If j < 5 Then GoTo again
                    Activate485_adress = False
                    Exit Function
                End If
            Activate485_adress = True
        Else
            Activate485_adress = True
        End If
    End Function
    ''' <summary>
    ''' Sends ":999" and a carriage return in one write, waits 10 ms and reads. "-mode" after the
    ''' first character, or "OK" from the second character on, means success, with three passes as
    ''' in Activate485_adress. Here an exception returns True.
    ''' </summary>
    Private Function Activate485_adressOld() As Boolean
        Dim j As Integer
        Dim sResponse As String

        sShortPortName = sShortPortName
        j = 0
        If sShortPortName.IndexOf("SCI") >= 0 Then
again:

            m_CommPort.WriteCOM(":999" & vbCr)
            System.Threading.Thread.Sleep(10)
            Application.DoEvents()
            j += 1
            Dim NumBytes As Integer
            Try
                NumBytes = m_CommPort.ReadCOM(220)
                sResponse = m_CommPort.InputStreamString
                If sResponse.IndexOf("-mode") > 0 Then
                    Activate485_adressOld = True
                    Exit Function
                End If

            Catch ex As Exception
                DoStop()
                Activate485_adressOld = True
                Exit Function
            End Try

            If sResponse.IndexOf("OK") < 1 Then
                j += 1
                If j < 5 Then GoTo again
                Activate485_adressOld = False
                Exit Function
            End If
            Activate485_adressOld = True
        Else
            Activate485_adressOld = True
        End If
    End Function

    ''' <summary>
    ''' Runs only while Setpoint_toolTip_Flag is set and both the index and the selected setpoint
    ''' text are numeric. With a numeric weight interval, SUNIT is that percentage of the setpoint
    ''' (setpoint 200 and interval 5 give 10). iEND_STABILIZATION_WGT becomes
    ''' Get_A2D_From_Weight(SUNIT) minus iCalibZero.
    ''' </summary>
    Private Function Do_Setpoint_toolTip() As Boolean
        Dim s As String
        Dim SUNIT As Single
        If Not Setpoint_toolTip_Flag Then Exit Function
        If Not IsNumeric2(cbxSetPointIndex.Text) Then 'bad Setpoint index
            Exit Function
        End If
        Select Case Convert.ToInt32(cbxSetPointIndex.Text)

            Case 1 : s = txtSetpoint1.Text
            Case 2 : s = txtSetpoint2.Text
            Case 3 : s = txtSetpoint3.Text
        End Select
        If Not IsNumeric2(s) Then Exit Function 'bad Setpoint
        If IsNumeric2(s) Then

            If IsNumeric2(txtWeightInterval.Text) Then
                SUNIT = CDbl(0.01 * CDbl(s) * CDbl(txtWeightInterval.Text))
                iEND_STABILIZATION_WGT = Get_A2D_From_Weight(SUNIT) - iCalibZero
            End If
        End If
        ' Each label gets a tooltip with its own percentage applied to the current setpoint.
        Do_1_Setpoint_toolTip(LbLHiLimit, txtHiLimit, LbLUnitLoLim, CSng(s))
        Do_1_Setpoint_toolTip(LbLSlowAmount, txtSlowSpeedAmount, LbLUnitSlowAmount, CSng(s))
        Do_1_Setpoint_toolTip(LbLDeltaWeight, txtWeightInterval, LbLUnitDeltaWeight, CSng(s))
        Return True
    End Function
    ''' <summary>
    ''' Acts only when the percentage box is numeric. "XXXXX" in the template is replaced by the
    ''' label text, and the tooltip shows 0.01 × percent × setpoint in gsCurResolutionFormat with
    ''' the setpoint unit, e.g. 10 percent of 250 gives 25. The tooltip is attached to the unit
    ''' label.
    ''' </summary>
    Private Function Do_1_Setpoint_toolTip(ByVal LbLName As System.Windows.Forms.Label, ByVal txtProcent As System.Windows.Forms.TextBox, ByVal _LbLUnit As System.Windows.Forms.Label, ByVal txtSP_text As Single) As Boolean

        Dim SP As Single
        Dim s As String

        If IsNumeric2(txtProcent.Text) Then
            SP = CSng(txtProcent.Text)
            s = TooltipsSettings.Tip_LbLUnit.Replace("XXXXX", LbLName.Text)
            toolTip1.SetToolTip(_LbLUnit, s & " = " & (0.01 * SP * txtSP_text).ToString(gsCurResolutionFormat) & " " & LbLUnitSetPoint.Text)
        End If

    End Function
    ''' <summary>
    ''' Opens a new Lib_Settings form without blocking and disables the button; the password timeout
    ''' is refreshed before and after.
    ''' </summary>
    Private Sub btnLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibrary.Click
        Update_PW_Timeout()
        Lib_Settings_Form = New Lib_Settings
        Lib_Settings_Form.Show()
        btnLibrary.Enabled = False
        Update_PW_Timeout()
    End Sub

    Private Sub Do_Lib_toolTip()
        Dim s As String
        Dim s1 As String = ""
        s = ""

        ' The library name box is enabled only while ChkSave2Library is checked. The matching
        ' saved or not-saved tooltip goes on the check box, its group and the name box.
        txtLibName.Enabled = (ChkSave2Library.CheckState = CheckState.Checked)
        If txtLibName.Enabled Then s = TooltipsSettings.FillParamWillBeSaved Else s = TooltipsSettings.FillParamWillNotBeSaved
        toolTip1.SetToolTip(ChkSave2Library, s)
        toolTip1.SetToolTip(GrLibrary, s)
        toolTip1.SetToolTip(txtLibName, s)
    End Sub


End Class
