' Drives the weighing form's exchange with the controller board and turns the board's replies into
' per-axle display text. Each board exchange follows one pattern: write a short command through
' GlobalConsts.m_CommPort, wait with Delay, call ReadCOM for a character count, then keep that
' many leading characters of InputStreamString. Axle data reaches the screen by two paths.
' Weighting_Wheel asks for wheels one at a time and completes an axle on every second wheel.
' Read_Truck_Report_from_Board stores the whole report in ReportAxlesSplitted for Do_new_report
' and Fill_AxleLine. Both paths end in Do_LeftWgt_RightWgt_Err_Help, which fills the axle labels
' and the per-axle text arrays that LbLAxlesHelpBase_MouseMove later shows.
#Region " Imports "

Imports SDMan.BaseConsts
Imports System.Timers
Imports SDMan.CommFunctions
Imports Microsoft.Win32
Imports SDMan.CustomReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports SDMan.SQL_Functions
Imports SDMan.RegionalSettings


#End Region 'Imports


Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    Private Sub txtTruckID_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTruckID.TextChanged
        ' Edits made before Activated_form_Flag is set are ignored, so text filled in while the
        ' form is being prepared is neither checked nor colored.
        If (Not Me.Activated_form_Flag) Then
            Exit Sub
        End If

        ' IsTruckIdValid returns an empty string for a valid ID and the message to show otherwise;
        ' the valid branch clears the message but leaves the label's visibility as it was.
        Dim err1 As String = IsTruckIdValid(Me.txtTruckID.Text)
        If err1 = "" Then
            Me.txtTruckID.ForeColor = Color.Black
            Me.txtTruckID.BackColor = Color.White
            Me.LbLErrorMessage.Text = ""
        Else
            Me.txtTruckID.ForeColor = Color.Red
            Me.txtTruckID.BackColor = Color.Yellow
            Me.LbLErrorMessage.Text = err1
            Me.LbLErrorMessage.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Right-aligns the value, formatted with Resolution_Format, in iMaxlen characters and puts one
    ''' extra space in front. If the format yields 12.5, the default width of 8 adds four spaces and
    ''' the result is 9 characters long. A formatted value longer than iMaxlen makes the pad count
    ''' negative, and the String constructor then throws.
    ''' </summary>
    Public Function getFormattedFloat(ByVal fWgt As Single, Optional ByVal iMaxlen As Integer = 8) As String
        Dim iLen As Integer = 0
        Dim sWgt = fWgt.ToString(Resolution_Format)
        iLen = sWgt.Length
        If iLen > 0 Then
            sWgt = New String(" ", iMaxlen - iLen) + sWgt
        End If
        Return " " + sWgt
    End Function

    ''' <summary>
    ''' Same padding as getFormattedFloat but with Speed_Format and a default width of 5;
    ''' Do_LeftWgt_RightWgt_Err_Help calls it with 6 for the stored speed and 5 for the tooltip.
    ''' </summary>
    Public Function getFormattedSpeed(ByVal fWgt As Single, Optional ByVal iMaxlen As Integer = 5) As String
        Dim iLen As Integer = 0
        Dim sWgt = fWgt.ToString(Speed_Format)
        iLen = sWgt.Length
        If iLen > 0 Then
            sWgt = New String(" ", iMaxlen - iLen) + sWgt
        End If
        Return " " + sWgt
    End Function

    ''' <summary>
    ''' Right-aligns to three characters and appends one space: 7 gives '  7 ', 42 gives ' 42 ', and
    ''' 100 or more gets no padding. Negative values fall in the first branch, so -5 becomes '  -5
    ''' '.
    ''' </summary>
    Public Function GetFormattedInteger(ByVal intNumber As Integer) As String
        Dim strNumber As String = CStr(intNumber)
        If intNumber < 10 Then
            strNumber = "  " & strNumber
        ElseIf intNumber < 100 Then
            strNumber = " " & strNumber
        End If
        Return strNumber & " "
    End Function

    ''' <summary>
    ''' Switches the truck status to ciTruckStatusStop and hands the next step to the truck summary
    ''' form.
    ''' </summary>
    Public Sub Do_Stop_Truck()
        '=========================================
        ' Preventing [Stop] double-clicking
        '=========================================
        iFlag_Truck_Status = ciTruckStatusStop
        SetButtonAsEnabled(btnStop, False)
        ' The summary form's Save button is enabled here, after the status has already been set to
        ' Stop.
        Frm_TruckSummary.btnSaveData.Enabled = True
    End Sub

    Private Sub btnStop_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.MouseLeave
        ' Flag_Stop_MouseMove is true while the pointer is over the Stop button: MouseMove sets it
        ' and MouseLeave clears it.
        Flag_Stop_MouseMove = False
    End Sub
    Private Sub btnStop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStop.MouseMove

        Flag_Stop_MouseMove = True
    End Sub

    Private Sub LbLAxlesHelpBase_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LbLAxlesHelpBase.MouseMove
        ' The hovered label's Tag holds the axle index that picks its axle line and its tooltip
        ' text; it is read through late binding on the sender.
        Dim iIndex As Integer
        iIndex = sender.tag
        Try
            ' Places the tooltip just under the hovered label, adding the offsets of its axle line
            ' and of GrAxlesAll because the label's Top is relative to its container.
            Me.LbLToolTip.Top = Me.GrAxlesAll.Top + Me.GrAxleLineLR(iIndex).Top + sender.top + sender.height

            ' LbLAutoSize serves as a measuring label: the first tooltip line is put in it and its
            ' Width is copied, so the tooltip is as wide as that line.
            Me.LbLAutoSize.Text = toolTipAxleHelpLR1(iIndex)
            Me.LbLToolTip.Width = Me.LbLAutoSize.Width
            ' Aligns the tooltip's right edge with the right edge of GrAxlesAll.
            Me.LbLToolTip.Left = Me.GrAxlesAll.Left + Me.GrAxlesAll.Width - Me.LbLToolTip.Width
            Me.LbLToolTip.Visible = True
            ' Both lines come from the arrays that Do_LeftWgt_RightWgt_Err_Help fills for this
            ' axle; an index outside those arrays throws and the Catch logs it.
            Me.LbLToolTip.Text = toolTipAxleHelpLR1(iIndex) + vbCrLf + toolTipAxleHelpLR2(iIndex)
        Catch ex As Exception
            Print_Log_A2D_Wgt("LbLAxlesHelpBase_MouseMove() ex " & ex.Message)
        End Try
    End Sub


    Private Sub LbLAxlesHelpBase_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbLAxlesHelpBase.MouseLeave
        Me.LbLToolTip.Visible = False
    End Sub

    ''' <summary>
    ''' Builds a register command from the prefix, then channel times 10 plus the base address, then
    ''' CR. 'R', 1, 800 gives 'R810' and 'W', 2, 803 gives 'W823'.
    ''' </summary>
    Public Function getRW_SimAddr(ByVal RW As String, ByVal Chan As Integer, ByVal AddressBase As Integer) As String
        Return RW & CStr(Chan * 10 + AddressBase) & vbCr
    End Function

    Public Sub Read_Simulator_Parameters()
        Dim sNext As String = ""
        ' One Try covers all six reads, so a failed read, or text in LBLWork that CSng or CInt
        ' cannot parse, stops the remaining registers and leaves their fields unchanged.
        Try
            '===============================================================================
            ' Chan 1 reg 800  ( Float  ) 'LeftWgt
            '===============================================================================
            Me.Read_LCIC_WIM(getRW_SimAddr("R", 1, 800), LBLWork, Resolution_Format, sNext, "100")
            ' Each result is taken from LBLWork.Text after Read_LCIC_WIM, formatted with the given
            ' format ('0' for the integer registers). It is copied to the simulator box, whose
            ' background is set back to white, and then parsed into the field.
            Frm_Simulator.txtLeft_Weight.Text = LBLWork.Text
            Frm_Simulator.txtLeft_Weight.BackColor = Color.White
            ' CSng parses with the current culture's decimal separator. These fields are what
            ' Write_Simulator_Parameters later passes, together with the matching box and a 'W'
            ' address, to If_fParam_is_New_Then_Save_to_Board.
            fLeft_Weight = CSng(LBLWork.Text)
            '===============================================================================
            ' Chan 2 reg 800   (Float  ) 'RightWgt
            '===============================================================================
            Me.Read_LCIC_WIM(getRW_SimAddr("R", 2, 800), LBLWork, Resolution_Format, sNext, "100")
            Frm_Simulator.txtRight_Weight.Text = LBLWork.Text
            Frm_Simulator.txtRight_Weight.BackColor = Color.White
            fRight_Weight = CSng(LBLWork.Text)
            '===============================================================================
            ' Chan 1 reg 801 (Int) 'iLeftLeftTimeMs
            '===============================================================================
            Me.Read_LCIC_WIM(getRW_SimAddr("R", 1, 801), LBLWork, "0", sNext, "100")
            Frm_Simulator.txtLeftLeftTimeMs.Text = LBLWork.Text
            Frm_Simulator.txtLeftLeftTimeMs.BackColor = Color.White
            iLeftLeftTimeMs = CInt(LBLWork.Text)
            '===============================================================================
            ' Chan 2 reg 801 (Int) 'iRightLeftTimeMs
            '===============================================================================
            Me.Read_LCIC_WIM(getRW_SimAddr("R", 2, 801), LBLWork, "0", sNext, "100")
            Frm_Simulator.txtRightLeftTimeMs.Text = LBLWork.Text
            Frm_Simulator.txtRightLeftTimeMs.BackColor = Color.White
            iRightLeftTimeMs = CInt(LBLWork.Text)
            '===============================================================================
            ' Chan 1 reg 802 (Int) 'iLeftMidTimeMs
            '===============================================================================
            Me.Read_LCIC_WIM(getRW_SimAddr("R", 1, 802), LBLWork, "0", sNext, "100")
            Frm_Simulator.txtLeftMidTimeMs.Text = LBLWork.Text
            Frm_Simulator.txtLeftMidTimeMs.BackColor = Color.White
            iLeftMidTimeMs = CInt(LBLWork.Text)
            '===============================================================================
            ' Chan 2 reg 802 (Int) 'iRightMidTimeMs
            '===============================================================================
            Me.Read_LCIC_WIM(getRW_SimAddr("R", 2, 802), LBLWork, "0", sNext, "100")
            Frm_Simulator.txtRightMidTimeMs.Text = LBLWork.Text
            Frm_Simulator.txtRightMidTimeMs.BackColor = Color.White
            iRightMidTimeMs = CInt(LBLWork.Text)
            '===============================================================================
            ' Chan 1 reg 803 (Int) 'iLeftRightTimeMs
            '===============================================================================
            Me.Read_LCIC_WIM(getRW_SimAddr("R", 1, 803), LBLWork, "0", sNext, "100")
            Frm_Simulator.txtLeftRightTimeMs.Text = LBLWork.Text
            Frm_Simulator.txtLeftRightTimeMs.BackColor = Color.White
            iLeftRightTimeMs = CInt(LBLWork.Text)
            '===============================================================================
            ' Chan 2 reg 803 (Int) 'iRightRightTimeMs
            '===============================================================================
            Me.Read_LCIC_WIM(getRW_SimAddr("R", 2, 803), LBLWork, "0", sNext, "100")
            Frm_Simulator.txtRightRightTimeMs.Text = LBLWork.Text
            Frm_Simulator.txtRightRightTimeMs.BackColor = Color.White
            iRightRightTimeMs = CInt(LBLWork.Text)
            '=================================================================================================================================================
        Catch ex As Exception
            Print_Log_A2D_Wgt("Read_Simulator_Parameters() ex " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sends each of the eight simulator boxes through If_fParam_is_New_Then_Save_to_Board, using
    ''' the same channel and register pairs as Read_Simulator_Parameters with a 'W' prefix, and
    ''' keeps the progress bar visible for the whole run.
    ''' </summary>
    Public Sub Write_Simulator_Parameters()
        Frm_Simulator.ProgressBar1.Visible = True
        If_fParam_is_New_Then_Save_to_Board(Frm_Simulator.txtLeft_Weight, Me.fLeft_Weight, getRW_SimAddr("W", 1, 800), Frm_Simulator.ProgressBar1)
        If_fParam_is_New_Then_Save_to_Board(Frm_Simulator.txtRight_Weight, Me.fRight_Weight, getRW_SimAddr("W", 2, 800), Frm_Simulator.ProgressBar1)
        If_fParam_is_New_Then_Save_to_Board(Frm_Simulator.txtLeftLeftTimeMs, Me.iLeftLeftTimeMs, getRW_SimAddr("W", 1, 801), Frm_Simulator.ProgressBar1)
        If_fParam_is_New_Then_Save_to_Board(Frm_Simulator.txtRightLeftTimeMs, Me.iRightLeftTimeMs, getRW_SimAddr("W", 2, 801), Frm_Simulator.ProgressBar1)
        If_fParam_is_New_Then_Save_to_Board(Frm_Simulator.txtLeftMidTimeMs, Me.iLeftMidTimeMs, getRW_SimAddr("W", 1, 802), Frm_Simulator.ProgressBar1)
        If_fParam_is_New_Then_Save_to_Board(Frm_Simulator.txtRightMidTimeMs, Me.iRightMidTimeMs, getRW_SimAddr("W", 2, 802), Frm_Simulator.ProgressBar1)
        If_fParam_is_New_Then_Save_to_Board(Frm_Simulator.txtLeftRightTimeMs, Me.iLeftRightTimeMs, getRW_SimAddr("W", 1, 803), Frm_Simulator.ProgressBar1)
        If_fParam_is_New_Then_Save_to_Board(Frm_Simulator.txtRightRightTimeMs, Me.iRightRightTimeMs, getRW_SimAddr("W", 2, 803), Frm_Simulator.ProgressBar1)
        Frm_Simulator.ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Asks the board for its version with '~' and shows it in the form caption after the
    ''' application name.
    ''' </summary>
    Public Sub Read_VersionNumber()
        Dim sVer_Str As String = ""
        Dim sReadString As String
        Dim iPos As Integer
        Dim iPos1 As Integer
        Dim iReadCount As Integer
        '==============================================================
        '   GET SOFTWARE VERSION
        '===============================================================
        Try
            GlobalConsts.m_CommPort.WriteCOM("~")
            Delay(10)
            iReadCount = GlobalConsts.m_CommPort.ReadCOM(55)
            If iReadCount > 0 Then
                sReadString = ""
                sReadString = GlobalConsts.m_CommPort.InputStreamString
                ' ReadCOM returns how many characters arrived; only that many leading characters
                ' of InputStreamString belong to this reply.
                sReadString = sReadString.Substring(0, iReadCount)
                iPos = sReadString.IndexOf(gcCommon_Card_version)
                If iPos >= 0 Then
                    ' The CR is searched from the start of the reply, so the tag must come before
                    ' the first CR for the computed length to be positive; otherwise Substring
                    ' throws and the Catch logs it.
                    iPos1 = sReadString.IndexOf(vbCr)
                    If iPos1 > 10 Then
                        ' The version runs from offset 9 of the version tag up to the first CR:
                        ' "LCIC-4CH-V3.128" CR gives "V3.128".
                        sVer_Str = sReadString.Substring(iPos + 9, iPos1 - iPos - 9)
                        Me.Text = cAppName & "-V1.06, Controller-Version " & sVer_Str
                    Else
                        ' When the reply lacks the tag or the CR comes too early, a debugger halts
                        ' here; without one the caption stays as it was.
                        If Debugger.IsAttached Then Stop
                    End If
                Else
                    If Debugger.IsAttached Then Stop
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Read_VersionNumber() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the board's truck report with 'r', keeps only the axle lines and hands them to
    ''' Do_new_report through ReportAxlesSplitted.
    ''' </summary>
    Public Sub Read_Truck_Report_from_Board()
        Dim sReport As String = ""
        Dim sReadString As String
        Dim iPos As Integer
        Dim iPosWagon As Integer
        Dim iReadCount As Integer
        Dim iPosTruck As Integer
        Try
            GlobalConsts.m_CommPort.WriteCOM("r")
            Delay(1000)
            iReadCount = GlobalConsts.m_CommPort.ReadCOM(1000)
            If iReadCount > 0 Then
                sReadString = ""
                sReadString = GlobalConsts.m_CommPort.InputStreamString
                sReadString = sReadString.Substring(0, iReadCount)
                '-----------------------------
                ' Cut the End ' of Enter message
                '-----------------------------
                iPos = sReadString.IndexOf(vbCr)
                If iPos > 0 Then
                    ' Everything up to and including the first CR is dropped; a CR at position 0
                    ' counts as missing and nothing is processed.
                    sReadString = sReadString.Substring(iPos + 1)
                    '--------------------------------------------
                    '  Cut the truck <ID>  and everything after it
                    '---------------------------------------------
                    iPosTruck = sReadString.IndexOf("T")
                    ' The first capital T anywhere after that point ends the axle block, so axle
                    ' lines must not contain a T. A T at position 0 means there are no axle lines
                    ' and stops processing.
                    If iPosTruck > 0 Then
                        sReadString = sReadString.Substring(0, iPosTruck)
                        iPosWagon = sReadString.IndexOf(vbLf)
                        ' Splitting on LF leaves the text after the last LF as a final element,
                        ' which Do_new_report skips. For example, 'A' LF 'B' LF gives three
                        ' elements: 'A', 'B' and an empty one.
                        If iPosWagon > 0 Then
                            ReportAxlesSplitted = sReadString.Split(vbLf)
                            Do_new_report()
                        End If
                    Else
                        If Debugger.IsAttached Then Stop
                    End If
                Else
                    If Debugger.IsAttached Then Stop
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Read_VersionNumber() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a modal OK box telling the user that some axle lines were missed and will be
    ''' completed; it returns only after OK is clicked and changes no state itself.
    ''' </summary>
    Public Sub Do_Data_lost_Msgbox()
        Dim sMsg As String
        sMsg = "Attention:" & vbCrLf & vbCrLf
        sMsg = "Please note:" & vbCrLf & vbCrLf
        sMsg = sMsg + "Due to PC real-time limitations, the application failed " & vbCrLf
        sMsg = sMsg + "to read controller’s transmission about one or some axle(s)," & vbCrLf
        sMsg = sMsg + "so these axle(s) are currently missing from the report." & vbCrLf
        sMsg = sMsg + vbCrLf
        sMsg = sMsg + "After you click OK, the report will be " & vbCrLf
        sMsg = sMsg + "reproduced, completing the missing axle(s)." & vbCrLf
        MessageBox.Show(sMsg, "Attention!!!", MessageBoxButtons.OK)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Walks every report line except the last split element. Lines for axles already on screen,
    ''' where the index plus one is within NewAxleCounter, are refilled by Fill_AxleLine; later
    ''' lines call CreateNewAxle with 'Fill' and the index. With five elements and NewAxleCounter at
    ''' 2, indexes 0 and 1 are refilled and CreateNewAxle gets 'Fill2' and 'Fill3'. NewAxleCounter
    ''' is read again on each pass.
    ''' </summary>
    Public Sub Do_new_report()
        Dim sLine As String
        Dim iArrLen As Integer
        Dim iIndex As Integer
        iArrLen = ReportAxlesSplitted.Length
        iIndex = 0
        For iIndex = 0 To iArrLen - 2
            If iIndex + 1 <= Me.NewAxleCounter Then
                sLine = ReportAxlesSplitted(iIndex)
                Fill_AxleLine(iIndex)
            Else
                CreateNewAxle("Fill" & CStr(iIndex))
            End If
        Next
        ' Both data-lost flags are cleared once the report has been applied.
        Flag_Data_lost0 = False
        Flag_Data_lost = False
        Return
    End Sub

    ''' <summary>
    ''' Parses one report line and shows it on the axle labels at axleIndex plus one, since the
    ''' labels are numbered from 1.
    ''' </summary>
    Public Sub Fill_AxleLine(ByVal axleIndex As Integer)
        Dim sLine As String
        Dim fLeftWheelWgt As Single
        Dim fRightWheelWgt As Single
        Dim sAxleNum As String
        Dim sAverAxleSpeed As Single
        Dim iAxleNum As Integer = axleIndex + 1
        Dim iErrorCode As Integer
        Dim asArr() As String
        Try
            '                         _____________________________________________________
            ' 										_	010001_	3.73	026-0.21   44.24	67	_
            ' 										_	010002_	11.83	26-1.12   24.24	16	_
            ' 										_	010003_	13.56	026 0.22   23.24	45	_
            ' 										_	010004_	13.87	026-0.01   23.24	51	_
            sLine = ClearStringFromBadChar(ReportAxlesSplitted(axleIndex), " ")
            ' After runs of spaces are collapsed to one and '#' is removed, the line is split on
            ' single spaces into axle number, left wheel weight, right wheel weight, average speed
            ' and error code, in that order.
            sLine = sLine.Replace("#", "")
            sLine = sLine.Trim
            asArr = sLine.Split(" ")
            ' A line with fewer than five fields leaves the weights, speed and error at their zero
            ' defaults, and the helper below is still called with them.
            If asArr.Length > 4 Then
                sAxleNum = asArr(0)
                ' Axle numbers below 10 get one extra leading space, and both ends get one more,
                ' so '3' shows as '  3 '.
                If CInt(sAxleNum) < 10 Then
                    sAxleNum = " " & sAxleNum
                End If
                sAxleNum = " " + sAxleNum + " "
                Me.LbLAxleSerNumLR(iAxleNum).Text = sAxleNum
                ' CSng and CInt parse with the current culture, so the board's decimal separator
                ' has to match the regional settings for these conversions to succeed.
                fLeftWheelWgt = CSng(asArr(1))
                fRightWheelWgt = CSng(asArr(2))
                sAverAxleSpeed = CSng(asArr(3))
                iErrorCode = CInt(asArr(4))
            End If
            Do_LeftWgt_RightWgt_Err_Help(iAxleNum, fLeftWheelWgt, fRightWheelWgt, sAverAxleSpeed, iErrorCode)
        Catch ex As Exception
            Stop
        End Try
    End Sub

    ''' <summary>
    ''' Collapses every run of BadChar to a single character by replacing doubled characters until
    ''' none remain. With '_', the text 'a____b' becomes 'a__b' on the first pass and 'a_b' on the
    ''' second, and the loop ends when IndexOf finds no pair.
    ''' </summary>
    Public Function ClearStringFromBadChar(ByVal Line As String, ByVal BadChar As String) As String
        Dim sLine As String
        Dim sTmp As String
        Dim sBadChar2 As String
        sLine = Line
        sBadChar2 = BadChar & BadChar
        Do
            sTmp = sLine.IndexOf(sBadChar2)
            If CDbl(sTmp) >= 0 Then
                sLine = sLine.Replace(sBadChar2, BadChar)
            Else
                Exit Do
            End If
        Loop
        Return sLine
    End Function

    ''' <summary>
    ''' Fills axle AxleNumber's labels and the per-axle text arrays from one pair of wheel values.
    ''' </summary>
    Public Sub Do_LeftWgt_RightWgt_Err_Help(ByVal AxleNumber As Integer, ByVal fLeftWheelWgt As Single, ByVal fRightWheelWgt As Single, ByVal sAverAxleSpeed As Single, ByVal iErrorCode As Integer)
        Dim tmp As Integer
        Dim sTmp As String
        Dim sAverAxleSpeedString As String
        ' Left share of the axle in percent; assigning it to an Integer rounds it. Left 3.73 and
        ' right 11.83 give 373 / 15.56 = 23.97, shown as 24, and the right side as 100 - 24 = 76,
        ' so the two shares always add up to 100.
        tmp = 100 * fLeftWheelWgt / (fLeftWheelWgt + fRightWheelWgt)
        LbLAxleLeft2(AxleNumber).Text = Me.getFormattedFloat(fLeftWheelWgt) & " / " & GetFormattedInteger(tmp)
        LbLAxleRight(AxleNumber).Text = Me.getFormattedFloat(fRightWheelWgt) & " / " & GetFormattedInteger(100 - tmp)
        LbLAxleErrorLR(AxleNumber).Text = GetFormattedInteger(iErrorCode)
        ' The total is formatted with Resolution_Format and parsed back, so fAxleWeightLplusR
        ' keeps the rounded total padded to 9 characters, and the tooltip uses the same text.
        sTmp = (fLeftWheelWgt + fRightWheelWgt).ToString(Resolution_Format)
        Me.fAxleWeightLplusR(AxleNumber) = getFormattedFloat(CSng(sTmp), 9)
        Me.fAxleSpeedLAverR(AxleNumber) = getFormattedSpeed(sAverAxleSpeed, 6)
        '-------------------------------------------------------
        Me.LbLAutoSize.Text = csTotal_axle_weight & sTmp & " " & Me.Cbx_Unit.Text
        '----------------------------
        Me.toolTipAxleHelpLR1(AxleNumber) = Me.LbLAutoSize.Text
        ' The tooltip speed is padded to 5 characters while fAxleSpeedLAverR keeps a 6-character
        ' version; both tooltip lines are what LbLAxlesHelpBase_MouseMove shows for this axle.
        sAverAxleSpeedString = getFormattedSpeed(sAverAxleSpeed, 5)
        Me.toolTipAxleHelpLR2(AxleNumber) = csAxle_speed & sAverAxleSpeedString & sSpeed_Unit_xxxh
    End Sub

    ''' <summary>
    ''' Toggles between suspended and running, deciding by the button's current text.
    ''' </summary>
    Private Sub btnSuspendResume_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSuspendResume.Click

        If Me.btnSuspendResume.Text = csSuspend Then
            Me.btnSuspendResume.Text = csResume
            Me.toolTip1.SetToolTip(sender, csClick_Cont_to_reconnect_this_appl)
            ' PrevLbLNext_Text is emptied on suspend and copied back into the error label on
            ' resume, so the label ends up empty unless other code stores text there in between.
            Me.PrevLbLNext_Text = ""
            ' to stop program end loop
            Port_Stop_Flag = True    '  The below parameters ( Port_Stop_Flag  and  Port_Cont_Flag ) should to be synhronized !!!
            Port_Cont_Flag = False
            Me.Gr_Outputs.Enabled = False   ' Otherise we can get into stak !!!
        Else
            Me.btnSuspendResume.Text = csSuspend
            Port_Stop_Flag = False
            Port_Cont_Flag = True
            Me.Gr_Outputs.Enabled = True    'To prevent the program stak
            Me.LbLErrorMessage.Text = PrevLbLNext_Text
            Me.toolTip1.SetToolTip(sender, csClick_Stop_to_run_other_appl)
        End If
        ' Both branches set the two port flags to opposite values, and these calls apply them:
        ' Blok_AllTxtBoxes gets the stop flag and DisableContextMenu gets the continue flag.
        Blok_AllTxtBoxes(Me.btnSuspendResume, Port_Stop_Flag)
        DisableContextMenu(Port_Cont_Flag)
        ' After a resume while the status shows csHUNTING, Do_controls_Enabled(False) runs and
        ' Stop is enabled again after that general disable.
        If Me.btnSuspendResume.Text = csSuspend Then
            If Me.LbLStatus.Text = csHUNTING Then
                Do_controls_Enabled(False)
                SetButtonAsEnabled(btnStop, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fetches the next wheel from the board, counting wheels in NewWheelCounter and completing an
    ''' axle on every second wheel. Left and right values are kept in fields between calls: an odd
    ''' wheel only stores its side, and the even wheel shows the axle with whatever left and right
    ''' values are stored. Each pair is therefore expected to hold one '#L' reply and one '#R'
    ''' reply.
    ''' </summary>
    Public Sub Weighting_Wheel()
        Dim tmp0 As String = 1
        Dim iIndex As Integer
        Dim iPos As Integer
        Dim sTmp As String
        Dim asArr() As String
        Dim sDat As String
        Dim sDat0 As String
        Dim iReadCount As Integer
        Dim iWheelMoreByOne As Integer
        Dim lTickC0 As Long
        Dim sAxlePrefix As String
        Try
            iWheelMoreByOne = Me.getLastTruck_Wheel()
            iIndex = Me.NewWheelCounter + 1
            ' Past the last wheel, the static status is set to 30 and nothing is sent. If
            ' getLastTruck_Wheel returns 8 and NewWheelCounter is 8, wheel 9 is not requested.
            If iIndex > iWheelMoreByOne Then
                Me.iFlag_Truck_StatusInStaic = 30
                Exit Sub
            End If
            ' The request is '#', the wheel number and CR, so wheel 3 is asked for with '#3'.
            GlobalConsts.m_CommPort.WriteCOM("#" & CStr(iIndex) & vbCr)
            Delay(100)
            iReadCount = m_CommPort.ReadCOM(50)
            tmp0 = 2
            If iReadCount > 0 Then
                GlobalConsts.m_CommPort.ClearInputBuffer()
                sDat = GlobalConsts.m_CommPort.InputStreamString
                sDat = sDat.Substring(0, iReadCount)
                ' A reply holding '__-1__' after position 0 ends the wheel sequence without
                ' advancing the wheel counter; only in static mode is the status set to 30.
                iPos = sDat.IndexOf("__-1__")
                tmp0 = 3
                If iPos > 0 Then
                    tmp0 = 4
                    If sFlag_DynamicOrStatic_Mode = csStatic Then
                        iFlag_Truck_StatusInStaic = 30
                    End If
                    Exit Sub
                End If
                tmp0 = 5
                ' The third character is replaced by '_' so the prefix before it becomes its own
                ' field; then underscore runs are collapsed and the text is split. Field 0 is '#L'
                ' or '#R', field 2 goes to sSorDmode, and fields 3 to 5 go to weight, speed and
                ' error. A reply shorter than three characters makes Substring throw.
                sDat = sDat.Substring(0, 2) + "_" + sDat.Substring(3)
                sDat0 = ClearStringFromBadChar(sDat, "_")
                asArr = sDat0.Split("_")
                ' The counter is advanced before the fields are parsed, so a wheel whose values
                ' fail to parse is still counted.
                Me.NewWheelCounter += 1
                sTmp = asArr(0)
                Select Case sTmp
                    Case "#L"  '_____  Left Case_____
                        Me.sSorDmode = asArr(2)
                        Me.fLeftWgt = CSng(asArr(3))
                        Me.fLeftSpeed = CSng(asArr(4))
                        Me.iLeftError = CInt(asArr(5))
                        tmp0 = 6
                    Case "#R"  '_____  Right Case_____
                        Me.sSorDmode = asArr(2)
                        Me.fRightWgt = CSng(asArr(3))
                        Me.fRightSpeed = CSng(asArr(4))
                        Me.iRightError = CInt(asArr(5))
                        tmp0 = 7
                    Case Else
                        Stop
                End Select
                ' Wheels 2, 4 and 6 complete axles 1, 2 and 3. The axle is created, its start tick
                ' is recorded, the status is set to 75, and the axle is shown with the average of
                ' the two speeds and the sum of the two error codes.
                If iIndex Mod 2 = 0 Then
                    tmp0 = 8
                    Me.CreateNewAxle("")
                    Me.StartTimeOfLastAxle = GetTickCount_Ext()
                    iFlag_Truck_StatusInStaic = 75
                    sAxlePrefix = CStr(Me.NewAxleCounter)
                    ' Same three-character right alignment as GetFormattedInteger, but with one
                    ' space in front instead of one behind, so axle 7 shows as '   7'.
                    If Me.NewAxleCounter < 10 Then
                        sAxlePrefix = "  " & sAxlePrefix
                    ElseIf Me.NewAxleCounter < 100 Then
                        sAxlePrefix = " " & sAxlePrefix
                    End If
                    sAxlePrefix = " " & sAxlePrefix & ""
                    Me.LbLAxleSerNumLR(Me.NewAxleCounter).Text = sAxlePrefix
                    Me.Advertising2()
                    Do_LeftWgt_RightWgt_Err_Help(Me.NewAxleCounter, Me.fLeftWgt, Me.fRightWgt, 0.5 * (Me.fLeftSpeed + Me.fRightSpeed), Me.iLeftError + Me.iRightError)
                    tmp0 = 9
                End If
            End If
        Catch ex As Exception
            Stop
            Print_Log_A2D_Wgt("Is_NewTruck_Axle() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches between static and dynamic weighing only between trucks, while the summary button
    ''' is visible or no axle has been recorded yet. The second character of the input status
    ''' strings decides. Static needs a 1 in both the current and the previous reading; dynamic
    ''' needs the current one not to be 1 and the previous one to be 0. A previous 1 with a current
    ''' 0 changes nothing on that call.
    ''' </summary>
    Public Sub Do_Wgt_Dynamic_Mode()
        If Me.btnShowTruckSummary.Visible Or (Me.NewAxleCounter = 0) Then
            If Me.Cur__Input_Status_String.Substring(1, 1) = "1" Then
                If Me.Prev_Input_Status_String.Substring(1, 1) = "1" Then
                    sFlag_DynamicOrStatic_Mode = csStatic
                    Me.GrStatus.Text = "Status (Static)"
                    sDynamicOrStatic = csStatic
                    Me.Flag_Wgt_Mode = 11
                    Me.btnStart.Text = csStartStatic
                End If
            ElseIf Me.Prev_Input_Status_String.Substring(1, 1) = "0" Then
                sFlag_DynamicOrStatic_Mode = csDynamic
                Me.btnStart.Text = csStartDynamic
                Me.GrStatus.Text = "Status (Dynamic)"
                sDynamicOrStatic = csDynamic
                Me.Flag_Wgt_Mode = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the board with '{' to start a static weighing and acts on the reply, which the code
    ''' expects to contain the sent '{'.
    ''' </summary>
    Public Sub Start_Truck_InStatic()
        Dim Index As Integer
        Dim Index1 As Integer
        Dim iReadCount As Integer
        Dim sSendString As String = "{"
        Dim sReadString As String
        Try
            GlobalConsts.m_CommPort.WriteCOM(sSendString)
            Delay(109)
            iReadCount = GlobalConsts.m_CommPort.ReadCOM(30)
            If iReadCount > 0 Then
                sReadString = GlobalConsts.m_CommPort.InputStreamString
                sReadString = sReadString.Substring(0, iReadCount)
                Index = sReadString.IndexOf("Err")
                If Index >= 0 Then
                    Index1 = sReadString.IndexOf(sSendString)
                    If Index1 > Index Then
                        ' The label is made visible for any error code; codes other than 99 and 97
                        ' keep its current text and leave the status unchanged.
                        Me.LbLErrorMessage.Visible = True
                        ' The code sits between 'Err' and '{': four characters from the start of
                        ' 'Err' are skipped and the one character before '{' is dropped. With
                        ' 'Err' at 0 and '{' at 7, the two characters from offset 4 are taken.
                        sReadString = sReadString.Substring(Index + 4, Index1 - Index - 4 - 1)
                        Select Case sReadString
                            Case "99"
                                Me.LbLErrorMessage.Text = "Err = " & sReadString & " Weight is less than threshold"
                                WeightIsLessThanThreshold("P")
                                Me.iFlag_Truck_StatusInStaic = 50
                            Case "97"
                                Me.LbLErrorMessage.Text = "First take axle out, then you may click 'Accept' to go on."
                                Me.iFlag_Truck_StatusInStaic = 50
                            Case Else

                        End Select
                    End If
                Else
                    Index1 = sReadString.IndexOf(sSendString)
                    ' Without 'Err', a '{' after position 0 means the start was accepted: status
                    ' 80, message cleared, Stop enabled and focused, and the status label set to
                    ' csHUNTING on green. A '{' at position 0, or no '{' at all, changes nothing.
                    If Index1 > 0 Then
                        Me.iFlag_Truck_StatusInStaic = 80
                        Me.LbLErrorMessage.Text = ""
                        Me.SetButtonAsEnabled(btnStop, True)
                        Me.btnStop.Focus()
                        Me.LbLStatus.BackColor = System.Drawing.Color.LightGreen
                        Me.LbLStatus.Text = csHUNTING
                    End If
                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Start_or_Finish_Truck() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes a pending error message jiggle: each call moves the label 3 pixels and switches its
    ''' color, and an empty message leaves it untouched.
    ''' </summary>
    Public Sub Do_LbLErrorMessage_As_LeftRight()
        If Me.LbLErrorMessage.Text = "" Then
            Exit Sub
        End If
        If Me.Cur__Output_Status_String.Substring(1, 1) = "1" Then
            Me.LbLErrorMessage.ForeColor = Color.Red
        Else
            Me.LbLErrorMessage.ForeColor = Color.Black
        End If
        ' The parity of Left picks the direction, and moving by an odd 3 flips that parity, so the
        ' label swings between two positions: from Left 100 it goes to 103 in red, then back to
        ' 100 in black.
        If (Me.LbLErrorMessage.Left Mod 2) = 0 Then
            Me.LbLErrorMessage.ForeColor = Color.Red
            Me.LbLErrorMessage.Left += 3
        Else
            Me.LbLErrorMessage.Left -= 3
            Me.LbLErrorMessage.ForeColor = Color.Black
        End If
    End Sub

End Class
