' Handles the form's calibration-date and static-mode parameter traffic with the board, plus the
' checks that flag invalid text-box input. Parameters are read and written over m_CommPort as
' "R"/"W" plus a numeric address plus CR, with the value after it for writes; single-character
' commands switch modes and outputs. Init_Calib_Name_R_Command must fill the per-channel address
' strings before ReadDateTimeCalib runs, which ReadDateTimeCalibFor2Channels ensures. The
' validation methods share lblErrMessage, Do_txt_enabled and the error-control fields: a failing
' check disables the other inputs and leaves only the offending box editable.
Imports System.IO.Ports
Imports System.Threading
Imports NineRays.Windows.Forms
Imports System.Drawing.Color
Imports NineRays
Imports System.Windows.Forms.ScrollBarRenderer
Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

#Region "FrmTORLATOS"

    ''' <summary>
    ''' Unpacks an integer laid out as MMDDYY. For example, 123124 gives year 24, then day (123100 /
    ''' 100) Mod 100 = 31, then month CInt((123124 - 31) / 10000) = 12, so the result is
    ''' "31-Dec-2024". If an exception is caught, the function returns Nothing.
    ''' </summary>
    Public Function GetDateAsDD_MM_YYYY(ByVal MMDDYY As Integer) As String
        Dim sDDMMYYYY As String
        ' Index 0 is a filler so that month numbers 1 to 12 index the array directly.
        Dim sMonth() As String = {"_", "Jan", "Feb", "Mar", "Apr", "May", _
        "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec", "Jun"}
        Dim iYear As Integer
        Dim iDay As Integer
        Dim iMonth As Integer
        Try
            iYear = MMDDYY Mod (100)
            ' In VB, / binds tighter than Mod, so the division happens before the Mod 100.
            iDay = CInt((MMDDYY - iYear) / 100 Mod 100)
            iMonth = MMDDYY Mod 10000
            ' The leftover fraction is at most (3100 + 99 - 31) / 10000, about 0.32, so CInt's
            ' rounding never pushes the month up by one.
            iMonth = CInt((MMDDYY - iDay) / 10000)
            sDDMMYYYY = iDay.ToString & "-" & sMonth(iMonth) & "-" & (2000 + iYear).ToString
            GetDateAsDD_MM_YYYY = sDDMMYYYY
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Function
    Public Sub ReadDateTimeCalibFor2Channels()
        Dim sNumberOfChannels As String
        ' Register 356 holds the board's channel count.
        Read_LCIC_WIM3("R356" & vbCr, "356", LBLWork, "0", sNumberOfChannels)
        REAL_NumberOfChannels = CInt(sNumberOfChannels)
        ' Builds the per-channel date and time address strings before the read loop needs them.
        Init_Calib_Name_R_Command()
        Dim iCh As Integer = 0
        ' All four channels are read whatever REAL_NumberOfChannels holds. A non-numeric label
        ' text makes CInt throw here, and nothing in this method catches it.
        For iCh = 1 To 4
            Call ReadDateTimeCalib(iCh)
            ChannelCalibDate(iCh) = GetDateAsDD_MM_YYYY(CInt(LbLDate_Text(iCh)))
            ChannelCalibTime(iCh) = GetTimeAsHH_mm(CInt(LbLTime_Text(iCh)))
        Next
    End Sub
    ''' <summary>
    ''' For channel N, the date address is N*1000+8 and the time address is N*1000+11. For example,
    ''' channel 2 gives "2008", "R2008"+CR and "W2008"+CR. Only indexes 1 to 4 are filled.
    ''' </summary>
    Public Sub Init_Calib_Name_R_Command()
        Dim iChan As Integer = -1
        Dim IBase As Integer = -1
        Dim iBase1000 As Integer = 0
        For iChan = 1 To 4
            iBase1000 = iChan * 1000
            sA8_Date_CH(iChan) = "" & (iBase1000 + 8).ToString
            sR8_Date_CH(iChan) = "R" & sA8_Date_CH(iChan) & vbCr
            sW8_Date_CH(iChan) = "W" & sA8_Date_CH(iChan) & vbCr
            sA11_Time_CH(iChan) = "" & (iBase1000 + 11).ToString
            sR11_Time_CH(iChan) = "R" & sA11_Time_CH(iChan) & vbCr
            sW11_Time_CH(iChan) = "W" & sA11_Time_CH(iChan) & vbCr
        Next
    End Sub

    Private Sub ShowStaticModeParam()
        Frm_StaticMode.Visible = True
        Frm_StaticMode.WindowState = FormWindowState.Normal
        Frm_StaticMode.BringToFront()
    End Sub

    ''' <summary>
    ''' Reads registers 359 to 361 into the static-mode text boxes. Each value is then copied into
    ''' its Single field so that Save_StaticModeParams has a value to compare against.
    ''' </summary>
    Public Sub Read_StaticModeParams()
        Dim Dummy As String = ""
        Try
            With Frm_StaticMode
                Read_LCIC_WIM("R359" & vbCr, .txtStability_duration_ms, "0.0", Dummy, "500")
                .fStability_duration_ms = CSng(.txtStability_duration_ms.Text)
                Read_LCIC_WIM("R360" & vbCr, .txtStability_timeout_ms, "0.0", Dummy, "5000")
                .fStability_timeout_ms = CSng(.txtStability_timeout_ms.Text)
                Read_LCIC_WIM("R361" & vbCr, .txtStability_deviation_limit_perc, "0.0", Dummy, "5")
                .fStability_deviation = CSng(.txtStability_deviation_limit_perc.Text)
            End With

        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' Writes each of the three parameters through If_fParam_is_New_Then_Save_to_Board, then reads
    ''' them back so the fields and boxes show what the board now holds.
    ''' </summary>
    Public Sub Save_StaticModeParams()
        Dim a As String
        With Frm_StaticMode
            a = .txtStability_duration_ms.Text
            If_fParam_is_New_Then_Save_to_Board(.txtStability_duration_ms, .fStability_duration_ms, "W359" & vbCr)
            If_fParam_is_New_Then_Save_to_Board(.txtStability_timeout_ms, .fStability_timeout_ms, "W360" & vbCr)
            If_fParam_is_New_Then_Save_to_Board(.txtStability_deviation_limit_perc, .fStability_deviation, "W361" & vbCr)
        End With
        Read_StaticModeParams()

    End Sub

    Public Sub Save_Defualt_Dynamic_Parameters()
        Dim iPercent As Integer = 23
        Dim Dummy As String
        Dim cms As String = "W"
        ' The write format is "W", the address, CR, then the value and CRLF. Here register 358 is
        ' set to 50 and register 357 to 0.
        cms = "W358" & vbCr & "50" & vbCrLf
        Write_LCIC_WIM4(cms, LBLWork, "0", Dummy)
        cms = "W357" & vbCr & "0" & vbCrLf
        Write_LCIC_WIM4(cms, LBLWork, "0", Dummy)
    End Sub

    ''' <summary>
    ''' Restores the static defaults of 500, 5000 and 5, the same strings Read_StaticModeParams
    ''' passes as its last argument.
    ''' </summary>
    Public Sub Save_Defualt_Static_Parameters()
        Dim iPercent As Integer = 23
        Dim Dummy As String
        Dim cms As String = "W"
        With Frm_StaticMode
            Dim sad As String = .txtStability_duration_ms.Text
            cms = "W359" & vbCr & "500" & vbCrLf
            Write_LCIC_WIM4(cms, LBLWork, "0", Dummy)
            cms = "W360" & vbCr & "5000" & vbCrLf
            Write_LCIC_WIM4(cms, LBLWork, "0", Dummy)
            cms = "W361" & vbCr & "5" & vbCrLf
            Write_LCIC_WIM4(cms, LBLWork, "0", Dummy)
        End With
    End Sub

    ''' <summary>
    ''' Does not switch channels itself. It rejects channels 3 and 4 on boards whose version string
    ''' contains "V3.4", and it rejects the channel that is already active. Otherwise it records the
    ''' request in iFlag_Channel_Changed and shows the zast progress form.
    ''' </summary>
    Public Sub Show_Selected_Channel(ByVal channel As Integer)
        Dim a As String
        If s4CH_BoardVersionPoint.IndexOf("V3.4") >= 0 Then
            If channel > 2 Then
                a = TheVersionNotSupportsChan34
                a = a.Replace("XXXXX", channel.ToString)
                MessageBox.Show(a, TheChannelNotAvailable, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If
        If channel = giCurChan Then
            MessageBox.Show(msgbxChannelIsAlraedyActive.Replace("XXXXX", channel.ToString), cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        iFlag_Channel_Changed = channel
        zast.Visible = True
        zast.ProgressBar1.Visible = True
        zast.BringToFront()
        zast.Flag_GoTo_Cont = False
        zast.LBLClick.Text = zast_LBLClick_Text2.Replace("XXXXX", channel.ToString)
        bFlag_Channel_Was_Changed_By_CTRL_N = True
    End Sub
    ''' <summary>
    ''' Sends 'l' (Chr 108). The reply is expected to start with "l", and any other reply breaks
    ''' into the debugger. After a 1111 delay it sends the general-mode exit command twice.
    ''' </summary>
    Public Sub BackCalibUnit()
        Dim iA1 As Integer
        Dim dataChunk As String = ""
        m_CommPort.WriteCOM(Chr(108))
        Delay(30)
        Try
            iA1 = m_CommPort.ReadCOM(5)
            If iA1 > 0 Then
                dataChunk = m_CommPort.InputStreamString
                If dataChunk.IndexOf("l") <> 0 Then
                    Debugger.Break()
                End If
                Delay(11)
            Else
                Debugger.Break()
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
        Delay(1111)
        Call ExitToGenMode()
        Delay(11)
        Call ExitToGenMode()
    End Sub
    ''' <summary>
    ''' Sends 'x' (Chr 120) and waits 30 before reading. If ReadCOM returns 0 or less, it breaks
    ''' into the debugger.
    ''' </summary>
    Public Sub ExitToGenMode()
        Dim iA1 As Integer
        Dim dataChunk As String = ""
        m_CommPort.WriteCOM(Chr(120))
        Delay(30)
        Try
            iA1 = m_CommPort.ReadCOM(5)
            If iA1 > 0 Then
                dataChunk = m_CommPort.InputStreamString
                If dataChunk.IndexOf("ms=") >= 0 Then
                End If
                Delay(11)
            Else
                Debugger.Break()
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub
    Public Sub Do_OUTPUT_OFF(ByVal outputN As Integer)
        Try
            If Is_LCIC_Port(m_CommPort.Port) Then
                ' Output 1 maps to 'A', output 2 to 'B', and so on. The command is sent only when
                ' Is_LCIC_Port accepts the current port.
                m_CommPort.WriteCOM(Chr(65 + (outputN - 1)))
                Delay(111)
                m_CommPort.ReadCOM(22)
                Dim s As String = m_CommPort.InputStreamString
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try

    End Sub

    Private Sub TimerMainLoop_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMainLoop.Tick
        ' Disabling the timer stops ticks from queuing while Do_A1mainLoop runs. The timer is
        ' enabled again only after the loop returns normally.
        TimerMainLoop.Enabled = False
        Do_A1mainLoop()
        TimerMainLoop.Enabled = True

    End Sub

    Private Sub btnShowStaticModeParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowStaticModeParam.Click
        ShowStaticModeParam()
    End Sub


    Private Sub LbLFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLFilter.Click
        Show_Filtering(False)
    End Sub

    Private Sub Locate_ZeroResetParam()
        LbLResetInp4Time.Top = LbLInput3_ZT_sec.Top
        txtResetInp4Time.Top = txtInput3_ZT_sec.Top
        LbLInput3_ZT_sec.Top = LbLAverZeroTime_ms.Top
        txtInput3_ZT_sec.Top = txtAverZeroTime_ms.Top
        ' The fixed positions place the Input3 row at 19 and the reset row at 41 inside a group 70
        ' high.
        LbLInput3_ZT_sec.Top = 19
        txtInput3_ZT_sec.Top = 19
        LbLResetInp4Time.Top = 41
        txtResetInp4Time.Top = 41
        GrZeroResetTime.Height = 70
        GrZeroResetTime.BringToFront()

    End Sub
    ''' <summary>
    ''' Fixed mode skips the check. Otherwise the larger of ZeroMax and |ZeroMin| must not exceed
    ''' MaxZeroShift. For example, max 3, min -5 and shift 4 fail with the limit 5, and txtZeroMin
    ''' is marked as the high control.
    ''' </summary>
    Public Function ValidationTestAutoZeroShift() As Boolean
        Dim a, b, c As Single
        Dim msg As String = "max"

        If RB_Fixed.Checked Then
            Do_txt_enabled(True)
            Return True
        End If

        b = CSng(txtZeroMax.Text)
        msg = "max"
        c = Math.Abs(CSng(txtZeroMin.Text))
        If b < c Then
            b = c
            msg = "min"
        End If
        a = CSng(txtMaxZeroShift.Text)
        If b > a Then
            ' Expands the extra panel first so that the fields involved are visible.
            If btnMore.Text = btnMoreMore Then
                btnMore__Click()
            End If
            Do_txt_enabled(False)
            lblErrMessage.Text = LbLMaxZeroShift.Text & " should be more than " & b.ToString
            lblErrMessage.Visible = True
            If msg = "min" Then
                ErrorHiControl = txtZeroMin
            Else
                ErrorHiControl = txtZeroMax
            End If
            ErrorLoControl = txtMaxZeroShift
            ' Do_txt_enabled(False) disabled everything, so only the controls involved in the
            ' error are re-enabled.
            txtZeroMax.Enabled = True
            txtZeroMin.Enabled = True
            txtMaxZeroShift.Enabled = True
            GrManualZero.Enabled = True
            RB_Fixed.Enabled = True
            RB_Floating.Enabled = True
            RB_SemiFloating.Enabled = True
            Return False
        Else
            Do_txt_enabled(True)
            Return True
        End If
    End Function
    ''' <summary>
    ''' True when Wgt is a whole multiple of the resolution within 0.0001. For example, 2.5 / 0.5 =
    ''' 5.0 passes, while 2.3 / 0.5 = 4.6 rounds to 5 and fails. A zero resolution yields an
    ''' infinite or NaN value, which makes CInt throw. Every call is logged.
    ''' </summary>
    Public Function IsWeightWithResolution(ByVal Wgt As Single, ByVal fCurResolution As Single) As Boolean
        Dim fVal As Single
        fVal = (Wgt / fCurResolution)
        If (Math.Abs(fVal - CInt(fVal)) < 0.0001) Then
            IsWeightWithResolution = True
        Else
            IsWeightWithResolution = False
        End If
        Add_to_LogFile("Wgt = " & Wgt & "  R = " & fCurResolution & "  " & IsWeightWithResolution)
    End Function
    Public Sub ValueShouldBeAnInteger(ByVal txtBox As TextBox)
        ' Only a period counts as a decimal separator here.
        If txtBox.Text.IndexOf(".") >= 0 Then
            ShowErrorMessage(txtBox, sValueShouldBeAnInteger)
        End If
    End Sub

    ''' <summary>
    ''' Marks the box red on yellow and mirrors the message into its tooltip. It stores the box in
    ''' Ctrl_InvalidParamControl, locks every other input and saving, then leaves only this box
    ''' enabled and focused.
    ''' </summary>
    Public Sub ShowErrorMessage(ByVal txtBox As TextBox, ByVal ErrMsg As String)

        lblErrMessage.Visible = True
        txtBox.ForeColor = Red
        txtBox.BackColor = Yellow
        lblErrMessage.Text = ErrMsg
        toolTip1.SetToolTip(txtBox, lblErrMessage.Text)
        txtFilter1.Enabled = False

        Ctrl_InvalidParamControl = txtBox
        Do_txt_enabled(False)
        txtBox.Enabled = True
        txtBox.Focus()
        Do_btnSaveToBord_Enabled(False)
    End Sub
    Public Function GetMsgValShudCorrespondTheResolution() As String
        Dim s As String = sValueShouldCorrespondTheResolution
        ' "XXXXX" becomes the current resolution and "YYYYY" becomes the unit label.
        s = s.Replace("XXXXX", gfCurResolution.ToString)
        s = s.Replace("YYYYY", LbLUnit_threshold.Text)
        GetMsgValShudCorrespondTheResolution = s
    End Function
    Public Sub ShowWeightWithResolution(ByVal sender As Object)
        Dim txtBox As TextBox
        ' DirectCast throws InvalidCastException if sender is not a TextBox.
        txtBox = DirectCast(sender, TextBox)
        If Not IsWeightWithResolution(CSng(txtBox.Text), gfCurResolution) Then
            ShowErrorMessage(txtBox, GetMsgValShudCorrespondTheResolution)
        End If
    End Sub

    Public Sub ShowHideZeroShiftInFixed(ByVal FT As Boolean)
        LbLMaxZeroShift.Visible = FT
        txtMaxZeroShift.Visible = FT
        LbLUnitMaxZeroShift.Visible = FT
    End Sub

#End Region

    Structure MachinePortsList

        Dim MachineName As String
        Dim PortListSize As Integer
        Dim PortList() As Integer

        Public Sub New(ByVal m_name As String, ByVal iPortListSize As Integer, ByVal iPortList() As Integer)
            MachineName = m_name
            PortListSize = iPortListSize
            ' ReDim gives an upper bound of PortListSize, so there are PortListSize+1 slots and
            ' index 0 stays 0.
            ReDim Preserve PortList(PortListSize)

            ' Copies elements 1 to PortListSize only when iPortList is longer than PortListSize,
            ' as a 1-based source array of that many ports is.
            If iPortList.Length > PortListSize Then
                For i As Integer = 1 To PortListSize
                    PortList(i) = iPortList(i)
                Next i
            End If

        End Sub

    End Structure

End Class
