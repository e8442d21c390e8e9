' Reads parameters from a serial-connected controller board into the form and writes changed ones
' back, using text commands made of R or W, a parameter address and carriage returns.
' Read_LCIC_WIM sends a read through Get_Response_From_LCIC, which reopens the port and retries
' until a complete exponent-form reply arrives. It then checks the address echo, parses the number
' into a control, and writes a default back when the board reports no value. The save routine
' compares form controls with cached board values held in form fields, writes only differences,
' and then calls Read_Timeout_Start_GetResultIm so controls and cached fields match the board
' again. Read_Common_Parameters sets the unit and resolution shown by many labels and used as the
' display format.
Imports NineRays.Win.Widgets
Imports System.IO.BinaryReader
Imports System.IO.BinaryWriter
Imports SDMan
Imports System.IO.Ports
Imports System.threading
Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Writes the timeout, the parameter-40 mode word and the start-by-reset flag (plus the with-PC
  ''' flag for the WIM card) when they differ from the cached board values, then reads them all
  ''' back. With All_or_new = 1 the cached values are stashed and replaced by -1 first, so the
  ''' comparisons below treat the board as holding something different and the writes are sent.
  ''' </summary>
  Private Sub SaveToBoard_Timeout_Start_GetResultIm(ByVal All_or_new As Integer)
    Dim i As Integer
    Dim cu_Wim_mode As Integer
    Dim tmp_Cmode As Integer
    Dim tmp_i_Wim_Timeout As Integer
    Dim tmp_i_CowStartByReSet_BRD_bit1 As Integer
    Dim tmp_i_CowStartByReSet_BRD_bit2 As Integer
    Dim tmp_i_CowStartByReSet_BRD_bit3 As Integer
    Dim tmp_i_WIM_PARAM40_D As Integer

    Dim Responce As String

    If All_or_new = 1 Then
      tmp_i_Wim_Timeout = i_Wim_Timeout
      tmp_i_CowStartByReSet_BRD_bit1 = i_CowStartByReSet
      tmp_i_CowStartByReSet_BRD_bit2 = txt_CATCH_W_StartByReSet


      tmp_i_CowStartByReSet_BRD_bit3 = txt_Fill_W_StartByReSet
      tmp_i_WIM_PARAM40_D = i_WIM_PARAM40_D

      ' -1 can never equal a checkbox state of 0 or 1, so each start-by-reset comparison below
      ' triggers a write in forcing mode.
      i_Wim_Timeout = -1
      i_CowStartByReSet = -1
      txt_CATCH_W_StartByReSet = -1
      txt_Fill_W_StartByReSet = -1
      i_WIM_PARAM40_D = -1
      i_WIMStartByReSet_BRD = -1


    End If
    ' Passes the timeout text box, its cached board value and the W941 write command to
    ' If_fParam_is_New_Then_Save_to_Board.
    If_fParam_is_New_Then_Save_to_Board(txtWim_Timeout, i_Wim_Timeout, "W941" + vbCr)


    tmp_Cmode = CInt(f_CowmodeStartsByReSet)

    ' The mode word from Get_Param40 is sent as W940, CR, value, CR whenever it differs from the
    ' last value read from R940. The four mode controls are recolored first to mark the change.
    cu_Wim_mode = Get_Param40()
    If i_WIM_PARAM40_D <> cu_Wim_mode Then
      SetBackColorForParam40(ChkGetResultsimmediately)
      SetBackColorForParam40(RB_Starts_by_PC)
      SetBackColorForParam40(RB_Starts_Ends_by_input1_on_input2_on)
      SetBackColorForParam40(RB_Starts_Ends_by_input1_on_off)

      tmp_Cmode = i_WIM_PARAM40_D
      Write_LCIC_WIM("W940" + vbCr + cu_Wim_mode.ToString("0") + vbCr, LBLWork, "0", Responce)
    End If


    ' Each card version keeps its start-by-reset flag in a different cached field and checkbox,
    ' but all of them send the same cW_CowmodeStartsByReSet2 command with 0 or 1 appended. A
    ' cSR200 pause follows each write.
    Select Case gsSelsCard_version
      Case gc1FILL_Card_version1
        '----------------
        If ChkmodeStartsByReSet.CheckState = CheckState.Checked Then
          cu_Wim_mode = 1
        Else
          cu_Wim_mode = 0
        End If
        tmp_Cmode = txt_Fill_W_StartByReSet
        If cu_Wim_mode <> tmp_Cmode Then
          ChkmodeStartsByReSet.BackColor = Color.Green
          Write_LCIC_WIM(cW_CowmodeStartsByReSet2 + cu_Wim_mode.ToString("0") + vbCr, LBLWork, "0", Responce)
          System.Threading.Thread.Sleep(cSR200)
        End If
        '----------------
      Case gc2COW_Card_version2
        '------------------
        If ChkStartsByReset.CheckState = CheckState.Checked Then
          cu_Wim_mode = 1
        Else
          cu_Wim_mode = 0
        End If

        tmp_Cmode = i_CowStartByReSet

        If cu_Wim_mode <> tmp_Cmode Then
          chkCW_modeStartsByReSet.BackColor = Color.Green
          ChkStartsByReset.BackColor = Color.Green
          Write_LCIC_WIM(cW_CowmodeStartsByReSet2 + cu_Wim_mode.ToString("0") + vbCr, LBLWork, "0", Responce)
          System.Threading.Thread.Sleep(cSR200)
        End If
        '----------------
      Case gc3WIM_Card_version3
        If ChkWiMmodeStartByReset.CheckState = CheckState.Checked Then
          cu_Wim_mode = 1
        Else
          cu_Wim_mode = 0
        End If

        tmp_Cmode = i_WIMStartByReSet_BRD

        If cu_Wim_mode <> tmp_Cmode Then
          ChkWiMmodeStartByReset.BackColor = Color.Green
          ChkStartsByReset.BackColor = Color.Green
          ChkmodeStartsByReSet.BackColor = Color.Green
          ChkWiMmodeStartByReset.BackColor = Color.Green

          Write_LCIC_WIM(cW_CowmodeStartsByReSet2 + cu_Wim_mode.ToString("0") + vbCr, LBLWork, "0", Responce)
          System.Threading.Thread.Sleep(cSR200)
        End If
        ' WIM with PC (939) is written here, before the read-back below shows the board's value.
        tmp_Cmode = txt_With_PC
        If ChkWithPC.CheckState = CheckState.Checked Then
          cu_Wim_mode = 1
        Else
          cu_Wim_mode = 0
        End If
        ' Checked gives 1 and unchecked gives 0. The write happens only when that differs from
        ' txt_With_PC as last read from R939.
        If cu_Wim_mode <> tmp_Cmode Then
          Write_LCIC_WIM("W939" + vbCr + cu_Wim_mode.ToString("0") + vbCr, LBLWork, "0", Responce)
          System.Threading.Thread.Sleep(cSR200)
        End If
        '----------------
      Case gc6CATCH_Card_version6, gc7SORT_Card_version7
        If chkCW_modeStartsByReSet.CheckState = CheckState.Checked Then
          cu_Wim_mode = 1
        Else
          cu_Wim_mode = 0
        End If

        tmp_Cmode = txt_CATCH_W_StartByReSet

        If cu_Wim_mode <> tmp_Cmode Then
          chkCW_modeStartsByReSet.BackColor = Color.Green
          Write_LCIC_WIM(cW_CowmodeStartsByReSet2 + cu_Wim_mode.ToString("0") + vbCr, LBLWork, "0", Responce)
          System.Threading.Thread.Sleep(cSR200)

        End If
    End Select
    '---------------------------

    If All_or_new = 1 Then
      i_Wim_Timeout = i_Wim_Timeout
      ' Puts back the values stashed at the start. The read-back below overwrites all of them with
      ' what the board reports.
      i_CowStartByReSet = tmp_i_CowStartByReSet_BRD_bit1
      txt_CATCH_W_StartByReSet = tmp_i_CowStartByReSet_BRD_bit2

      txt_Fill_W_StartByReSet = tmp_i_CowStartByReSet_BRD_bit3
      i_WIM_PARAM40_D = tmp_i_WIM_PARAM40_D

    End If
    ' The read-back is what refreshes the controls and cached fields after the writes.
    Read_Timeout_Start_GetResultIm()


  End Sub

  ''' <summary>
  ''' Reads the timeout (R941), mode word (R940), with-PC flag (R939) and start-by-reset flag, then
  ''' sets the checkboxes and cached i_/txt_ fields from them. A control is colored yellow when
  ''' Read_LCIC_WIM left LBLWork yellow, which happens when the board sent its no-value reply and
  ''' the default was used.
  ''' </summary>
  Private Sub Read_Timeout_Start_GetResultIm()
    Dim tmp As String
    Read_LCIC_WIM("R941" + vbCr, txtWim_Timeout, "0", tmp, "5")
    LBLWork.BackColor = Me.BackColor
    '-----------------
    Read_LCIC_WIM("R940" + vbCr, LBLWork, "0", tmp, "5")
    ' Relies on implicit String-to-Integer conversion of the formatted text, such as "5".
    i_WIM_PARAM40_D = LBLWork.Text
    Read_Param40()
    '------------------------
    If (i_WIM_PARAM40_D And 4) = 4 Then
      ChkGetResultsimmediately.CheckState = CheckState.Checked
      txt_Resultsimmediatelly = 1
    Else
      ChkGetResultsimmediately.CheckState = CheckState.Unchecked
      txt_Resultsimmediatelly = 0
    End If

    i_Resultsimmediatelly = txt_Resultsimmediatelly

    If LBLWork.BackColor.Equals(Color.Yellow) Then
      ChkGetResultsimmediately.BackColor = LBLWork.BackColor
      ChkGetResultsimmediately.ForeColor = LBLWork.ForeColor
    Else
      ChkGetResultsimmediately.BackColor = Me.BackColor
      ChkGetResultsimmediately.ForeColor = Me.ForeColor
    End If
    '-----------------------


    Read_LCIC_WIM("R939" + vbCr, LBLWork, "0", tmp, "0")
    i_WIM_WITH_PC_D = LBLWork.Text
    ' Only exactly 1 counts as with-PC. Any other number clears the checkbox.
    If i_WIM_WITH_PC_D = 1 Then
      ChkWithPC.CheckState = CheckState.Checked
      txt_With_PC = 1
    Else
      ChkWithPC.CheckState = CheckState.Unchecked
      txt_With_PC = 0
      If LBLWork.Text <> "0" Then
      End If
    End If

    i_With_PC = txt_With_PC
    ChkWithPC.BackColor = Me.BackColor
    If LBLWork.BackColor.Equals(Color.Yellow) Then
      ChkWithPC.BackColor = LBLWork.BackColor
      ChkWithPC.ForeColor = LBLWork.ForeColor
    Else
      ChkWithPC.BackColor = Me.BackColor
      ChkWithPC.ForeColor = Me.ForeColor
    End If

    i_Wim_Timeout = txtWim_Timeout.Text


    i_Resultsimmediatelly = txt_Resultsimmediatelly
    Read_LCIC_WIM(cR_CowmodeStartsByReSet, LBLWork, "0", tmp, "0")
    f_CowmodeStartsByReSet = LBLWork.Text
    i_CowStartByReSet = LBLWork.Text
    '---------------------------
    '----------------
    If LBLWork.Text = "1" Then
      ChkStartsByReset.CheckState = CheckState.Checked
      ChkmodeStartsByReSet.CheckState = CheckState.Checked
      chkCW_modeStartsByReSet.CheckState = CheckState.Checked
      ChkWiMmodeStartByReset.CheckState = CheckState.Checked


      sTTT_AfterBoardReset_runs = gTipAfterBrdResetWimModeRuns
      txt_CowStartByReSet = 1
      txt_CwStartByReSet = 1
      i_WIMStartByReSet_BRD = 1
    Else
      ChkStartsByReset.CheckState = CheckState.Unchecked
      ChkmodeStartsByReSet.CheckState = CheckState.Unchecked
      chkCW_modeStartsByReSet.CheckState = CheckState.Unchecked
      ChkWiMmodeStartByReset.CheckState = CheckState.Unchecked

      sTTT_AfterBoardReset_runs = gTipAfterBrdResetGenModeRuns
      txt_CowStartByReSet = 0
      txt_CwStartByReSet = 0

      i_WIMStartByReSet_BRD = 0
      ' A value that is neither "1" nor "0" is corrected on the board with the
      ' cW2_CowmodeStartsByReSet2 write, followed by the cSR200 pause.
      If LBLWork.Text <> "0" Then
        Write_LCIC_WIM(cW2_CowmodeStartsByReSet2, LBLWork, "0", tmp)
        System.Threading.Thread.Sleep(cSR200)
      End If
    End If

    ' The cached copies for the other card versions are all set from the one board flag, so the
    ' next save compares each card's checkbox against it.
    i_CowStartByReSet = txt_CowStartByReSet

    txt_CATCH_W_StartByReSet = i_CowStartByReSet
    txt_Fill_W_StartByReSet = i_CowStartByReSet
    i_WiMStartByReSet_PC = i_WIMStartByReSet_BRD


    toolTip_Big.SetToolTip(ChkWiMmodeStartByReset, sTTT_AfterBoardReset_runs)
    '--------------------------------------------------
    If LBLWork.BackColor.Equals(Color.Yellow) Then
      ChkStartsByReset.BackColor = LBLWork.BackColor
      ChkStartsByReset.ForeColor = LBLWork.ForeColor
      ChkmodeStartsByReSet.BackColor = Gr_Start_End_Mode.BackColor
      ChkmodeStartsByReSet.ForeColor = LBLWork.ForeColor

      chkCW_modeStartsByReSet.BackColor = Gr_Start_End_Mode.BackColor
      chkCW_modeStartsByReSet.ForeColor = LBLWork.ForeColor

      ChkWiMmodeStartByReset.BackColor = Gr_Start_End_Mode.BackColor
      ChkWiMmodeStartByReset.ForeColor = LBLWork.ForeColor


    Else
      ChkStartsByReset.BackColor = Me.BackColor
      ChkStartsByReset.ForeColor = Me.ForeColor
      ChkmodeStartsByReSet.BackColor = Gr_Start_End_Mode.BackColor
      ChkmodeStartsByReSet.ForeColor = Me.ForeColor
      chkCW_modeStartsByReSet.BackColor = Me.BackColor
      chkCW_modeStartsByReSet.ForeColor = Me.ForeColor
      ChkWiMmodeStartByReset.BackColor = Me.BackColor
      ChkWiMmodeStartByReset.ForeColor = Me.ForeColor

    End If
    i_CowStartByReSet = txt_CowStartByReSet
    Show_how_starts_vehicle()

  End Sub

  ''' <summary>
  ''' Reads the weight unit from the getRAddr(2) address and the resolution index from getRAddr(5),
  ''' then sets the unit labels, the resolution text, gfCurResolution and the display format derived
  ''' from it. When the virtual-board flag is set, it returns before any board access, leaving
  ''' Is_Default_Value False.
  ''' </summary>
  Private Sub Read_Common_Parameters()
    Is_Default_Value = False


    Dim iNDex As Integer

    iNDex = 10
    Dim tmpAddr1 As String
    Dim tmpAddr2 As String

    tmpAddr1 = getRAddr(2)
    tmpAddr2 = getRAddr(5)
    If Virtual_LCIC_Flag Then
      Return
    End If

    System.Threading.Thread.Sleep(100)
    LBLWork.BackColor = Color.White

    Dim tmp As String
    Read_LCIC_WIM(tmpAddr1, LBLWork, "0", tmp, "1")
    Dim tmpStr As String
    Dim tmpresolution As Single
    Dim ire As Integer
    Dim tmpres As String
    ' A numeric unit index outside 0 to Items.Count-1 falls back to item 0. A conversion exception
    ' sets it to 0, and the End statement then stops the program.
    If IsNumeric2(tmp) Then
      Try
        fResponse = Convert.ToDouble(tmp)
        If 0 <= fResponse And fResponse < Cbx_Unit.Items.Count Then
        Else
          tmp = 0
        End If
      Catch ex As Exception
        tmp = 0
        End
      End Try
      ' tmp still holds the response text here and is converted implicitly to the item index.
      Cbx_Unit.Text = Cbx_Unit.Items.Item(tmp)

      Unit_Text = Cbx_Unit.Text
      '----------------

      LbLUnit_TareMax.Text = Cbx_Unit.Text
      LbLUnit_TareMin.Text = Cbx_Unit.Text
      LbLUnit_threshold.Text = Cbx_Unit.Text
      LbLUnit_In.Text = Cbx_Unit.Text
      LbLUnit_Out.Text = Cbx_Unit.Text
      LBLUnitThreshold_In_CW.Text = Cbx_Unit.Text
      LBLUnitStableDeltaWeight.Text = Cbx_Unit.Text
      LbLUnitMaxZeroShift.Text = Cbx_Unit.Text
      LbLUnitSetPoint.Text = Cbx_Unit.Text
      ' Slow amount, low limit and delta weight are percentages, so they show "%" instead of the
      ' unit.
      LbLUnitSlowAmount.Text = "%"
      LbLUnitLoLim.Text = "%"

      LbLUnitTareHiLimit.Text = Cbx_Unit.Text
      LbLUnitTareLoLimit.Text = Cbx_Unit.Text
      LbLUnitDeltaWeight.Text = "%"
      LbLUnit.Text = Cbx_Unit.Text
      '-----
    Else
      ' A non-numeric reply containing "Cow" means the board answered from its cow mode instead of
      ' giving a value. In both branches the application is ended.
      If tmp.IndexOf("Cow") >= 0 Then
        MessageBox.Show("Controller is buzy in Cow-mode", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Else
        MessageBox.Show("Unknown unit :( ", "Error ", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If

      End_Application()
    End If

    ReadSPIBaudRate()
    ReadSPIRecovery_Timeout()
    Call Init_Resolution()
    ' The "-1" default contains a minus sign, so Read_LCIC_WIM's later defaulting branch skips
    ' writing it back and only fills the label.
    Read_LCIC_WIM(tmpAddr2, LBLWork, "00", tmp, "-1")
    If IsNumeric2(tmp) Then 'resolution
      Try
        fResponse = Convert.ToSingle(tmp)
        ' Indices 0 to 17 are accepted. An out-of-range, unparsable or non-numeric reply becomes
        ' index 11, which is assigned as a string and converted implicitly.
        If 0 <= fResponse And fResponse <= 17 Then
        Else
          fResponse = "11"
        End If
      Catch ex As Exception
        fResponse = "11"
      End Try

    Else
      fResponse = "11"
    End If
    ire = Convert.ToInt32(fResponse)
    tmpres = ResolutionCalib(ire)
    LbLResolution.Text = tmpres
    LbLResolutionCap.Text = "Resolution = " + tmpres

    If IsNumeric2(tmpres) Then
      gfCurResolution = Convert.ToSingle(tmpres)
      tmpresolution = gfCurResolution

      fStableDeltaWeightMin = gfCurResolution

      ' The format copies the resolution's decimals by replacing its last digit with 0: "0.05"
      ' becomes "0.00" and "0.5" becomes "0.0". Resolutions of 1 or more use "0".
      If tmpresolution < 1 Then
        sCurResolutionFormat = tmpres.Substring(0, tmpres.Length - 1) + "0"
      Else

        sCurResolutionFormat = "0"
      End If
      gsCurResolutionFormat = sCurResolutionFormat

      Dim tmptip As String
      tmptip = tip4DLED_WGT.Replace("XXXXX", tmpres)
      toolTip1.SetToolTip(DLED_WGT, tmptip)
    End If
    '--------------------------
  End Sub

  ''' <summary>
  ''' Disables Save, enables the text boxes and reads the WIM parameters. It then re-enables Save
  ''' according to Is_Default_Value.
  ''' </summary>
  Private Sub Read_Wim_Parameters()
    If Virtual_LCIC_Flag Then
    Else
    End If
    Do_mm_button_Enabled(btnSaveToBoard, 0)

    Do_txt_enabled(True)
    Do_mm_button_Enabled(btnSaveToBoard, 0)




    ' Is_Default_Value is checked before Read_New_Wim_Parameters runs, so the message reflects
    ' what earlier reads found.
    If Is_Default_Value Then
      lblErrMessage.Text = "Red parameters are set by default."
      lblErrMessage.Visible = True
    Else
    End If
    Read_New_Wim_Parameters()

    Do_mm_button_Enabled(btnSaveToBoard, Is_Default_Value)
  End Sub

  ''' <summary>
  ''' Reads one parameter by sending R_command, writes the parsed number into txtControl using
  ''' sResponseFormat, and returns the number text in sResponse. S_command is the matching write for
  ''' defaultValue: "R941" &amp; vbCr with default "5" gives "W941" &amp; vbCr &amp; "5" &amp; vbCr,
  ''' the same form the save routine sends.
  ''' </summary>
  Public Sub Read_LCIC_WIM(ByVal R_command As String, ByRef txtControl As system.Windows.Forms.Control, ByVal sResponseFormat As String, ByRef sResponse As String, ByVal defaultValue As String)

    Dim Normal_Response As String
    Dim i As Integer, jp As Integer, k2 As Integer, iE As Integer, ii As Integer
    Dim kR As Integer, iCow As Integer, iRes As Integer, iCowTry As Integer
    Dim tmp_Param_address As String
    Dim S_command As String


    S_command = "W" + R_command.Substring(1) + defaultValue + vbCr
    txtControl.BackColor = Color.White

    ' The address is the text between the leading command letter and the first CR.
    i = R_command.IndexOf(vbCr)
    If i >= 0 Then
      tmp_Param_address = R_command.Substring(1, i - 1)
    End If

    ' k2 is the length of the address echo at the start of the response: "941" gives 3, while
    ' addresses below 10 count as 1 character.
    If CInt(tmp_Param_address) >= 10 Then k2 = 2 : k2 = tmp_Param_address.Length Else k2 = 1

    Normal_Response = ""

    '--------------------------
    ii = 0
' Allows at most 10 passes, and each pass after the first calls DoStop before resending. The
' eleventh pass shows the diagnostic values and leaves the control's text unchanged.
Repeat_again:

    ii = ii + 1
    If ii > 10 Then
      MessageBox.Show("$$$1kR < k2 + 1  kR = " & kR & "  k2=" & k2 & "  iE=" & iE & " Response2=" & Normal_Response & " sResponse2=" & sResponse, "kR < k2 + 1", MessageBoxButtons.OK)
      Exit Sub
    End If

    If ii > 1 Then DoStop()

    sResponse = ""
    ' A failed exchange skips all parsing and jumps to the end, where only the enable rule is
    ' applied.
    If Get_Response_From_LCIC(R_command, 25 + k2, sResponse) = False Then
      GoTo Go_NExt
    End If

    i = sResponse.Length
    ' A reply containing -1.797693e+308 is treated as no stored value. The control turns yellow,
    ' shows defaultValue, and the default is written with S_command. When the password flag is
    ' set, save rights are requested first.
    If sResponse.IndexOf("-1.797693e+308") >= 0 Then
      txtControl.BackColor = Color.Yellow
      txtControl.Text = defaultValue
      If ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then
        ParamLockPW.FLag_TMP_Save_Board = True
        Get_Right_To_Save()
      End If

      Write_LCIC_WIM(S_command, txtControl, sResponseFormat, sResponse)
      Exit Sub
    End If

    If i < k2 Then
      MessageBox.Show("i<k2", "i<k2", MessageBoxButtons.OK)
      Exit Sub
    End If

    ' Take the reply "941" & vbCr & "5.000000e+00" & vbCr with k2 = 3. Its last CR is at index 16,
    ' so Normal_Response = Substring(4, 12) = "5.000000e+00". A reply with no CR after the echo is
    ' requested again.
    If sResponse.Substring(0, k2) = tmp_Param_address Then
      jp = sResponse.Length
      kR = sResponse.LastIndexOf(vbCr)
      If kR > 0 Then
        If kR < k2 + 1 Then
          GoTo Repeat_again
        End If
      Else
        GoTo Repeat_again
      End If
      Normal_Response = sResponse.Substring(k2 + 1, kR - 1 - k2)

      sResponse = sResponse.Substring(k2 + 1) 'delete Resonce code and Parameter address
      '-----------
      sResponse = Normal_Response
      ' The mantissa point must sit at index 1 or 2, as in "5." or "-5.", and an "e" must follow.
      ' Otherwise the reply is requested again. The point is replaced with DecSym so the
      ' conversion works in a culture that uses a comma for decimals.
      i = sResponse.IndexOf(".")
      If i > 0 Then
        Select Case i
          Case 1, 2
          Case Else
            GoTo Repeat_again
        End Select

        If DecSym <> "." Then

          sResponse = sResponse.Replace(".", DecSym)
        End If
      Else
        GoTo Repeat_again
      End If

      iE = sResponse.IndexOf("e")
      If iE < 0 Then
        GoTo Repeat_again
      End If

      jp = sResponse.Length

      Dim fMyNumber As Single
      Try
        If IsNumeric2(sResponse) Then
          fMyNumber = Convert.ToSingle(sResponse)
          txtControl.Text = fMyNumber.ToString(sResponseFormat)
        Else
          DoStop()

        End If
        ' This defaulting path writes defaultValue back only when it has no minus sign. A
        ' txtRS485address showing 0 is never written; it is left white with an empty Tag.
        If txtControl.BackColor.Equals(Color.Yellow) Then
          Do_defaultValue(txtControl, defaultValue)
          Try
            If txtControl.Name = "txtRS485address" Then
              If txtControl.Text = "0" Then
                txtControl.BackColor = Color.White
                txtRS485address.Tag = ""
                GoTo Go_NExt1
              End If
            End If
            If defaultValue.IndexOf("-") < 0 Then
              Write_LCIC_WIM(S_command, txtControl, sResponseFormat, sResponse)
              sResponse = defaultValue
            End If
          Catch ex As Exception

          End Try
Go_NExt1:
        Else
          txtControl.ForeColor = Color.Black
          txtControl.BackColor = Color.White
        End If
        Add_Step_Show_ProgrBar(2)
      Catch ex As Exception
        ' A parse failure also falls back to the default. The default is written to the board only
        ' when the reply begins with gsOriginalValue.
        Do_defaultValue(txtControl, defaultValue)
        Try
          If sResponse.IndexOf(gsOriginalValue) = 0 Then
            Write_LCIC_WIM(S_command, txtControl, sResponseFormat, sResponse)
            sResponse = defaultValue
          End If
        Catch ex2 As Exception
        End Try
      End Try
      ' The Tag records whether the value ended up defaulted ("Yellow") or was read normally
      ' ("White").
      If txtControl.BackColor.Equals(Color.Yellow) Then
        txtControl.Tag = "Yellow"
      Else
        txtControl.Tag = "White"
      End If
      GoTo Go_End
    End If

    ' This path handles a reply that does not start with the address echo: it pauses, pumps UI
    ' messages, and stops on a Cow-mode reply.
    Thread.Sleep(100)
    Application.DoEvents()
    iCow = sResponse.IndexOf("Cow")
    If iCow >= 0 Then
      MessageBox.Show("Controller is buzy in Cow-mode", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Exit Sub
    End If
    iCowTry = iCowTry + 1
    ' After 10 mismatched replies, it asks to leave Wim mode, then Cow mode. A result of 1 retries
    ' the read, 0 ends the program, and any other result reports a read error.
    If iCowTry >= 10 Then
      iRes = Exit_From_XXX_mode(sResponse, "Wim-mode")
      If iRes = 1 Then
        GoTo Repeat_again
      ElseIf iRes = 0 Then
        End
      Else

        iRes = Exit_From_XXX_mode(sResponse, "Cow-mode")
        If iRes = 1 Then
          GoTo Repeat_again
        ElseIf iRes = 0 Then
          End
        Else

        End If

      End If
      MessageBox.Show("Error reading", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Exit Sub
    End If

    GoTo Repeat_again

Go_NExt:
    iCow = iCow
Go_End:
    ' Unless reading with enabled controls is allowed, each path that ends here leaves the control
    ' disabled.
    If ParamLockPW.Flag_Read_Board_With_Disabled = False Then
      txtControl.Enabled = False
    End If

  End Sub

  ''' <summary>
  ''' Reopens the port for each exchange, sends CommandString and passes ResponseLength to
  ''' Read_Data_from_Board, trying up to 15 sends. Returns True for a non-empty reply to a non-R
  ''' command, for any reply with the no-value marker, or for an R reply whose final CR is exactly
  ''' four characters after the last "e", as in "e+00" &amp; vbCr. Otherwise it returns False after
  ''' the retries.
  ''' </summary>
  Public Function Get_Response_From_LCIC(ByVal CommandString As String, ByVal ResponseLength As Integer, ByRef ResponseString As String) As Boolean
    Dim k As Long

    Try

      ' Closing before opening resets any earlier session. If Open throws, the outer handler
      ' clears ResponseString and returns False.
      m_CommPort.Close()
      A2D_WGT_Flag = True
      m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
      k = 0
      Dim ii As Integer
      Dim i As Integer
      Dim ke As Integer
      Dim kp As Integer
      ii = 0
      i = 15
      Try
Repeat_GCard_Data:
        ii = ii + 1
        ' Odd passes send with Write_R_W and even passes write directly to the port.
        If ii Mod 2 = 0 Then
          m_CommPort.Write(CommandString)
        Else
          Write_R_W(CommandString)
        End If

        Try
          Read_Data_from_Board(ResponseLength, ResponseString)
          If ResponseString = "" Then
            If ii < i Then
              GoTo Repeat_GCard_Data
            Else
              Return False
            End If
          ElseIf ResponseString.IndexOf("-1.797693e+308") >= 0 Then
            Return True
          End If
          If CommandString.Substring(0, 1) = "R" Then
            kp = ResponseString.LastIndexOf(vbCr)
            ke = ResponseString.LastIndexOf("e")
            If kp <> ke + 4 Then
              If ii < i Then
                GoTo Repeat_GCard_Data
              Else
                Return False
              End If
            Else
              Return True
            End If

          Else
            Return True
          End If
        Catch ex As Exception

          ' Only the timeout message text leads to another attempt. After 15 timeouts DoStop runs
          ' and False is returned; any other read exception returns False at once.
          If ex.Message = "Read Error: Timeout error" Then
            If ii < i Then
              GoTo Repeat_GCard_Data
            Else
              DoStop()
            End If
          Else

          End If

        End Try
      Catch ex As Exception

      End Try

    Catch ex As Exception
      ResponseString = ""
      m_CommPort.Close()
    End Try
    Return False
  End Function

  Private Sub txtFilter1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter1.TextChanged
    Txt_box_Changed(sender, 2, 1000, iFilter1)

  End Sub
  ''' <summary>
  ''' Without a Handles clause, this runs only when attached with AddHandler.
  ''' </summary>
  Private Sub AdvancedLevel2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    MouseDown_True__Up_False_Flag = True

  End Sub
  ''' <summary>
  ''' Writes the cow threshold in, threshold out and sample rate through
  ''' If_fParam_is_New_Then_Save_to_Board. Each call pairs a text box with its cached board value
  ''' and its write command.
  ''' </summary>
  Private Sub SaveToBoard_COW_Parameters()

    If_fParam_is_New_Then_Save_to_Board(TxtThreshold_In, f_CowThreshold_In, cW_CowThreshold_In)
    If_fParam_is_New_Then_Save_to_Board(TxtThreshold_Out, f_CowThreshold_Out, cW_CowThreshold_Out)
    If_fParam_is_New_Then_Save_to_Board(txtSampleRate, f_CowSamplingRate, cW_CowSamplingRate)

  End Sub

End Class
