' Backs a calibration wizard form. It validates inputs and enables the Next button for the fast
' digital calibration path, sets the step captions, and runs a timer-driven progress bar while
' fast calibration data is read. It also builds a language menu and saves the chosen language to a
' text file. A layout routine stacks caption/value label pairs inside group boxes: it measures
' text through the shared LbLAutoSize label and advances the shared LbLTop coordinate on every
' call. The non-linear scale save writes date, time, table size and per-point A2D and gain values
' to the board, reads the table back, sends an "S" command and waits.
Option Strict Off
Option Explicit On

Imports NineRays.WIN.Widgets
Imports System.Drawing
Imports System.IO.Ports
Imports SDMan.CommunicationParse

Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when Do_CALIBEASY_Part1of2 returns -123; every early exit leaves the True
    ''' set at the start. If the fast calibration box is hidden or unchecked, the function returns
    ''' before Next is touched.
    ''' </summary>
    Public Function Test_CALIBEASY_VALIDATION() As Boolean
        Dim iRet As Integer = 0

        Test_CALIBEASY_VALIDATION = True
        If ChkFast_digital_calibration.Visible = False Then Exit Function
        If ChkFast_digital_calibration.Checked = False Then Exit Function

        ' Next is disabled and greyed to match Cancel before any checks. Only the branches below
        ' re-enable it, so the early returns for an error message or non-numeric mV/V or
        ' zero-balance text leave Next disabled.
        btnNext.Enabled = False
        btnNext.BackColor = btnCancel.BackColor

        If lblErrMessage.Text <> "" Then Exit Function
        If IsNumeric2(txtLoadCellmV_V_REAL.Text) = False Then Exit Function
        If IsNumeric2(txtZeroBalance_REAL.Text) = False Then Exit Function


        Dim sMsg As String
        ' A -123 result shows the combined parameter error text, puts focus back on the mV/V box
        ' and sets Flag_Fast_dig_Bad_Pram so other code can see the parameters were rejected.
        If Do_CALIBEASY_Part1of2() = -123 Then
            sMsg = mbxFastDigCalibErr0
            sMsg = sMsg & vbCrLf & vbCrLf
            sMsg = sMsg & vbCrLf & mbxFastDigCalibErr1
            sMsg = sMsg & vbCrLf & mbxFastDigCalibErr2
            sMsg = sMsg & vbCrLf & mbxFastDigCalibErr3
            sMsg = sMsg & vbCrLf & mbxFastDigCalibErr4
            sMsg = sMsg & vbCrLf & mbxFastDigCalibErr5

            MessageBox.Show(sMsg, cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtLoadCellmV_V_REAL.Focus()
            Flag_Fast_dig_Bad_Pram = True
            Test_CALIBEASY_VALIDATION = False
            Exit Function
        Else
            iRet = Are_data_changed()

            ' The prompt is built once and shown in LbLNext in both branches that turn Next red
            ' and enable it.
            Dim sNeedConfirm As String = sClick & " '" & btnNext.Text & "' " & ToConfirm & " " & ChkFast_digital_calibration.Text

            ' Any positive result from Are_data_changed enables Next. Otherwise Next is enabled
            ' only when the last calibration type text is numeric and equals 11.
            If iRet > 0 Then
                btnNext.Enabled = True
                If ChkFast_digital_calibration.Checked Then
                    btnNext.BackColor = Color.Red
                    LbLNext.Text = sNeedConfirm
                Else
                End If
            Else
                ' AndAlso makes sure CDbl runs only after IsNumeric2 succeeds, so non-numeric
                ' label text cannot raise a conversion error here.
                If IsNumeric2(LbLLastTypeCalib.Text) AndAlso CDbl(LbLLastTypeCalib.Text) = 11 Then
                    btnNext.Enabled = True
                    If ChkFast_digital_calibration.Checked Then
                        btnNext.BackColor = Color.Red
                        LbLNext.Text = sNeedConfirm
                    Else
                    End If
                Else

                End If

            End If

        End If
    End Function

    Private Sub txtLoadCellOutput_SIM_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLoadCellOutput_SIM.TextChanged

        Dim sStr As String

        ' Text changes are ignored while Activated_form_Flag is False.
        If Not Activated_form_Flag Then Exit Sub


        ' Txt_box_Changed gets this box's limits and target field. Afterwards the box's background
        ' is compared with Color_Data_Changed to decide whether to enable Next. BackColor is
        ' reached late-bound through Object because Option Strict is Off.
        Txt_box_Changed(eventSender, fLoadCellOutput_SIM_Min, fLoadCellOutput_SIM_Max, fLoadCellOutput_SIM)
        If eventSender.BackColor.Equals(Color_Data_Changed) Then
            btnNext.Enabled = True
        End If
    End Sub

    Private Sub txtZeroBalance_REAL_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtZeroBalance_REAL.TextChanged
        Dim sStr As String
        Dim ColorTmp As Color

        If Not Activated_form_Flag Then Exit Sub


        Txt_box_Changed(eventSender, fZeroBalance_REAL_Min, fZeroBalance_REAL_Max, fZeroBalance_REAL)

        ' Unlike the simulated-output handler, this one never enables Next. It can only disable it
        ' when a required fast-calibration box holds non-numeric text.
        Do_btnNext_Disabled()

    End Sub

    ''' <summary>
    ''' In fast mode only the caption changes to step 2 of 2. In the normal flow the Next label is
    ''' also reset and the caption shows step 2 of 5.
    ''' </summary>
    Sub Do_GrSteps2()
        If ChkFast_digital_calibration.Checked Then
            GrSteps.Text = GrSteps_Text2_of_2
        Else
            LbLNext.Text = cNext2
            GrSteps.Text = GrSteps_Text2_of_5
        End If

    End Sub

    ''' <summary>
    ''' The two-step caption is chosen only when the last calibration type parses as a number equal
    ''' to 22. Non-numeric text and every other value give the five-step caption.
    ''' </summary>
    Sub Do_GrSteps1()
        If IsNumeric2(LbLLastTypeCalib.Text) Then
            If CDbl(LbLLastTypeCalib.Text) = 22 Then
                GrSteps.Text = GrSteps_Text1_of_2
            Else
                GrSteps.Text = GrSteps_Text1_of_5
            End If
        Else
                GrSteps.Text = GrSteps_Text1_of_5
        End If
    End Sub





    ''' <summary>
    ''' The 3-pixel shift flips the parity of Left, so repeated calls alternate between two
    ''' positions. For example, Left 100 (even) becomes 103, and the next call moves 103 (odd) back
    ''' to 100.
    ''' </summary>
    Public Sub Do_Vibration(ByVal TxtBox As Control)
        If TxtBox.Left Mod 2 = 0 Then
            TxtBox.Left = TxtBox.Left + 3
        Else
            TxtBox.Left = TxtBox.Left - 3
        End If
    End Sub

    Sub Do_TimerFastDigCalib()
        Dim ErrorRontgent As Exception

        ' The step is 10% of Maximum. With Maximum 100 the step is 10: from 90 the value goes to
        ' 100, because reaching Maximum is allowed, and from 95 it wraps to 0 instead of
        ' overflowing.
        Dim iStep As Integer = CInt(0.1 * ProgressBarLC.Maximum)
        Try
            If Not ChkFast_digital_calibration.Checked Then Exit Sub
            If Not Flag_Fast_dig_calibRead Then Exit Sub
            If ProgressBarLC.Value + iStep > ProgressBarLC.Maximum Then
                ProgressBarLC.Value = 0
            Else
                ProgressBarLC.Value += iStep
            End If
        Catch ErrorRontgent
        End Try
    End Sub

    ''' <summary>
    ''' One flag switches the read flag, the timer and the bar's visibility together. The bar value
    ''' is reset to 0 in both directions, so each read starts from an empty bar.
    ''' </summary>
    Sub Init_Deinit_ProgressBarLC(ByVal FT As Boolean)
        Flag_Fast_dig_calibRead = FT
        TimerFastDigCalib.Enabled = FT
        ProgressBarLC.Value = 0
        ProgressBarLC.Visible = FT
    End Sub

    Private Sub TimerFastDigCalib_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerFastDigCalib.Tick
        Do_TimerFastDigCalib()
    End Sub

    ''' <summary>
    ''' Only ever disables Next, when either required fast-calibration box is non-numeric. It never
    ''' re-enables it, so enabling stays with the other handlers.
    ''' </summary>
    Public Sub Do_btnNext_Disabled()
        If ChkFast_digital_calibration.Checked Then
            If IsNumeric2(txtZeroBalance_REAL.Text) = False Then
                btnNext.Enabled = False
                Exit Sub
            Else

            End If
            If IsNumeric2(txtLoadCellmV_V_REAL.Text) = False Then
                btnNext.Enabled = False
                Exit Sub
            Else
            End If
        Else

        End If
    End Sub

    ''' <summary>
    ''' True enables and False disables all five navigation buttons and the parameter group
    ''' together.
    ''' </summary>
    Public Sub DisableButtonsAfterSaveLib(ByVal FT As Boolean)
        btnBack.Enabled = FT
        btnCancel.Enabled = FT
        btnNext.Enabled = FT
        btnSkip.Enabled = FT
        btnLibrary.Enabled = FT
        GrBoxParameters.Enabled = FT
    End Sub

    Private Sub btnCancel_EnabledChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.EnabledChanged
        Dim i As Integer = 1
    End Sub

    Private Sub btnBack_EnabledChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBack.EnabledChanged
        Dim i As Integer = 1
    End Sub

    ''' <summary>
    ''' The "XXXXX" placeholder in the message text is replaced with sFirstRS485Address.
    ''' </summary>
    Public Sub Show_No_response_from_address()
        Dim sMsg As String
        sMsg = NoResponseFromAddress
        sMsg = sMsg.Replace("XXXXX", sFirstRS485Address)
        sMsg = sMsg & vbCrLf & PleaseSelectAnotherAddress
        MessageBox.Show(sMsg, cAttention, MessageBoxButtons.OK)

    End Sub

    ''' <summary>
    ''' Adds one menu item per entry in LangDirs, labelled with the path after sLangDir is removed.
    ''' ReDim Preserve grows MenuLang while keeping earlier items, and Index counts up from 0 in
    ''' step with ia. Every item shares the Select_Lang click handler.
    ''' </summary>
    Public Sub CreateItems4LangCMenu()
        Const sNoFiles As String = "====="
        Dim iLangCount, iNLen As Integer
        Dim ii As Integer = 0
        Dim iItemsMenuLang As Integer
        Dim sTmp As String
        iLangCount = LangDirs.Length

        For ia As Integer = 0 To iLangCount - 1
            sTmp = LangDirs(ia).Replace(sLangDir, "")
            ReDim Preserve MenuLang(ia)
            MenuLang(ia) = New System.Windows.Forms.MenuItem
            CMLang.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {MenuLang(ia)})
            MenuLang(ia).Index = iItemsMenuLang
            iItemsMenuLang = iItemsMenuLang + 1

            ' An entry matching sInvalid_Lang becomes a disabled "=====" item. Select_Lang
            ' compares against the same literal to keep such items disabled.
            If sTmp = sInvalid_Lang Then
                MenuLang(ia).Enabled = False
                MenuLang(ia).Text = sNoFiles
            Else
                MenuLang(ia).Text = sTmp
            End If

            AddHandler MenuLang(ia).Click, AddressOf Select_Lang

        Next

     End Sub

    ''' <summary>
    ''' The clicked item's text becomes the new language. All items are unchecked, "=====" items
    ''' stay disabled and the rest are re-enabled, and then only the sender is checked. Any
    ''' exception is logged instead of raised.
    ''' </summary>
    Public Sub Select_Lang(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CM_Lang.Click
        Dim FileTmp As Integer
        Dim sNewLangName As String = ""
        Dim LangItem As System.Windows.Forms.MenuItem
        Try
            sNewLangName = sender.Text
            sLast__Lang = sNewLangName

            ' ---Set Menu
            For Each LangItem In MenuLang
                If LangItem.Text = "=====" Then
                    LangItem.Checked = False
                    LangItem.Enabled = False
                Else
                    LangItem.Checked = False
                    LangItem.Enabled = True
                End If
            Next
            sender.Checked = True

            ' OpenMode.Output replaces the file's contents, so after the write the file holds only
            ' the chosen language name on a single line.
            FileTmp = FreeFile()
            FileOpen(FileTmp, sFull_Path_Lang_txt, OpenMode.Output)
            PrintLine(FileTmp, sNewLangName)
            FileClose(FileTmp)

            ' The change message and tooltip appear only when the choice differs from the language
            ' at start. Choosing the start language again resets the tooltip to that name.
            If sLast__Lang <> sStart_Lang Then
                MessageBox.Show(MsgLangChanged, cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
                toolTip_Big.SetToolTip(btnLang, sLast__Lang & " " & MsgLangChanged)
            Else
                toolTip_Big.SetToolTip(btnLang, sStart_Lang)
            End If


        Catch Excep As Exception
            App_To_ErrorLogFile("Sub: Select_Lang() ex=" & Excep.Message, 1)
        End Try


    End Sub

    ''' <summary>
    ''' The text is measured by copying it into LbLAutoSize and reading its Width. The label is only
    ''' ever widened, never shrunk. LbLAutoSize's earlier text is put back only in the widening
    ''' branch.
    ''' </summary>
    Public Sub Correct_width2(ByRef SmallLabel As Label)
        Dim sLast As String = LbLAutoSize.Text

        LbLAutoSize.Text = SmallLabel.Text
        If LbLAutoSize.Width > SmallLabel.Width Then
            SmallLabel.Width = LbLAutoSize.Width
            LbLAutoSize.Text = sLast

        End If
    End Sub


    Private Sub btnLang_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnLang.Click
        Dim p As Point
        ' Opens the language menu 1 pixel right and below the button's top-left corner.
        p.X = 1
        p.Y = 1
        CMLang.Show(btnLang, p)
    End Sub

    ''' <summary>
    ''' Resizes the value label to its measured text width while keeping its right edge fixed. For
    ''' example, Left 200 and Width 100 give a right edge of 300; a measured width of 60 then gives
    ''' Width 60 and Left 240. The caption then stretches to meet the value.
    ''' </summary>
    Sub Do_Align22()
        Dim iT As Integer
        Dim iTmp As Integer

        LbLAutoSize.Text = LbLCalibrationNameD.Text
        iT = LbLCalibrationNameD.Left + LbLCalibrationNameD.Width
        LbLCalibrationNameD.Width = LbLAutoSize.Width
        LbLCalibrationNameD.Left = iT - LbLCalibrationNameD.Width

        LbLCalibrationName.Width = LbLCalibrationNameD.Left - LbLCalibrationName.Left
        LbLCalibrationName.BackColor = Color.White
        LbLCalibrationNameD.BackColor = Color.White


    End Sub

    ''' <summary>
    ''' Places one caption/value pair on the row at LbLTop and then moves LbLTop down by 1.5 row
    ''' heights, so LbLH must be set before the first call. The caption starts at 5% of the frame
    ''' width, and the value is right-aligned the same distance from the right edge. For example,
    ''' frame width 400 gives caption left 20 and right edge 380; a value 60 wide then sits at left
    ''' 320, leaving the caption 300 wide.
    ''' </summary>
    Sub Do_1_Align(ByVal Frame As GroupBox, ByVal caption As Label, ByVal Value As Label, ByVal VisibleTF As Boolean)
        Dim iT As Integer
        Dim iTmp As Integer
        Dim sSTR As String
        LbLAutoSize.Text = Value.Text
        iT = Value.Left + Value.Width

        caption.Top = LbLTop
        ' Assigning a Double to an Integer property rounds implicitly here because Option Strict
        ' is Off.
        caption.Left = (0.05 * Frame.Width)

        iT = Frame.Width - caption.Left
        caption.Height = LbLH
        Value.Top = caption.Top
        Value.Height = caption.Height

        Value.Width = LbLAutoSize.Width
        Value.Left = (iT) - (Value.Width)

        caption.Width = Value.Left - caption.Left
        caption.BackColor = SystemColors.Control
        Value.BackColor = SystemColors.Control
        ' Eighty dots are appended to the caption text. The fixed caption width clips them, so
        ' they form a dot leader up to the value.
        sSTR = New String(".", 80)
        caption.Text = caption.Text & sSTR
        caption.Visible = VisibleTF
        Value.Visible = VisibleTF
        caption.Refresh()
        Value.Refresh()


        LbLTop = LbLTop + 1.5 * LbLH
    End Sub

    ''' <summary>
    ''' The row height comes from LbLAutoSize, and the first row starts at 9% of the group height.
    ''' Four header rows come first, then an extra gap, and that position is saved in iTopMax.
    ''' </summary>
    Sub Do_Step1_Align()
        Dim ia As Integer
        Dim iLeft_Lc As Integer
        Dim iTopMax As Integer
        Dim Step1_VisibleTF As Boolean = True


        Step1_VisibleTF = True
        LbLH = LbLAutoSize.Height

        LbLTop = 0.09 * (GrLastCalibration.Height)
        'Doing Step-1 GrLastCalibrvalues
        Do_1_Align(GrLastCalibration, LbLCalibrationName, LbLCalibrationNameD, Step1_VisibleTF)
        Do_1_Align(GrLastCalibration, LbLCalibDate, LbLDate, Step1_VisibleTF)
        Do_1_Align(GrLastCalibration, LbLCalibTime, LbLTime, Step1_VisibleTF)
        Do_1_Align(GrLastCalibration, LbLCounter, LbLCounterD, Step1_VisibleTF)
        Step1_VisibleTF = True
        LbLTop = LbLTop + LbLH
        iTopMax = LbLTop

        Do_1_Align(GrLastCalibration, LbLLoadCellmV_V_S1, LbLLoadCellmV_V_S1_D, Step1_VisibleTF)
        Do_1_Align(GrLastCalibration, LbLLoadCellsCapacity_S1, LbLLoadCellsCapacity_S1_D, Step1_VisibleTF)
        Do_1_Align(GrLastCalibration, LbLMaximumLoad_S1, LbLMaximumLoad_S1_D, Step1_VisibleTF)
        Do_1_Align(GrLastCalibration, LbLResolution_S1, LbLResolution_S1_D_unit, Step1_VisibleTF)
        Step1_VisibleTF = False
        ' Resetting LbLTop to iTopMax lays the next four hidden pairs over the same rows as the
        ' four visible load-cell pairs. Do_CTRL_I_switch_Step1 then shows one set and hides the
        ' other.
        LbLTop = iTopMax

        Do_1_Align(GrLastCalibration, LbLZeroA2D_C_LC, LbLZeroA2D_LC, Step1_VisibleTF)

        Do_1_Align(GrLastCalibration, LbLGainStep1Capt, LbLGainStep1Val, Step1_VisibleTF)

        Do_1_Align(GrLastCalibration, LbLCalibEfficiencyOld, lbLCalib_EfficiencyDold, Step1_VisibleTF)
        Do_1_Align(GrLastCalibration, LBLCalib_SerialNumber, LbLSerialNumberD, Step1_VisibleTF)


        Dim x1dSpace As Integer = 5

        ' The adjustment button fills the space between the last-calibration group and GrBaudrate
        ' with 5-pixel gaps on each side. Its label is 2 pixels larger on every side, so it
        ' outlines the button.
        btnNLAdjustment.Left = GrLastCalibration.Left + GrLastCalibration.Width + x1dSpace
        btnNLAdjustment.Top = GrLastCalibration.Top + x1dSpace
        btnNLAdjustment.Width = GrBaudrate.Left - btnNLAdjustment.Left - x1dSpace
        btnNLAdjustment.Height = GrBaudrate.Top + GrBaudrate.Height - btnNLAdjustment.Top - x1dSpace

        ia = 2
        LbLbtnNLAdjustment.Top = btnNLAdjustment.Top - ia
        LbLbtnNLAdjustment.Left = btnNLAdjustment.Left - ia
        LbLbtnNLAdjustment.Width = btnNLAdjustment.Width + 2 * ia
        LbLbtnNLAdjustment.Height = btnNLAdjustment.Height + 2 * ia
        btnNLAdjustment.Visible = True

    End Sub

    ''' <summary>
    ''' Acts only on step 1. True shows the four load-cell pairs and hides the four pairs laid over
    ''' them; False does the opposite, so exactly one set is visible.
    ''' </summary>
    Sub Do_CTRL_I_switch_Step1(ByVal FT As Boolean)
        If CurStep = 1 Then
            LbLLoadCellmV_V_S1.Visible = FT
            LbLLoadCellsCapacity_S1.Visible = FT
            LbLMaximumLoad_S1.Visible = FT
            LbLResolution_S1.Visible = FT

            LbLLoadCellmV_V_S1_D.Visible = FT
            LbLLoadCellsCapacity_S1_D.Visible = FT
            LbLMaximumLoad_S1_D.Visible = FT
            LbLResolution_S1_D_unit.Visible = FT

            LbLZeroA2D_C_LC.Visible = Not (FT)
            LbLGainStep1Capt.Visible = Not (FT)
            LbLCalibEfficiencyOld.Visible = Not (FT)
            LBLCalib_SerialNumber.Visible = Not (FT)

            LbLZeroA2D_LC.Visible = Not (FT)
            LbLGainStep1Val.Visible = Not (FT)
            lbLCalib_EfficiencyDold.Visible = Not (FT)
            LbLSerialNumberD.Visible = Not (FT)
        End If
    End Sub


    ''' <summary>
    ''' The step 5 layout starts at 20% of the group height and always shows its three pairs.
    ''' </summary>
    Sub Do_CTRL_I_switch_Step5()
        Dim Step5_VisibleTF As Boolean
        LbLTop = 0.2 * (GrNewCalibration.Height)

        GrNewCalibration.BackColor = SystemColors.ControlLight

        Do_1_Align(GrNewCalibration, LbLZeroA2DC, LbLZeroA2D, True)
        Do_1_Align(GrNewCalibration, LbLGainC_NC, LbLGain_NC, True)
        Do_1_Align(GrNewCalibration, LbLCalibEfficiency, lbLCalib_EfficiencyD, True)
    End Sub


    ''' <summary>
    ''' Refuses with a message when the board lacks non-linear scale support, and does nothing if
    ''' the adjustment form is already open. The open flag is set only after the form and its table
    ''' are created. If creation throws, the error is logged and the flag stays False, so a later
    ''' call tries again.
    ''' </summary>
    Sub Do_CTRL_OpenCalibAJUST2()

        If Not Flag_AppLSupports_NonLinearScale Then
            MessageBox.Show(BoardNotSuportsNLSA, cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
        End If
        If FlagOpenNonLinearScaleAdjustment Then Exit Sub

        Try
            frm_NonLinearScaleAdjustment = New frmNonLinearScaleAdjustment
            frm_NonLinearScaleAdjustment.Create_Table()
            frm_NonLinearScaleAdjustment.btnUndo.Text = gsUndo
            FlagOpenNonLinearScaleAdjustment = True

            btnNLAdjustment.Enabled = True
        Catch Excep As Exception
            App_To_ErrorLogFile("Sub: Do_CTRL_OpenCalibAJUST() ex=" & Excep.Message, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Averages samples over a time window using the shared StartTimeAverA2D, AverA2DTotalSum and
    ''' AverA2DCounter fields. A zero start time opens a new window, takes the sample as its first
    ''' term and returns False. The first call at or after the interval returns the average without
    ''' adding its own sample and resets the start so the next call begins a new window. For
    ''' example, with interval 1000, samples 10, 20 and 30 inside the window and a call at +1000
    ''' with 40, the result is 20.
    ''' </summary>
    Public Function Do_AverA2D(ByVal TimeInterval_mc As Integer, ByVal CurGoodA2D As Integer, ByRef AverA2DResult As Integer) As Boolean
        Do_AverA2D = False
        If StartTimeAverA2D = 0 Then
            StartTimeAverA2D = GetTickCount
            AverA2DTotalSum = CurGoodA2D
            AverA2DCounter = 1

            Exit Function
        Else
            If GetTickCount - StartTimeAverA2D >= TimeInterval_mc Then
                AverA2DResult = AverA2DTotalSum / AverA2DCounter
                StartTimeAverA2D = 0
                Do_AverA2D = True
                Exit Function
            Else
                AverA2DTotalSum = AverA2DTotalSum + CurGoodA2D
                AverA2DCounter = AverA2DCounter + 1

                Exit Function
            End If
        End If



    End Function

    Public Sub SaveToBoard_NonLinearScaleParameters()

        Dim iTmp As Integer
        Dim sPort, sCommand, sCardAnswer, ErrMessage As String
        Dim iDacValue As Single
        Dim iChanOfs As Integer
        Dim sSendMyWim As String
        Dim iWRECLen As Integer
        Dim iMessLen As Integer
        Dim sNewTmp As String
        Dim iRes As Integer
        Dim iRecords As Integer
        Dim i As Integer
        Dim sYear As String
        Dim iArrayCount, iNoUse, iTemp, ia As Integer
        Dim sTotal As String = ""
        Dim sLastDigit As String
        Dim iTmpFlashAddress As Integer
        Dim i32Tmp, iArrPos As Integer
        Dim iWrec As Integer
        Dim S1 As String, S2 As String, S3 As String
        Dim sTmp As String = ""
        Dim sBuffer As String = ""
        Dim newChar1 As Char, newChar_Asc As Integer
        Dim NewStr As String = ""
        Dim StrMsg As String = ""
        iNoUse = 0


        sLastDigit = ""
        iTmp = 0
        iWrec = 0


        ' The channel offset is 1000 per channel (channel 1 gives 1000, channel 2 gives 2000).
        ' Parameter address constants are added to it to build "W<address>" commands ending in a
        ' carriage return.
        iChanOfs = 1000 * (GlobalConsts.giCurChan - 1) + 1000

        ' Doing savings to board

        New_Date_calib = Now

        sYear = New_Date_calib.Year.ToString
        ' The date is packed as month*10000 + day*100 + the last two digits of the year. The time
        ' is hour*100 + minute, so 14:05 becomes 1405.
        fNew_Date_calib = 10000 * New_Date_calib.Month + 100 * New_Date_calib.Day + CDbl(sYear.Substring(2, 2))
        fNew_Time_calib = 100 * New_Date_calib.Hour + New_Date_calib.Minute

        frm_NonLinearScaleAdjustment.txtNLC_DateYYMMDD.Text = fNew_Date_calib.ToString("0")
        ' Each text box is filled with the new value before the save helper is called, so the
        ' helper receives the box, the current board value and the write command for that address.
        sTmp = "W" & iChanOfs + cA_NLC_DateYYMMDD & Chr(13)
        If_i32Param_is_New_Then_Save_to_Board(frm_NonLinearScaleAdjustment.txtNLC_DateYYMMDD, CInt(iNLC_DateYYMMDD), sTmp, frm_NonLinearScaleAdjustment.ProgressBar1)

        sTmp = "W" & iChanOfs + cA_NLC_TimeHHmm & Chr(13)
        frm_NonLinearScaleAdjustment.txtNLC_TimeHHmm.Text = fNew_Time_calib.ToString("0")
        If_i32Param_is_New_Then_Save_to_Board(frm_NonLinearScaleAdjustment.txtNLC_TimeHHmm, CInt(iNLC_TimeHHmm), sTmp, frm_NonLinearScaleAdjustment.ProgressBar1)


        sW_NLC_TableSize = "W" & iChanOfs + cA_NLC_TableSize & Chr(13)
        Flag_AutoExit_From_Mode = True
        If_i32Param_is_New_Then_Save_to_Board(frm_NonLinearScaleAdjustment.txtTableSize, NLC_TableSize, sW_NLC_TableSize, frm_NonLinearScaleAdjustment.ProgressBar1)

        ' The number of points written comes from the table-size text box, so a count of 0 skips
        ' the loop. A2D values above 8388608 in magnitude are logged but still passed on for
        ' writing.
        iRecords = CInt(frm_NonLinearScaleAdjustment.txtTableSize.Text)
        For i = 0 To iRecords - 1


            iTmp = CInt(frm_NonLinearScaleAdjustment.LbLA2Dpoints(i).Text)

            If Math.Abs(iTmp) > 8388608 Then
                App_To_ErrorLogFile("Abs(iTmp) > cMaxA2D " & CStr(Math.Abs(iTmp)), 1)
            End If
            If Master_M_Form.fWGT_SPreal(i) <> CSng(frm_NonLinearScaleAdjustment.txtWGTreal(i).Text) Then
                frm_NonLinearScaleAdjustment.txtWGTreal(i).BackColor = Color.Green
            End If

            If_i32Param_is_New_Then_Save_to_Board(frm_NonLinearScaleAdjustment.LbLA2Dpoints(i), iA2Dpoints(i), cW_NLC_A2Dpoints(i), frm_NonLinearScaleAdjustment.ProgressBar1)
            If CSng(frm_NonLinearScaleAdjustment.txtWGTcard(i).Text) <> Master_M_Form.fWGT_SPcard(i) Then
                frm_NonLinearScaleAdjustment.txtWGTcard(i).BackColor = Color.Green
            End If
            If_fParam_is_New_Then_Save_to_Board(frm_NonLinearScaleAdjustment.LbLGainPoints(i), fGainPoints(i), cW_NLC_Gainpoints(i), frm_NonLinearScaleAdjustment.ProgressBar1)
            frm_NonLinearScaleAdjustment.txtWGTcard(i).BackColor = Color.White


            ' Flags the A2D and gain addresses of point i in bReadAfterSave_Flag, using the same
            ' channel offset as the write commands.
            iWrec = iChanOfs + cA_NLC_A2Dpoints + i
            bReadAfterSave_Flag(iWrec) = 1

            iWrec = iChanOfs + cA_NLC_GainPoints + i
            bReadAfterSave_Flag(iWrec) = 1

        Next
        ' After the table is read back, the labels are refilled from iA2Dpoints and fGainPoints,
        ' with gain shown to 10 decimals, and their backgrounds are restored.
        Read_NLC_TableSize(frm_NonLinearScaleAdjustment, 0.5!)

        For i = 0 To iRecords - 1
            frm_NonLinearScaleAdjustment.LbLA2Dpoints(i).Text = CStr(iA2Dpoints(i))
            frm_NonLinearScaleAdjustment.LbLGainPoints(i).Text = fGainPoints(i).ToString("0.0000000000")

            frm_NonLinearScaleAdjustment.ShowWgtReal_WgtCard()
            frm_NonLinearScaleAdjustment.LbLA2Dpoints(i).BackColor = txtWork.BackColor
            frm_NonLinearScaleAdjustment.LbLGainPoints(i).BackColor = txtWork.BackColor
        Next

        ' After the "S" command the code waits 7000 ms through DelayWithDoEvents, so the UI keeps
        ' processing events. The progress bar is then shown full for a short delay and cleared.
        Do_High_Speed_LCIC_WIM_Command("S", StrMsg)
        DelayWithDoEvents(7000)
        frm_NonLinearScaleAdjustment.LbLErrMessage.Text = ""
        frm_NonLinearScaleAdjustment.ProgressBar1.Value = frm_NonLinearScaleAdjustment.ProgressBar1.Maximum
        GlobalConsts.Delay(555)
        frm_NonLinearScaleAdjustment.ProgressBar1.Value = 0
        frm_NonLinearScaleAdjustment.ToolTipNLSA.SetToolTip(frm_NonLinearScaleAdjustment.txtTableSizeUser, gsCurrBoardValue_Tip.Replace("XXXXX", CStr(Master_M_Form.NLC_TableSizeUser)))

        If Is_LCIC_Port(m_LCICPort) Then
        Else
        End If
        ' Reselects the current channel, then resets the adjustment form: the save button is
        ' disabled and greyed and the weight inputs are enabled again.
        SetChannel(GlobalConsts.giCurChan)
        frm_NonLinearScaleAdjustment.txtTableSize.BackColor = txtWork.BackColor
        frm_NonLinearScaleAdjustment.LbLErrMessage.Text = ""
        frm_NonLinearScaleAdjustment.btnSavetoBoard.Enabled = False
        frm_NonLinearScaleAdjustment.btnSavetoBoard.BackColor = frm_NonLinearScaleAdjustment.BackColor
        frm_NonLinearScaleAdjustment.Do_txtWGT_ALL_Enabled(True)
    End Sub


End Class
