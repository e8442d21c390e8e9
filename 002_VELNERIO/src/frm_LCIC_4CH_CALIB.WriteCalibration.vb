' Finds the load-cell interface board's serial port, exchanges command and response strings with
' it, derives a calibration gain from zero and loaded A2D readings, and writes the resulting
' parameters to the board. LCIC_WIM_is_detected probes each checked port through IsPortAvailable
' and Is_LCIC_Port and stores the hit in m_LCICPort, which every later open uses.
' Test_A2D_Max_Load_Next sets Gain_Final and hands it to Is_A2D_out_of_range, which checks that
' the maximum load still fits within Delta_A2D_MaxLoad. Do_Calibration then pushes the form's
' shared old/new fields (gain, zero, resolution, unit, name) to the board, writing mostly only the
' values that changed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Class frm_LCIC_4CH_CALIB
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns "COM" and appends a detected-driver note to the caption when the serial-port driver
	''' file exists under the Windows System32\Drivers folder, otherwise "NONE"; on any exception it
	''' shows "Stop 1" and returns Nothing.
	''' </summary>
	Private Function GetLCIC_Driver_Type() As String
		Dim PathLen As Integer
		Dim Path1 As String
		Dim Path32 As String
		Dim A As Integer
		Try
			' Fills the buffer with 255 characters so the API has room to write the directory, and
			' PathLen tells it that size.
			For A = 1 To 255
				Path1 = Path1 & Chr(48)
			Next
			PathLen = Len(Path1)
			Call GetWindowsDirectory(Path1, PathLen)
			' The API result is null-terminated, so the text is cut at the first Chr(0); if none
			' is found A is 0, Left gets -1 and throws into the Catch.
			A = InStr(1, Path1, Chr(0))
			Path1 = VB.Left(Path1, A - 1)
			PathLen = Len(Path1)
			Path32 = Path1 & "\System32\Drivers\FTSER2K.SYS"
			Dim Path1D As String : Path1D = Path1 & "\System32\Drivers\FTD2XX.SYS"
			If System.IO.File.Exists(Path32) Then
				Detected_Driver = " (detected: VCP (Virtual COM Port) Driver)"
				Me.Text = Me.Text & Detected_Driver
				GetLCIC_Driver_Type = "COM"
				Exit Function
			End If
			GetLCIC_Driver_Type = "NONE"
		Catch ex As Exception
			sCurrentStopMessage = "Stop 1"
			MessageBox.Show(sCurrentStopMessage, "Critical error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Function
	''' <summary>
	''' Success means the port opened at 115200 8N1 with a 4096 buffer and closed again; any
	''' exception from Open or Close yields False. For a non-"COM" port type the serial number comes
	''' from the 0-based Serial_Number array, so port 3 uses Serial_Number(2).
	''' </summary>
	Public Function IsPortAvailable(ByVal ComPort As Integer) As Boolean
		Try
			If m_CommPort.sPortType = "COM" Then
				m_CommPort.Open(ComPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
			Else
				m_CommPort.SerialNumber = Serial_Number(ComPort - 1)
				m_CommPort.Open(ComPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
			End If
			m_CommPort.Close()
			IsPortAvailable = True
		Catch ex As Exception
			IsPortAvailable = False
		End Try
	End Function
	''' <summary>
	''' Only ports ticked in clstPorts are probed, as 1-based numbers. If several answer, the last
	''' one wins m_LCICPort; this method never resets m_IsLCICFound, so a True from an earlier call
	''' is returned even when no port answers now.
	''' </summary>
	Private Function LCIC_WIM_is_detected() As Boolean
		Dim Cur_Port As Integer

		For Cur_Port = 0 To RealMaxNumberOfPorts - 1
			If (clstPorts.GetItemChecked(Cur_Port)) Then
				If (IsPortAvailable(Cur_Port + 1)) Then
					If (Is_LCIC_Port(Cur_Port + 1)) Then
						m_IsLCICFound = True
						m_LCICPort = Cur_Port + 1
					Else

					End If

				End If
			End If
		Next
		Return m_IsLCICFound
	End Function

	''' <summary>
	''' Opens the detected port only for the duration of do_A2D_WGT and closes it on both success
	''' and failure.
	''' </summary>
	Private Sub SendHighSpeedCommand()
		Try
			m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
			do_A2D_WGT()
			m_CommPort.Close()

		Catch Ex As Exception
			m_CommPort.Close()
			MessageBox.Show(sUnable2communicate_with_LCIC)
		Finally

		End Try
	End Sub
	''' <summary>
	''' Reopens the port, then sends the command and reads ResponseLength characters up to 5 times.
	''' A non-empty reply returns True and leaves the port open; only the outer handler closes it.
	''' An empty reply or a read timeout on attempts 1–4 retries, the fifth empty reply returns
	''' False, and other errors are logged and end the loop with the default False.
	''' </summary>
	Public Function Get_Response_From_LCIC(ByVal CommandString As String, ByVal ResponseLength As Integer, ByRef ResponseString As String) As Boolean
		Dim start_time As Long
		Dim Iteration_Counter As Integer
		Dim s As Single

		Call Update_PW_Timeout()
		Try
			' Closing first makes the following Open work whether or not an earlier call left the
			' port open.
			m_CommPort.Close()

			A2D_WGT_Flag = True

			m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None,
								 COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
			start_time = 0

			Iteration_Counter = 0
			Try
				Do
					Iteration_Counter = Iteration_Counter + 1
					Call Write_R_W(CommandString)

					Try
						Read_Data_from_Board(ResponseLength, ResponseString)
						If (ResponseString = "") Then
							If (Iteration_Counter < 5) Then
								' Jumping to the label just before Loop starts the next pass, so
								' Iteration_Counter grows and the command is written again.
								GoTo LoopRestart_2
							End If
							Return False
						Else
							Return True
						End If

					Catch Ex2 As Exception
						' Retries depend on this exact message text from Read_Data_from_Board; any
						' other wording is logged and not retried.
						If Ex2.Message = "Read Error: Timeout error" Then
							If (Iteration_Counter < 5) Then
								GoTo LoopRestart_2
							Else
								Call App_To_ErrorLogFile("Sub: Get_Response_From_LCIC() If iAtt >=5 " & CStr(Iteration_Counter), 1)
							End If
						Else
							Call App_To_ErrorLogFile("Sub: Get_Response_From_LCIC() Ex0: " & Ex2.Message, 1)
						End If
					End Try
					' Reached only after a non-timeout read error or the fifth timeout, and the
					' function then returns its default False.
					Exit Do
LoopRestart_2:
				Loop

			Catch Ex1 As Exception
				Call App_To_ErrorLogFile("Sub: Get_Response_From_LCIC() Ex1: " & Ex1.Message, 1)
			End Try
		Catch Ex As Exception
			ResponseString = ""
			m_CommPort.Close()
			Call App_To_ErrorLogFile("Sub: Get_Response_From_LCIC() Ex2: " & Ex.Message, 1)
		End Try

	End Function

	''' <summary>
	''' Same five-attempt loop as Get_Response_From_LCIC, but the command goes straight to
	''' m_CommPort.Write, nothing is logged, and every failure path returns False.
	''' </summary>
	Public Function Get_Response_From_LCIC3(ByVal CommandString As String, ByVal ResponseLength As Integer, ByRef ResponseString As String) As Boolean
		Dim start_time As Long
		Dim Iteration_Counter As Integer
		Dim s As Single

		Try
			m_CommPort.Close()

			A2D_WGT_Flag = True

			m_CommPort.Open(m_LCICPort, 115200, 8, COMport_DirectUSB.DataParity.Parity_None,
								 COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
			start_time = 0

			Iteration_Counter = 0
			Try
				Do
					Iteration_Counter = Iteration_Counter + 1
					Call m_CommPort.Write(CommandString)

					Try
						Read_Data_from_Board(ResponseLength, ResponseString)
						If (ResponseString = "") Then
							If (Iteration_Counter < 5) Then
								GoTo LoopRestart_2
							End If
							Get_Response_From_LCIC3 = False
							Exit Function
						Else
							Get_Response_From_LCIC3 = True
							Exit Function
						End If
					Catch Ex2 As Exception
						If Ex2.Message = "Read Error: Timeout error" Then
							If (Iteration_Counter < 5) Then
								GoTo LoopRestart_2
							End If
						Else
						End If
					End Try
					Exit Do
LoopRestart_2:
				Loop
			Catch Ex1 As Exception
				Get_Response_From_LCIC3 = False
				Exit Function
			End Try
		Catch Ex As Exception
			ResponseString = ""
			m_CommPort.Close()
			Get_Response_From_LCIC3 = False
			Exit Function
		End Try
	End Function

	''' <summary>
	''' True shows the weight display controls and hides the stability comment; False does the
	''' reverse.
	''' </summary>
	Private Sub Do_Weight_visible_status(ByVal FT As Boolean)
		LbLWeight_C.Visible = FT
		DLED_Weight.Visible = FT
		LbLWeight.Visible = FT
		LbLUnitWgt.Visible = FT
		LbLStabilityComments.Visible = Not FT
	End Sub

	''' <summary>
	''' With the skip flag set, the existing gain is rescaled to the new resolution: dGain_old 0.5,
	''' old resolution 0.01, new 0.02 gives 0.25. Delta_ADCHZero_MaxLod then stays 0, so the weight
	''' shown by the range check is 0. Otherwise gain = specified weight / (new resolution ×
	''' (average reading − zero)): 1000 / (0.1 × 20000) = 0.5.
	''' </summary>
	Private Function Test_A2D_Max_Load_Next(ByVal Zero__A2D As Integer) As Boolean
		Dim Delta_ADCHZero_MaxLod As Single
		Dim Delta_W As Single
		Dim Virtual_Delta_W As Single

		If (fCurResolution_new <= 0) Then
		End If

		If (Weight_SkipTrue_NextFalse_Flag) Then
			Gain_Final = dGain_old * fCurResolution_old / fCurResolution_new
		Else
			Delta_ADCHZero_MaxLod = Convert.ToSingle(A2D_WGT_AVER - Zero__A2D)
			Resolution_PC = CSng(CbxResolution.Text)

			' A reading at or below zero means no load was detected, so Next is disabled and no
			' gain is computed.
			If (Delta_ADCHZero_MaxLod <= 0) Then
				LbLNext.Text = " "
				btnNext.Enabled = False
				Application.DoEvents()
				MessageBox.Show(cError_Still_Zero, cError_Still_Zero_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Do_current_protocoll("Sub Test_A2D_Max_Load_Next ->  MessageBox: " + cError_Still_Zero +
						 vbCrLf + "A2D_WGT_AVER = " + CStr(A2D_WGT_AVER))
				Return False
			End If

			' Gain is formatted to ten decimals, so Gain_Final holds the rounded value that will
			' later be written to the board.
			Gain_PC = (Convert.ToDouble(txtSpecifyWeight.Text) / (fCurResolution_new * Delta_ADCHZero_MaxLod)).ToString("0.0000000000")
			Gain_Final = CStr(Gain_PC)

			If (Is_A2D_out_of_range(Zero__A2D, Delta_ADCHZero_MaxLod)) Then
				If (Not Expected_Weight(A2D_WGT_AVER)) Then
					Return False
				End If
				If (btnNext.Enabled) Then
					btnNext.Focus()
				End If
				Return True
			End If
			' This branch returns before the Gain <= 0 check below, which therefore applies only
			' to the rescaled gain.
			Return False
		End If

		If (CDbl(Gain_Final) <= 0) Then
			MessageBox.Show("Gain <= 0 ", "Error ", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Do_current_protocoll("Sub Test_A2D_Max_Load_Next ->  MessageBox: Gain = 0")
			Return False
		End If

		Return Is_A2D_out_of_range(Zero__A2D, Delta_ADCHZero_MaxLod)
	End Function

	''' <summary>
	''' Returns True when the maximum load fits. Ratio is weight per A2D count. For ratio 0.05, max
	''' load 500 and zero 10000, the projected reading is 10000 + 10000 = 20000. If that exceeds
	''' Delta_A2D_MaxLoad, the largest reachable weight, (limit − zero) × ratio, is shown and Next
	''' is disabled. The Single delta passed in is rounded to Integer on entry.
	''' </summary>
	Private Function Is_A2D_out_of_range(ByVal Zero___A2D As Integer, ByVal Delta__A2D As Integer) As Boolean
		Dim A2D_Max_Load_virt As Integer
		Dim iResolutionCE As Integer
		Dim Ratio As Single
		Dim Delta_W As Single
		Dim Virtual_Delta_W As Single

		Ratio = CDbl(Gain_Final) * fCurResolution_new

		A2D_Max_Load_virt = CInt((CDbl(txtMaximumLoad.Text) / Ratio) + Zero___A2D)

		If (A2D_Max_Load_virt > Delta_A2D_MaxLoad) Then
			Delta_W = (Delta_A2D_MaxLoad - Zero___A2D) * Ratio
			MessageBox.Show(cA2D_out_of_range & CStr(Delta_W) & " " & Cbx_Unit.Text, cTitle_A2D_out_of_range, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Do_current_protocoll(
				 "Sub Is_A2D_out_of_range  ->  MessageBox: " & cA2D_out_of_range & CStr(Delta_W) & " " & Cbx_Unit.Text +
				 vbCrLf + "A2D_WGT_AVER = " + CStr(A2D_WGT_AVER) +
				 vbCrLf + "A2D_Max_Load_virt = " + CStr(A2D_Max_Load_virt))

			btnNext.Enabled = False
			Is_A2D_out_of_range = False
			Exit Function
		Else
			Virtual_Delta_W = (CDbl(Gain_Final) * fCurResolution_new * Delta__A2D)
			NewResolution_Index = Get_Resolution_Index(CSng(CbxResolution.Text))
			' When Overflow_Flag is set the label is left unchanged, but the result is still True.
			If (Not Overflow_Flag) Then
				LbLWeight.Text = Get_WeightInReosolutionFormat(CSng(Virtual_Delta_W), CByte(NewResolution_Index))
				Is_A2D_out_of_range = True
				Exit Function
			Else
				Is_A2D_out_of_range = True
				Exit Function
			End If
		End If
	End Function

	''' <summary>
	''' Runs the same range check with the gain passed in and the resolution in the combo box. If no
	''' average exists yet, the live DLED_A2D reading is used as the average.
	''' </summary>
	Private Function Show_Example_Weight(ByVal Gain_PC_w As Double) As Boolean
		Dim A2D_Max_Load_virt As Integer
		Dim iResolutionCE As Integer
		Dim Ratio As Single
		Dim Delta_W As Single
		Dim Virtual_Delta_W As Single
		Dim Delta_Zero_ADCH As Single

		If A2D_WGT_AVER = 0 Then A2D_WGT_AVER = CInt(DLED_A2D.Text)

		Delta_Zero_ADCH = Convert.ToSingle(A2D_WGT_AVER - Zero_A2D_Final)
		Resolution_PC = CSng(CbxResolution.Text)


		Ratio = CSng(Gain_PC_w * Resolution_PC)

		A2D_Max_Load_virt = CInt((CDbl(txtMaximumLoad.Text) / Ratio) + Zero_A2D_Final)

		If (A2D_Max_Load_virt > Delta_A2D_MaxLoad) Then
			Delta_W = (Delta_A2D_MaxLoad - Zero_A2D_Final) * Ratio
			Call Update_PW_Timeout()
			MessageBox.Show(cA2D_out_of_range & CStr(Delta_W) & " " & Cbx_Unit.Text, cTitle_A2D_out_of_range, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Call Update_PW_Timeout()
			Do_current_protocoll("Sub Show_Example_Weight   ->  MessageBox: " & cA2D_out_of_range & CStr(Delta_W) & " " & Cbx_Unit.Text)
			Return False
		End If

		' The shown weight comes from the live reading, Gain_Final and fCurResolution_new; the
		' value computed from Gain_PC_w on the line below is overwritten.
		Delta_Zero_ADCH = CSng(CDbl(DLED_A2D.Text) - Zero_A2D_Final)
		Virtual_Delta_W = CSng(Gain_PC_w * Resolution_PC * Delta_Zero_ADCH)
		Virtual_Delta_W = CSng(CDbl(Gain_Final) * fCurResolution_new * Delta_Zero_ADCH)

		' At step 5 the formatted weight is also kept in Virtual_Weight.
		If (CurStep = 5) Then
			Virtual_Weight = Get_WeightInReosolutionFormat(CSng(Virtual_Delta_W), CByte(NewResolution_Index))
		End If
		If (Not Overflow_Flag) Then
			LbLWeight.Text = Get_WeightInReosolutionFormat(CSng(Virtual_Delta_W), CByte(NewResolution_Index))
			Show_Example_Weight = True
			Exit Function
		Else
			Show_Example_Weight = False
			Exit Function
		End If
	End Function

	''' <summary>
	''' The steps run in a fixed order. A register-0 write checks that the board accepts writes, the
	''' parameters follow, and then register 0 is cleared, register 22 is set and "S" is sent. Most
	''' parameters are written only when the old and new values differ; otherwise the progress bar
	''' is advanced so its count stays the same.
	''' </summary>
	Private Sub Do_Calibration(ByVal CalibrationType As Integer, ByVal Progress_Bar1 As ProgressBar)
		' Performs all key steps during calibration process
		Dim Percents_Done As Single
		Dim Min_Zero_A2D As Integer
		Dim Max_Zero_A2D As Integer
		Dim Min_Zero_Weight As Double
		Dim Max_Zero_Weight As Double
		Dim Winm_index As Integer
		Dim Resol_index As Integer
		Dim cur_combined_index As Integer
		Dim AddrCHgain As String
		Dim sTmp_Calibration_Number As String
		Dim sTmpVar40Char As String

		Percents_Done = 0 ' 0% 
		Percents_Done = 1
		sTmp_Calibration_Number = CStr(Convert.ToInt32(LbLCounterD.Text) + 1)

		Try
			btnLibrary.Enabled = False
			Progress_Bar1.Visible = True

			Dim sCurrentUnitSetPoint_Old As String
			Dim csTmpRes As String
			Call Write_LCIC_WIM_6("W0" + vbCr + "43605" + vbCr, "0", LBLWork, "000000", sTmpVar40Char, Progress_Bar1)
			sCurrentUnitSetPoint_Old = LBLWork.Text
			' The label text read back from R0 must match the text left by the W0 write; a
			' mismatch means writes are not taking effect, so the application ends.
			Call Read_LCIC_WIM3("R0" + vbCr, "0", LBLWork, "0", csTmpRes)
			csTmpRes = LBLWork.Text
			Percents_Done = 2 '2%
			If (csTmpRes <> sCurrentUnitSetPoint_Old) Then
				Call Update_PW_Timeout()
				MessageBox.Show("Can't write to DRAMEZA", cAttention, MessageBoxButtons.OK)
				Call Update_PW_Timeout()
				Call Do_End_Application()
			End If

			'------------ 1 -----------
			Dim AddrCH8Gain As String
			If fcbxCurLoadCellmV_V_old <> fcbxCurLoadCellmV_V_new Then
				AddrCH8Gain = getWAddr(1)
				Call Write_LCIC_WIM_6(AddrCH8Gain + fcbxCurLoadCellmV_V_new.ToString("0") + vbCr, CStr(getiAddr(1)), CbxLoadCellmV_V, "0", sTmpVar40Char, Progress_Bar1)
			Else
				Call Show_ProgressBar(Progress_Bar1)
			End If
			Percents_Done = 31 '31%
			If CalibrationType = 1 Then
				Get_Int32_Array_From_Clib_Name(txtCalib_Name.Text)
			Else
				Get_Int32_Array_From_Clib_Name(Lib_Calib_Form.txtCalib_Name.Text)
			End If

			Percents_Done = 41 '41%
			'------------ 2 -----------
			If sCur_Calib_Name_old <> sCur_Calib_Name_New Then
				Dim A As Integer = 0
				' Name characters are written one per consecutive address until a zero entry, and
				' the following write stores that zero too, so the board sees the terminator.
				While (iCalib_Name(A, giCurChan) <> 0)
					Call Write_LCIC_WIM_6(iCalib_NameW(A, giCurChan) + iCalib_Name(A, giCurChan).ToString("0") + vbCr, CStr(iNameAddr(giCurChan) + A), LBLWork, "0", sTmpVar40Char, Progress_Bar1)
					A = A + 1
				End While

				Call Write_LCIC_WIM_6(iCalib_NameW(A, giCurChan) + iCalib_Name(A, giCurChan).ToString("0") + vbCr, CStr(iNameAddr(giCurChan) + A), LBLWork, "0", sTmpVar40Char, Progress_Bar1)
			End If

			Percents_Done = 61 '61%
			'------------ 3 -----------
			If sCur_Unit_old <> sCur_Unit_new Then
				Call Write_LCIC_WIM_6(sW2_Unit_CH(giCurChan) + Cbx_Unit.Items.IndexOf(sCur_Unit_new).ToString + vbCr, "2", LBLWork, "0", sTmpVar40Char, Progress_Bar1)
			Else
				' The unit is also rewritten when the board still holds its default for parameter
				' 2, even if the form value did not change.
				If Board_Param_Is_Default(2) Then
					Call Write_LCIC_WIM_6(sW2_Unit_CH(giCurChan) + Cbx_Unit.Items.IndexOf(sCur_Unit_new).ToString + vbCr, "2", LBLWork, "0", sTmpVar40Char, Progress_Bar1)
				End If
			End If
			Percents_Done = 71 '71%
			'------------ 3 -----------
			If fCurLoadCellsCapacity_old <> fCurLoadCellsCapacity_new Then
				Call Write_LCIC_WIM_6(sW3_TotalLoadCellCap_CH(giCurChan) + fCurLoadCellsCapacity_new.ToString("0.0000") + vbCr, sA3_TotalLoadCellCap_CH(giCurChan), txtLoadCellsCapacity, "0.00", sTmpVar40Char, Progress_Bar1)
			Else
				Show_ProgressBar(Progress_Bar1)
			End If
			Percents_Done = 81 '81%
			'------------ 5 -----------
			If fCurResolution_old <> fCurResolution_new Then
				Resol_index = Get_Resolution_Index(fCurResolution_new)
				Call Write_LCIC_WIM_6(sW5_Resolution_CH(giCurChan) + CStr(Get_Resolution_Index(fCurResolution_new)) + vbCr, sA5_Resolution_CH(giCurChan), LBLWork, "00", sTmpVar40Char, Progress_Bar1)
				Dim CurResolution_Multiplier As Single
				' With non-linear scaling, table gains are rescaled by old/new resolution, the
				' same factor used when the weight step is skipped.
				CurResolution_Multiplier = fCurResolution_old / fCurResolution_new
				If Flag_AppLSupports_NonLinearScale Then
					Try
						Update_NLSA_Gains_in_Table(CurResolution_Multiplier)
					Catch ex As Exception
						Stop
					End Try
				End If
			Else
				If Board_Param_Is_Default(5) Then
					Call Write_LCIC_WIM_6(sW5_Resolution_CH(giCurChan) + CStr(Get_Resolution_Index(fCurResolution_new)) + vbCr, sA5_Resolution_CH(giCurChan), LBLWork, "00", sTmpVar40Char, Progress_Bar1)
				End If
			End If

			Percents_Done = 91 '91%
			'------------ 6 -----------
			Winm_index = Cbx_Unit.Items.IndexOf(sCur_Unit_new)
			Resol_index = Get_Resolution_Index(fCurResolution_new)
			' Packs unit index and resolution index into one value: unit 2 and resolution index 3
			' give 203.
			cur_combined_index = Winm_index * 100 + Resol_index
			Call Write_LCIC_WIM_6("W363" + vbCr + CStr(cur_combined_index) + vbCr, "363", LBLWork, "0", sTmpVar40Char, Progress_Bar1)

			If (fCurMaximumLoad_old <> fCurMaximumLoad_new) Then
				Call Write_LCIC_WIM_6(sW4_MaximumLoad_CH(giCurChan) + fCurMaximumLoad_new.ToString("0.0000") + vbCr, sA4_MaximumLoad_CH(giCurChan), LBLWork, "0.0000", sTmpVar40Char, Progress_Bar1)
				' After a maximum-load change the zero table is cut back to the lines before
				' First_Bad_Line.
				If (First_Bad_Line > 0) Then
					Call DoZeroTableSize(First_Bad_Line - 1)
				End If
			Else
				Call Show_ProgressBar(Progress_Bar1)
			End If

			Dim MAX_Zero_W, MIN_Zero_W As Single
			' Default zero limits are derived from the resolution. At 0.05 the zero maximum is
			' 1.0000, the zero minimum is its negative, −1, and the threshold is 100 × 0.05 =
			' 5.0000.
			If (ZeroMiniMaxStatus = MAP_Zero.DefaultValue) Then
				MAX_Zero_W = CSng(20 * fCurResolution_new)
				MIN_Zero_W = CSng(100 * fCurResolution_new)
				Call Write_LCIC_WIM_6(sW49_ZeroMax_CH(giCurChan) + MAX_Zero_W.ToString("0.0000") + vbCr, sA49_ZeroMax_CH(giCurChan), LBLWork, "0.0000", sTmpVar40Char, Progress_Bar1)
				Call Write_LCIC_WIM_6(sW48_ZeroMin_CH(giCurChan) + CStr(-CDbl(MAX_Zero_W.ToString("0.0000"))) + vbCr, sA48_ZeroMin_CH(giCurChan), LBLWork, "0.0000", sTmpVar40Char, Progress_Bar1)
				Call Write_LCIC_WIM_6(sW42_Threshold_CH(giCurChan) + MIN_Zero_W.ToString("0.0000") + vbCr, sA42_Threshold_CH(giCurChan), LBLWork, "0.0000", sTmpVar40Char, Progress_Bar1)
			End If

			Percents_Done = 101 '101%

			'------------ 7 -----------
			If (CalibrationType = 1) Then
				' With the zero step skipped, the zero from LbLZeroA2D_LC is kept; otherwise the
				' newly measured zero is used. Library calibrations take Library_Zero_A2D.
				If (Zero_SkipTrue_NextFalse_Flag) Then
					Zero_A2D_Final = CInt(LbLZeroA2D_LC.Text)
				Else
					Zero_A2D_Final = CInt(LbLZeroZeroA2D.Text)
				End If
			Else
				Zero_A2D_Final = Library_Zero_A2D
			End If

			Percents_Done = 111 '111%

			'------------ 7 -----------
			iZeroA2D_new = Zero_A2D_Final

			If (iZeroA2D_Old <> iZeroA2D_new) Then
				Call Write_LCIC_WIM_4(sW6_Zero_A2D_CH(giCurChan), Zero_A2D_Final.ToString + vbCr, "00000000", sTmpVar40Char)
				If Flag_AppLSupports_NonLinearScale Then
					If CalibrationType = 1 Then
						Try
							' Shifts the non-linear table's A2D points by old minus new zero so
							' they stay relative to the new zero.
							Update_NLSA_A2Dpoints_in_Table(iZeroA2D_Old - iZeroA2D_new)
						Catch ex As Exception
							Stop
						End Try
					End If
				End If
			Else
				Call Show_ProgressBar(Progress_Bar1)
			End If
			Percents_Done = 121 '121%

			'------------ 8 -----------

			'UPD_25022022
			If (CalibrationType = 1) Then
				If (Weight_SkipTrue_NextFalse_Flag) Then
					Gain_Final = CStr((Convert.ToDouble(Gain_Final)).ToString("0.0000000000"))
				Else
					Gain_Final = CStr((Convert.ToDouble(Gain_Final)).ToString("0.0000000000"))
				End If
			Else
				Gain_Final = CStr((Convert.ToDouble(Library_Gain)).ToString("0.0000000000"))
			End If

			dGain_new = CDbl(Gain_Final)
			Percents_Done = 131 '131%

			'------------ 8 -----------

			If (Math.Abs(Math.Abs(dGain_old) - Math.Abs(dGain_new)) > fMinDeltaGain) Then
				Call Write_LCIC_WIM_6(sW7_Gain_CH(giCurChan) + Gain_Final + vbCr, sA7_Gain_CH(giCurChan), LBLWork, "0.0000000000", sTmpVar40Char, Progress_Bar1)
			Else
				Call Show_ProgressBar(Progress_Bar1)
			End If
			Percents_Done = 141 '141%

			'------------ 9 -----------
			If (txtCalibCounter.Visible) Then
				' A numeric value typed into the visible counter field replaces the default of the
				' displayed counter plus one.
				If IsNumeric2(txtCalibCounter.Text) Then sTmp_Calibration_Number = CStr(Convert.ToInt32(txtCalibCounter.Text))
			End If
			Call Write_LCIC_WIM_6(sW9_CalibNumber_CH(giCurChan) + sTmp_Calibration_Number + vbCr, sA9_CalibNumber_CH(giCurChan), LbLCounterD, "000000", sTmpVar40Char, ProgressBar1)
			SimNext_calib_counter = CInt(sTmp_Calibration_Number)
			Call Write_LCIC_WIM_6(sW8_Date_CH(giCurChan) + fNew_Date_calib.ToString("000000") + vbCr, sA8_Date_CH(giCurChan), LBLWork, "000000", sTmpVar40Char, Progress_Bar1)
			AddrCH8Gain = sW11_Time_CH(giCurChan)
			Call Write_LCIC_WIM_6(AddrCH8Gain + fNew_Time_calib.ToString("0000") + vbCr, sA11_Time_CH(giCurChan), LBLWork, "000000", sTmpVar40Char, Progress_Bar1)
			' Sets register 0 back to 0 after the parameter writes, as the error handler also
			' does.
			Call Write_LCIC_WIM_6("W0" + vbCr + "0" + vbCr, "0", LBLWork, "000000", sTmpVar40Char, Progress_Bar1)

			Percents_Done = 151 '151%

			If (ChkSIM_CALIB.Visible) Then
				If (ChkSIM_CALIB.Checked) Then
					Progress_Bar1.Value = 10
					Call Do_CALIB_SIM(Progress_Bar1)
				End If
			End If

			If (CalibrationType = 1) Then
			End If

			Percents_Done = 161 '161%

			' Fast digital calibration runs its two parts around replacing Gain_Final and
			' Zero_A2D_Final from the text values, then writes 22 to register 22; otherwise
			' register 22 gets ciFlag_StartZeroNLSAStatus.
			If ChkFast_digital_calibration.Checked Then
				Call Do_CALIBEASY_Part1of2()
				If (CalibrationType = 1) Then
					Gain_Final = txtGAIN_Text
					Zero_A2D_Final = txtZERO_A2D_REAL_Text
				End If
				Call Do_CALIBEASY_Part2of2()
				Call Write_LCIC_WIM_6("W" + "22" + vbCr + CStr(22) + vbCrLf, "22", LBLWork, "0", sTmpVar40Char, Progress_Bar1)
			Else
				Call Write_LCIC_WIM_6("W" + "22" + vbCr + CStr(ciFlag_StartZeroNLSAStatus) + vbCrLf, "22", LBLWork, "0", sTmpVar40Char, Progress_Bar1)
			End If

			Call Do_High_Speed_LCIC_WIM_Command("S", sTmpVar40Char)

			' The 200 delay follows the "S" command, before the form is returned to its idle state
			' and the original caption restored.
			Call Delay(200)
			LbLWeight.Visible = False
			Me.Text = gCaption_origin 'Calibration
			btnLibrary.Enabled = True
			Call Do_txt_enabled(True)
			Flag_User_Clicked_save_Lib = False
			Progress_Bar1.Visible = False
		Catch ex As Exception
			' Register 0 is set back to 0 and Try_Save_To_Bord reports the failure.
			btnLibrary.Enabled = True
			Call Write_LCIC_WIM_6("W0" + vbCr + "0" + vbCr, "0", LBLWork, "000000", sTmpVar40Char, Progress_Bar1)
			Throw
		End Try

	End Sub

End Class
