' Restores a load-cell controller to factory-style defaults and supports the settings form around
' that job. Set_To_Defaut_Parameters picks a routine by gsSelsCard_version, and each card routine
' builds on shared groups (communication, auto-zero, setpoints, internal). Each group sends
' "W<address>", carriage return, value, carriage return through Write_LCIC_WIM4, then the routine
' adds its own card-specific addresses and re-reads what it wrote. Many defaults are fractions of
' fMaximumLoad or multiples of gfCurResolution, so those two must already match the connected
' board. The file also holds the fast-mode serial exit, weight-limit ranges,
' speed-correction-factor input checks and the baud-rate/recovery-timeout toggle.
Imports NineRays.Win.Widgets
Imports SDMan
Imports System.Net.Sockets
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.VisualStyles
Imports Microsoft.Win32
Imports LanroBex


Partial Public Class FrmTORLATOS
	Inherits System.Windows.Forms.Form




	''' <summary>
	''' Sends "x" over m_CommPort and reads the reply. Returns True only when a reply shorter than
	''' 25 bytes arrives. No bytes or a caught exception gives False. Five full 25-byte reads in a
	''' row end the application.
	''' </summary>
	Function Exit_from_Fast_mode() As Boolean
		Dim iReadbytes As Integer
		Dim s_Answer As String
		Exit_from_Fast_mode = False
		iReadbytes = 0
		Dim Times_executing_Do_Loop As Integer = 0

		s_Answer = ""
		Do
			'initialize PLC scan
			m_CommPort.WriteCOM("x")

			' Gives the controller cN11_Time to answer before ReadCOM is asked for up to 25 bytes.
			Delay(cN11_Time)
			Try
				'Workaround: Read  data from the controller.
				iReadbytes = m_CommPort.ReadCOM(25)
				' if iReadbytes> 1 we received answer string from controller
				' 25 bytes - max string length expected in this case
				If iReadbytes > 0 Then
					' Keeps whatever text the port collected. The result only depends on the byte
					' count.
					s_Answer = m_CommPort.InputStreamString
					' we got only part of the answer string
					If iReadbytes = 25 Then
						' A full 25-byte read means the reply may be truncated. The counter runs 1
						' to 4 with a 22 ms pause and a new "x" each time. On the fifth full read
						' the user is warned instead.
						Times_executing_Do_Loop += 1
						If Times_executing_Do_Loop < 5 Then
							Delay(22)
							Continue Do
						Else
							Dim s2 As String = ""
							s2 += vbLf + vbCr + "Communication problem with the controller."
							s2 += vbLf + vbCr + "Please click 'OK' to terminate the application,"
							s2 += vbLf + vbCr + "then reset the controller and run the application again."
							' The message is modal, so Do_End_Application runs only after the user
							' clicks OK.
							MessageBox.Show(s2, CommonMessages.cAttention, MessageBoxButtons.OK)
							Do_End_Application()
						End If
					Else
						' A partial buffer (1 to 24 bytes) counts as a complete reply, so fast
						' mode is taken as exited.
						Exit_from_Fast_mode = True
					End If
				End If

			Catch ex As Exception
				' Read errors are only logged. The function then falls to Exit Do and returns
				' False.
				Add_to_LogFile("Func: Exit_from_Fast_mode(); ex.msg: " & ex.Message)
			End Try
			' Continue Do is the only way back to the top. Every other path reaches this Exit Do,
			' so there are at most five passes.
			Exit Do
		Loop

	End Function

	''' <summary>
	''' Derives the allowed input ranges from fMaximumLoad. For example, with fMaximumLoad = 1000,
	''' setpoint and tare maxima are 1000. Auto-zero min spans -600..0, auto-zero max spans 0..600,
	''' and threshold spans 0..600. Min and max weight both span -1000..1000, and max zero shift
	''' spans 0..1000. Call it again whenever fMaximumLoad changes.
	''' </summary>
	Sub Init_Max_weights_limit2()
		f_Setpoint1_Max = fMaximumLoad
		f_Setpoint2_Max = fMaximumLoad
		f_Setpoint3_Max = fMaximumLoad

		f_TareHiLimit_Max = fMaximumLoad
		f_TareLoLimit_Max = fMaximumLoad

		' The two auto-zero bounds sit on opposite sides of zero, each reaching 60% of the maximum
		' load.
		f_AutoZeroMin_Min = -0.6 * fMaximumLoad
		f_AutoZeroMin_Max = 0

		f_AutoZeroMax_Min = 0
		f_AutoZeroMax_Max = 0.6 * fMaximumLoad

		f_Threshold_Min = 0
		f_Threshold_Max = 0.6 * fMaximumLoad

		f_MaxWeight_min = -fMaximumLoad
		f_MaxWeight_max = fMaximumLoad

		f_MinWeight_min = -fMaximumLoad
		f_MinWeight_max = fMaximumLoad

		fMaxZeroShift_Max = fMaximumLoad
		fMaxZeroShift_Min = 0

    End Sub

	''' <summary>
	''' Menu entry for restoring defaults. The real work is in Menu_SetToDefaultParameters.
	''' </summary>
	Private Sub MenuSetToDefaultParameters_Click(ByVal sender As Object, _
										   ByVal e As System.EventArgs) Handles MenuSetToDefaultParameters.Click
		' Ignores the click while Flag_Do_DefaultParam is set.
		If Flag_Do_DefaultParam Then Exit Sub

		Menu_SetToDefaultParameters()

	End Sub

    ''' <summary>
    ''' Writes every default for the current card type, then resets the board and reads the values
    ''' back. The form is disabled for the whole sequence so the user cannot edit fields mid-write.
    ''' It is re-enabled at the end.
    ''' </summary>
    Sub Set_To_Defaut_Parameters()
        Dim sAnswer As String
		Me.Enabled = False

		' Filters are saved here for every card except the WIM version-3 card. That card's routine
		' calls Save_Defualt_Filters_Parameters itself, so skipping it here avoids a second write.
		If gsSelsCard_version <> gc3WIM_Card_version3 Then Save_Defualt_Filters_Parameters()

        ' Versions 2, 6, 7 and "8" have empty cases and get only the filter defaults above. VB
        ' cases do not fall through, so "8" does not reach the FLW routine that "9" calls.
        Select Case gsSelsCard_version
            Case gc1FILL_Card_version1
                Save_Default_FILL_Parameters()
            Case gc2COW_Card_version2
            Case gc3WIM_Card_version3
                Save_Default_WIM_Parameters()
            Case gc4CATCH_Card_version4
                Save_Default_CAW_Parameters()
            Case gc5CHECK_Card_version5
                Save_Default_CHW_Parameters()
            Case gc6CATCH_Card_version6
            Case gc7SORT_Card_version7
            Case "8"
            Case "9"
                Save_Default_FLW_Parameters()
        End Select

		' The reset and verification run only when the save routines left
		' Total_Default_Parameters_Size above zero.
		If Total_Default_Parameters_Size > 0 Then
			ProgressBar1.Value = ProgressBar1.Maximum
			Delay(500)
			Delay(500)
			ProgressBar1.Visible = False

            ' The board is reset at the baud rate in use now (iBaudRateCur).
            ' Save_Default_Communication_Parameters writes 115200 to W115, and that value is
            ' applied later through the menu.
            Do_Board_Reset(iBaudRateCur)

            ' The counter is cleared before reading back. After a 1111 ms settle,
            ' Read_Param_from_Board refreshes the form from the board.
            Save_Default_Parameters_Counter = 0
            Me.lblErrMessage.Text = "Verifying..."
            Delay(1111)
            Read_Param_from_Board()

			' A quick "x" round-trip shows link health. Yellow means the command failed, blue
			' means it succeeded.
			If Not Do_High_Speed_LCIC_WIM_Command("x", sAnswer) Then
				LbLBaudRate.BackColor = Color.Yellow
			Else
				LbLBaudRate.BackColor = Color.Blue
			End If
			LbLBaudRate.Refresh()
            Delay(1000)
            ' Flag_Default_baudrate is set only for this call. Check_menu_Baudrate can then tell a
            ' default-restore switch to 115200 apart from a user's menu choice.
            Flag_Default_baudrate = True
            Check_menu_Baudrate(MenuBR115200)
            Flag_Default_baudrate = False

            Flag_Default_paparm_Operation_completed_successfully = True
        End If
        ' Reached on every path that returns normally, including when nothing was saved.
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes the four auto-zero defaults through getWAddr addresses 47, 49, 48 and 50. The two
    ''' computed values are Single results stored in String variables, so VB converts them with
    ''' default formatting.
    ''' </summary>
    Sub Save_Default_AUTO_ZERO_Parameters()
		' Both values scale with gfCurResolution. For example, with gfCurResolution = 10 the gross
		' limit minimum becomes -200.
		Dim fAutoZero_Max_Start_Timeout_ms As String = cMax_Start_WgtAuto_Timeout_ms * gfCurResolution
		Dim fAutoZero_Gross_Limit_Min As String = (-20.0F) * gfCurResolution
		Dim sAnswer As String

		' AutoZeroOnStartUp
		Write_LCIC_WIM4(getWAddr(47) + "1" & vbCr, LBLWork, "0", sAnswer)
		' Max time interval for auto-zero start - < time out
		Write_LCIC_WIM4(getWAddr(49) + fAutoZero_Max_Start_Timeout_ms & vbCr, LBLWork, gsCurResolutionFormat, sAnswer)
		' minimum value for the gross load above which automatic zero is allowed to be applied
		Write_LCIC_WIM4(getWAddr(48) + fAutoZero_Gross_Limit_Min & vbCr, LBLWork, gsCurResolutionFormat, sAnswer)
		'' The maximum amount of time that the net weight must
		''  remain within the Zero boundaries before Autozero automatically
		''  occurs (in seconds)
		Write_LCIC_WIM4(getWAddr(50) + "5" & vbCr, LBLWork, "0", sAnswer)		 ' default value = 5 sec
	End Sub

	''' <summary>
	''' Zeroes the setpoint pairs, then the two tare limits.
	''' </summary>
	Sub Save_Default_Setpoints_Parameters()
		Dim I As Integer = 1
		Dim sAnswer As String
		Dim sWrite_LCIC_WIM4 As String
		Do While I <= 4
			sWrite_LCIC_WIM4 = "W10" & I & vbCr & "0" & vbCr
			Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
			sWrite_LCIC_WIM4 = "W11" & I & vbCr & "0" & vbCr
			Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
			I = I + 1
		Loop
		' Any open SetpointForm is hidden and closed after its values have been zeroed on the
		' controller.
		If SetpointForm IsNot Nothing Then
			SetpointForm.Hide()
			SetpointForm.Close()
		End If


		' Tare Lo Limit
		sWrite_LCIC_WIM4 = "W116" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' Tare Hi Limit
		sWrite_LCIC_WIM4 = "W121" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
	End Sub

	''' <summary>
	''' Writes the shared timeout and enable defaults in the W297..W329 block. Some addresses are
	''' flagged in bReadAfterSave_Flag so Read_More_Params fetches them back.
	''' </summary>
	Sub Save_Default_Internal_Parameters()
		Dim i As Integer
		Dim sAnswer As String
		Dim sValue As String = "0"
		Dim sWrite_LCIC_WIM4 As String

		sValue = 3 * 2 ^ 18
		' Set Blocale_Number_Setpoint_Max = 7, Relay mask = 2^NewPNo

		' Enable access to the controller
		sWrite_LCIC_WIM4 = "W299" & vbCr & "0" & vbCr  'default value
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		' Setpoint display pause - lock overfill after setpoint output for a defind number of seconds
		sWrite_LCIC_WIM4 = "W298" & vbCr & "0" & vbCr  'default value
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		' OverfillToleranceTimeout
		sWrite_LCIC_WIM4 = "W297" & vbCr & "1" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)


		' TareTimeout
		sWrite_LCIC_WIM4 = "W302" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		' ZeroTimeout
		sWrite_LCIC_WIM4 = "W303" & vbCr & "500" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' Zero_Gross_Maximum_Enabled
		sWrite_LCIC_WIM4 = "W304" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		' ApproachTimeout
		sWrite_LCIC_WIM4 = "W305" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' ApproachTimeout_2
		sWrite_LCIC_WIM4 = "W323" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		' SettleTimeout
		sWrite_LCIC_WIM4 = "W306" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)


		' DispenseTimeout
		sWrite_LCIC_WIM4 = "W307" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)


		' AutoZeroOnDispenseEnable
		sWrite_LCIC_WIM4 = "W308" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)


		' TargetPrecisionTimeout
		sWrite_LCIC_WIM4 = "W310" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)


		' Auto zero operation lock timeout
		sWrite_LCIC_WIM4 = "W312" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)


		' OverfillTolerance
		sWrite_LCIC_WIM4 = "W314" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		sWrite_LCIC_WIM4 = "W317" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		' Flags mark which addresses must be read back. They are set before Read_More_Params
		' below, which comes after all of them.
		bReadAfterSave_Flag(cA_Input3xStatus) = 1

		' Auto_zero_start_Timeout
		sWrite_LCIC_WIM4 = "W322" & vbCr & "170" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		bReadAfterSave_Flag(322) = 1

		' Zero_Gross_Minimum_Enabled
		sWrite_LCIC_WIM4 = "W323" & vbCr & "20" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		bReadAfterSave_Flag(323) = 1

		' Calibration lock overfill after setpoint output for a defind number of seconds
		sWrite_LCIC_WIM4 = "W327" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		sWrite_LCIC_WIM4 = "W328" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' Allow manual change by MZ and ML to change any time z_low, MZ_high ML
		sWrite_LCIC_WIM4 = "W329" & vbCr & "170" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		bReadAfterSave_Flag(cA_AllowByMZ_ChangeAZLimits) = 1
		bReadAfterSave_Flag(cA_AllowChangeAZ_Limits) = 1

		' Read-back happens here, before the last write. W130 is therefore not covered by this
		' read.
		Read_More_Params()

		' Sent after the read-back, so it is the last command this routine issues.
		sWrite_LCIC_WIM4 = "W130" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)


	End Sub 'Save_Default_Internal_Parameters

	''' <summary>
	''' Writes the extra 4-channel defaults (W364..W371). The same "R356" / "2" command is sent
	''' through the write helper both before and after them.
	''' </summary>
	Sub Save_Default_New_4CH_Parameters()
		Dim sWrite_LCIC_WIM4 As String
		Dim sAnswer As String
		' Uses the same framing as the W commands, but with an R prefix.
		sWrite_LCIC_WIM4 = "R356" & vbCr & "2" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		' RS232_ResponseTimeout
		sWrite_LCIC_WIM4 = "W364" & vbCr & "170" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		' Set kg scale
		sWrite_LCIC_WIM4 = "W365" & vbCr & "1" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' OnOffWIM_maxlimit
		sWrite_LCIC_WIM4 = "W367" & vbCr & "10000" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' MaxWimWait_Timeout
		sWrite_LCIC_WIM4 = "W368" & vbCr & "10" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' Set_100_percent_of_full_charge
		sWrite_LCIC_WIM4 = "W369" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' FineSpeed_correction_factor
		sWrite_LCIC_WIM4 = "W371" & vbCr & "0" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		sWrite_LCIC_WIM4 = "R356" & vbCr & "2" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

	End Sub
	''' <summary>
	''' Shared by the WIM, FILL, CAW and CHW routines, so changes here affect every one of those
	''' cards.
	''' </summary>
	Sub Save_Default_Communication_Parameters()
		Dim i As Integer
		Dim sAnswer As String
		Dim sValue As String = "0"
		Dim sWrite_LCIC_WIM4 As String
		' SOHorUS_DelimeterMode
		sWrite_LCIC_WIM4 = "W301" & vbCr & "0" & vbCr ' in all new parts was set to 1 - use USAscii
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' Delimiter
		sWrite_LCIC_WIM4 = "W311" & vbCr & "1111" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' RS232_BaudRates
		sWrite_LCIC_WIM4 = "W115" & vbCr & "115200" & vbCr
		' 115200 matches the MenuBR115200 entry that Set_To_Defaut_Parameters checks after the
		' board reset.
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		' RS232_MeasureTimeout
		sWrite_LCIC_WIM4 = "W321" & vbCr & "100" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)


	End Sub

	''' <summary>
	''' Full default set for the WIM card. It runs the shared groups first, then the filter, dynamic
	''' and static groups, the internal group and the 4-channel group. It ends with WIM-specific
	''' writes, the CFT defaults and a read-back.
	''' </summary>
	Sub Save_Default_WIM_Parameters()
		Dim i As Integer
		Dim sAnswer As String
		Dim fAxle_Report_Level As Single
		Dim sAxle_Report_Level As String
		Dim iChnlNo As Integer
		Dim iCurAddr As Integer
		Dim sWrite_LCIC_WIM4 As String
		Dim sValue As String = "0"
		Dim iTemp As Integer
		Dim iAddr As Integer
		Dim iValue As Integer = 1
		Dim iChan As Integer = 1

        ' Order matters. Internal parameters call Read_More_Params, and the 4-channel block
        ' follows them, so any later write overrides an earlier one to the same address.
        Save_Default_Communication_Parameters()


		Save_Default_AUTO_ZERO_Parameters()

		Save_Default_Setpoints_Parameters()

		' Called here because Set_To_Defaut_Parameters skips the shared filter save for this card
		' version.
		Save_Defualt_Filters_Parameters()

		Save_Defualt_Dynamic_Parameters()

		Save_Defualt_Static_Parameters()

		Save_Default_Internal_Parameters()
		
		Save_Default_New_4CH_Parameters()

		'''''''' cW2_Overfill_enabled
		sWrite_LCIC_WIM4 = cW_CowmodeStartsByReSet2 & "1" & vbCr
		' The constant is used as a command prefix, with value "1" and a carriage return appended.
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)

		Write_LCIC_WIM4("W941" & vbCr & "0" & vbCr, LBLWork, "0", sAnswer)
		Write_LCIC_WIM4("W1201" & vbCr & "5" & vbCr, LBLWork, "0", sAnswer)
		sWrite_LCIC_WIM4 = getWAddr(209) & "25" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		sWrite_LCIC_WIM4 = getWAddr(208) & "40" & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, "0", sAnswer)
		Write_LCIC_WIM4("W1211" & vbCr & "22.5" & vbCr, LBLWork, "0", sAnswer)

		' Initial_speed_CFT
		Write_LCIC_WIM4(cW2_WIM_WITH_PC_N, LBLWork, "0", sAnswer)
		' WIM_WITH_PC
		Write_LCIC_WIM4(cW2_WIM_7PARAM40_N, LBLWork, "0", sAnswer)

		' available params
		' available param 43 - MaxDelayBeforeFirstPump
		Write_LCIC_WIM4(getWAddr(44) & "0.85" & vbCr, LBLWork, "0.000", sAnswer)

		' WimDisplaySpeedLimit
        iTemp = 0

		' The value is formatted with gsCurResolutionFormat and written to channel giCurChan via
		' getW_ChAddr.
		sValue = (cMinSamplingRate * gfCurResolution).ToString(gsCurResolutionFormat)
		' cos 4 ch - only 4 CHANELS 
		Write_LCIC_WIM4(getW_ChAddr(giCurChan, 42) & sValue & vbCr, LBLWork, gsCurResolutionFormat, sAnswer)
		'' FineSpeedPWM
		Write_LCIC_WIM4("W945" & vbCr & "45" & vbCr, LBLWork, "0.0", sAnswer)

		' Enable Set points for 4 ch - by default on
		' SetPointsEnabled
		Write_LCIC_WIM4(getWAddr(316) & "1" & vbCr, LBLWork, "0.00", sAnswer)
		' SpeedMovingAverage
		Write_LCIC_WIM4(cW2_SPEED_FORMAT_N, LBLWork, "0.00", sAnswer)

		'' MaxZeroShift
		Dim tFloat As Single
		' MaxZeroShift defaults to half the maximum load. The address adds the channel times 1000
		' to cA_MaxZeroShift. For example, channel 2 with fMaximumLoad = 1000 writes 500 to 2000 +
		' cA_MaxZeroShift.
		tFloat = 0.5 * fMaximumLoad
		iChnlNo = giCurChan
		iValue = (iChnlNo * 1000) + cA_MaxZeroShift
		' tFloat is concatenated with VB's default Single-to-String conversion, not with
		' gsCurResolutionFormat as on the write above.
		sWrite_LCIC_WIM4 = "W" & iValue & vbCr & tFloat & vbCr
		Write_LCIC_WIM4(sWrite_LCIC_WIM4, LBLWork, gsCurResolutionFormat, sAnswer)
		' Flags that same computed address for read-back.
		bReadAfterSave_Flag(iValue) = 1


		' Axle Report Level
		Write_LCIC_WIM4(cW2_AXLE_REPORT_LEVEL_N, LBLWork, "0.0", sAnswer)

		' CFT - auto  - 2 params
		Save_Default_CFT_Parameters()
		' Read parameters
		Me.txtWim_Timeout.Visible = True
		' Shows txtWim_Timeout before the WIM parameters are read back into the form.
		Read_New_Wim_Parameters()
	End Sub
	''' <summary>
	''' Full default set for the FILL card. It runs the shared groups (filters are already written
	''' by the caller), then the fill and pump addresses W1080..W1117 plus W309. It finishes with
	''' Read_FILL_OUTPUT4_Parameters.
	''' </summary>
	Sub Save_Default_FILL_Parameters()
		Dim sFillLoad As String
		Dim sAnswer As String
		Dim sWrite_LCIC_WIM4 As String
		Dim sValue As String = "0"
		Dim iTemp As Integer
		Dim sTemp As String

		Save_Default_Communication_Parameters()

		Save_Default_AUTO_ZERO_Parameters()

		Save_Default_Setpoints_Parameters()

		Save_Default_Internal_Parameters()

		'''''''' cW2_Overfill_enabled
		Write_LCIC_WIM4(cW2_CowmodeStartsByReSet2, LBLWork, "0", sAnswer)

		' Initial_speed_CFT
		Write_LCIC_WIM4(cW2_WIM_4PARAM40_N, LBLWork, "0", sAnswer)

		' Fill_speed_gravitrol_enabled
		Write_LCIC_WIM4("W1081" & vbCr & "1" & vbCr, LBLWork, "0", sAnswer)

		' Time / Vol Report Level - cosmetic
		' Speed Threshold
		sTemp = (0.02 * fMaximumLoad).ToString(gsCurResolutionFormat)
		' Load-related defaults are fractions of fMaximumLoad. With 1000 they give speed threshold
		' 20, short filter 35, middle filter 30, final pump speed 5 and first pump speed 3.
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W1101" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)

		' Short Time Filter Value 
		sTemp = (0.035 * fMaximumLoad).ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W1102" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)

		' Middle Time Filter Value
		sTemp = (0.03 * fMaximumLoad).ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W1103" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)

		' Long Time Filter Value
		sValue = "1" & vbCr
		Write_LCIC_WIM4("W1096" & vbCr & sValue, LBLWork, "0", sAnswer)

		' Long Time Filter Update
		sValue = "10" & vbCr
		Write_LCIC_WIM4("W1091" & vbCr & sValue, LBLWork, "0", sAnswer)

		' Noise Filter Time
		sValue = "10" & vbCr
		Write_LCIC_WIM4("W1087" & vbCr & sValue, LBLWork, "0.000", sAnswer)

		' Pump pulse control (BCD enabled by default)
		sValue = "1" & vbCr
		Write_LCIC_WIM4("W1083" & vbCr & sValue, LBLWork, "0", sAnswer)

		' release bcd out enable
		sValue = "1" & vbCr
		Write_LCIC_WIM4("W1117" & vbCr & sValue, LBLWork, "0", sAnswer)


		' gravittol filtertype
		sValue = "3" & vbCr
		Write_LCIC_WIM4("W1088" & vbCr & sValue, LBLWork, "0", sAnswer)
		' safe guard
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W1084" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Final pump speed
		sTemp = (0.005 * fMaximumLoad).ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W1086" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)
		' First pump speed
		sTemp = (0.003 * fMaximumLoad).ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W1085" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)
		' Coarse to fine transition time
		sValue = "3" & vbCr
		Write_LCIC_WIM4("W1094" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Load target
		sValue = "10" & vbCr
		Write_LCIC_WIM4("W1097" & vbCr & sValue, LBLWork, "0.00", sAnswer)
		' fine speed timer
		sValue = "5" & vbCr
		Write_LCIC_WIM4("W1098" & vbCr & sValue, LBLWork, "0.00", sAnswer)
		' coarse speed timer
		sValue = "500" & vbCr
		Write_LCIC_WIM4("W1099" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Gravitrol Enable
		sValue = "1500" & vbCr
		Write_LCIC_WIM4("W1100" & vbCr & sValue, LBLWork, "0", sAnswer)
		'''' dynamic v stepper
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W1095" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Fill cycle
		sValue = "1" & vbCr
		Write_LCIC_WIM4("W1082" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Fill FlowType
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W1080" & vbCr & sValue, LBLWork, "0", sAnswer)


		' two_phase_enabled
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W309" & vbCr & sValue, LBLWork, "0", sAnswer)

		' transition time
		sValue = "3000" & vbCr
		Write_LCIC_WIM4("W1116" & vbCr & sValue, LBLWork, "0", sAnswer)


		' read new params after update

		Read_FILL_OUTPUT4_Parameters() ' 10  params

	End Sub
	''' <summary>
	''' Full default set for the CAW card. It runs the shared groups, then writes the W8xx block and
	''' W314.
	''' </summary>
	Sub Save_Default_CAW_Parameters()
		Dim sFillLoad As String
		Dim sAnswer As String
		Dim sWrite_LCIC_WIM4 As String
		Dim sValue As String = "0"
		Dim iTemp As Integer
		Dim sTemp As String

		Save_Default_Communication_Parameters()
		
		Save_Default_AUTO_ZERO_Parameters()

		Save_Default_Setpoints_Parameters()

		Save_Default_Internal_Parameters()

		' Serial Number
		If Set_Serial_Number() Then
			' The serial number is written only when Set_Serial_Number returns True.
			sValue = "130658" & vbCr
			Write_LCIC_WIM4("W555" & vbCr & sValue, LBLWork, "0", sAnswer)
		End If
		' coarse timeout
		sValue = "80" & vbCr
		' other value - 170
		Write_LCIC_WIM4("W802" & vbCr & sValue, LBLWork, "0", sAnswer)
		' safe guard
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W314" & vbCr & sValue, LBLWork, "0", sAnswer)

		' 5CT - cosmetic ?
		' Valve pulse
		sValue = "300" & vbCr
		Write_LCIC_WIM4("W833" & vbCr & sValue, LBLWork, "0", sAnswer)

		sValue = "80" & vbCr
		Write_LCIC_WIM4("W834" & vbCr & sValue, LBLWork, "0", sAnswer)

		' Gravitrol enabled === 4PcConfiguration
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W832" & vbCr & sValue, LBLWork, "0", sAnswer)
		
		' Start-up FC
		sValue = "20" & vbCr
		Write_LCIC_WIM4("W806" & vbCr & sValue, LBLWork, "0", sAnswer)
	
		' End of transition time
		sValue = "600" & vbCr
		Write_LCIC_WIM4("W807" & vbCr & sValue, LBLWork, "0", sAnswer)

		' ValiTimeout	
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W809" & vbCr & sValue, LBLWork, "0", sAnswer)

		'BCD STEPPER
		sValue = "80" & vbCr
		Write_LCIC_WIM4("W835" & vbCr & sValue, LBLWork, "0", sAnswer)
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W847" & vbCr & sValue, LBLWork, "0", sAnswer)

		' AV FC
		sValue = "80000" & vbCr
		Write_LCIC_WIM4("W824" & vbCr & sValue, LBLWork, "0", sAnswer)

		' Stepper Start-up speed
		sTemp = (0.01 * fMaximumLoad).ToString(gsCurResolutionFormat)
		' With fMaximumLoad = 1000 the scaled values are stepper start-up 10, max flow 1000, flow
		' adjustment point 40 and upper stepper limit 50.
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W811" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)

		' Max FLow
		sTemp = fMaximumLoad.ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W812" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)

		' flow adjustmet point
		sTemp = (0.04 * fMaximumLoad).ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W836" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)

		' Upper stepper speed limit
		sTemp = (0.05 * fMaximumLoad).ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W838" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)

		sValue = "1000" & vbCr
		Write_LCIC_WIM4("W841" & vbCr & sValue, LBLWork, "0", sAnswer)
		sValue = "1000" & vbCr
		Write_LCIC_WIM4("W842" & vbCr & sValue, LBLWork, "0", sAnswer)
		sValue = "1000" & vbCr
		Write_LCIC_WIM4("W840" & vbCr & sValue, LBLWork, "0", sAnswer)
		sValue = "1000" & vbCr
		Write_LCIC_WIM4("W839" & vbCr & sValue, LBLWork, "0", sAnswer)


		' stepper startup ramp
		sValue = "4000" & vbCr
		Write_LCIC_WIM4("W822" & vbCr & sValue, LBLWork, "0", sAnswer)
		' AFC1
		sValue = "20" & vbCr
		Write_LCIC_WIM4("W821" & vbCr & sValue, LBLWork, "0", sAnswer)

		' AFCMax
		sValue = "1.000" & vbCr
		Write_LCIC_WIM4("W808" & vbCr & sValue, LBLWork, "0.0000", sAnswer)

		' Smoothing Factor
		sValue = "10" & vbCr
		Write_LCIC_WIM4("W823" & vbCr & sValue, LBLWork, "0", sAnswer)


		' SRB - vaccum timeout - not used
		' SRB init length
		sValue = "2000" & vbCr
		Write_LCIC_WIM4("W845" & vbCr & sValue, LBLWork, "0", sAnswer)
		' SRB final length
		sValue = "1000" & vbCr
		Write_LCIC_WIM4("W846" & vbCr & sValue, LBLWork, "0", sAnswer)
		' SRB Filter length
		sValue = "10" & vbCr
		Write_LCIC_WIM4("W825" & vbCr & sValue, LBLWork, "0", sAnswer)
		' SRB MaxLength
		sValue = "200" & vbCr
		Write_LCIC_WIM4("W829" & vbCr & sValue, LBLWork, "0", sAnswer)
		' SRB enabled
		sValue = "1" & vbCr
		Write_LCIC_WIM4("W843" & vbCr & sValue, LBLWork, "0", sAnswer)

		' PWM BLANKING
		sValue = "170" & vbCr
		Write_LCIC_WIM4("W844" & vbCr & sValue, LBLWork, "0", sAnswer)
		' extended range
		sValue = "0" & vbCr
		' Same prefix constant as in the WIM routine, but given "0" here.
		Write_LCIC_WIM4(cW_CowmodeStartsByReSet2 & sValue, LBLWork, "0", sAnswer)
		'''' inline
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W828" & vbCr & sValue, LBLWork, "0", sAnswer)

		' Vacuum failed recovered
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W831" & vbCr & sValue, LBLWork, "0", sAnswer)

	End Sub
	''' <summary>
	''' Full default set for the CHW card. It runs the shared groups, an optional serial number, and
	''' then the W5xx block.
	''' </summary>
	Sub Save_Default_CHW_Parameters()
		Dim sFillLoad As String
		Dim sAnswer As String
		Dim sWrite_LCIC_WIM4 As String
		Dim sValue As String = "0"
		Dim iTemp As Integer
		Dim sTemp As String

		Save_Default_Communication_Parameters()

		Save_Default_AUTO_ZERO_Parameters()

		Save_Default_Setpoints_Parameters()

		Save_Default_Internal_Parameters()

		' Serial Number
		If Set_Serial_Number() Then
			sValue = "130658" & vbCr
			Write_LCIC_WIM4("W555" & vbCr & sValue, LBLWork, "0", sAnswer)
		End If
		' ChkMinVolThreshold
		sTemp = (0.04 * fMaximumLoad).ToString(gsCurResolutionFormat)
		' The three volume thresholds rise from 4% to 5% to 6% of fMaximumLoad, for example 40, 50
		' and 60 when it is 1000.
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W501" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)
		' ChkOptimalVolThreshol
		sTemp = (0.05 * fMaximumLoad).ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W502" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)
		' ChkMaxVolThreshold
		sTemp = (0.06 * fMaximumLoad).ToString(gsCurResolutionFormat)
		sValue = sTemp & vbCr
		Write_LCIC_WIM4("W503" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W533" & vbCr & sValue, LBLWork, gsCurResolutionFormat, sAnswer)


		' ChkEnableVolThresh
		sValue = "1" & vbCr
		Write_LCIC_WIM4("W504" & vbCr & sValue, LBLWork, "0", sAnswer)

		' cos 2 ch thinking
		sValue = "80" & vbCr
		Write_LCIC_WIM4("W510" & vbCr & sValue, LBLWork, "0.0", sAnswer)
		sValue = "120" & vbCr
		Write_LCIC_WIM4("W512" & vbCr & sValue, LBLWork, "0.0", sAnswer)
		''''''''''''''''

		' ChkNumTolFills
		sValue = "2" & vbCr
		Write_LCIC_WIM4("W507" & vbCr & sValue, LBLWork, "0", sAnswer)

		' Slow Speed Time Out
		sValue = "500" & vbCr
		Write_LCIC_WIM4("W513" & vbCr & sValue, LBLWork, "0", sAnswer)
		' No Flow Threshold
		sValue = "500" & vbCr
		Write_LCIC_WIM4("W514" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Flow Smoothing timeout
		sValue = "500" & vbCr
		Write_LCIC_WIM4("W515" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Flow Smoothing Factor
		sValue = "500" & vbCr
		Write_LCIC_WIM4("W516" & vbCr & sValue, LBLWork, "0", sAnswer)
		' VoL Smoothing timeout
		sValue = "500" & vbCr
		Write_LCIC_WIM4("W517" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Vol Smoothing Factor
		sValue = "500" & vbCr
		Write_LCIC_WIM4("W518" & vbCr & sValue, LBLWork, "0", sAnswer)


		' ChkNoFlowTimeout
		sValue = "80" & vbCr
		Write_LCIC_WIM4("W506" & vbCr & sValue, LBLWork, "0", sAnswer)

		' PCConfiguration
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W526" & vbCr & sValue, LBLWork, "0", sAnswer)
		
		' stabilization time
		sValue = "1500" & vbCr
		Write_LCIC_WIM4("W524" & vbCr & sValue, LBLWork, "0", sAnswer)

		' ResponseTimeout
		sValue = "10" & vbCr
		Write_LCIC_WIM4("W522" & vbCr & sValue, LBLWork, "0", sAnswer)
		sValue = "15" & vbCr
		Write_LCIC_WIM4("W521" & vbCr & sValue, LBLWork, "0", sAnswer)

		' ChkOptimalPumpSpeed 
		sValue = "1.000" & vbCr
		Write_LCIC_WIM4("W508" & vbCr & sValue, LBLWork, "0.000", sAnswer)
		sValue = "30" & vbCr
		Write_LCIC_WIM4("W505" & vbCr & sValue, LBLWork, "0.00", sAnswer)

		' CLD Sttaion boot timeout
		sValue = "1000" & vbCr
		Write_LCIC_WIM4("W523" & vbCr & sValue, LBLWork, "0", sAnswer)
		sValue = "500" & vbCr
		Write_LCIC_WIM4("W529" & vbCr & sValue, LBLWork, "0", sAnswer)
		' extended range
		sValue = "0" & vbCr
		Write_LCIC_WIM4(cW_CowmodeStartsByReSet2 & sValue, LBLWork, "0", sAnswer)

		'''' inline
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W528" & vbCr & sValue, LBLWork, "0", sAnswer)
		' Vacuum failed recovered
		sValue = "0" & vbCr
		Write_LCIC_WIM4("W531" & vbCr & sValue, LBLWork, "0", sAnswer)

	End Sub
	''' <summary>
	''' Recolours only boxes that are still LightGray. Boxes already marked with another colour,
	''' such as the LightYellow error shade, keep it.
	''' </summary>
	Sub SetBackColorForParam40(ByVal ControlParam As Control)
		' Select a green LCIC-4ch parameter box colors for initialize control.
		' Green color
		If ControlParam.BackColor.Equals(Color.LightGray) Then
			ControlParam.BackColor = Color.Green
		End If
	End Sub


	''' <summary>
	''' Checks the speed correction factor's precision, then passes it to Txt_box_Changed. Events
	''' raised while the form is still loading are ignored.
	''' </summary>
	Private Sub txtSpeedCorrectionFactor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
		Handles txtSpeedCorrectionFactor.TextChanged
		If Not Activated_form_Flag Then Exit Sub
		Dim temp As String
		Dim fTemp, fTemp10, fTemp11 As Single

		temp = sender.Text
		If IsNumeric2(temp) Then
			' scale the value and check that it has no more digits after the decimal point
			' than allowed, otherwise return error
			fTemp = cMinSamplingRate * CSng(temp)
			' Scales by cMinSamplingRate and rounds half up with Int(x + 0.5). The value passes if
			' it is within 0.001 of a whole number. For example, with a scale of 100, 1.25 gives
			' 125 and passes, while 1.255 gives 125.5 against 126 and is rejected.
			fTemp11 = Int(fTemp + 0.5)
			fTemp10 = Math.Abs(fTemp - fTemp11)
			' Non-numeric text skips this check and goes straight to Txt_box_Changed.
			If fTemp10 > 0.001 Then
				Me.lblErrMessage.Text = "Value should be in format 'x.xx'"
				lblErrMessage.Visible = True
				txtSpeedCorrectionFactor.BackColor = Color.LightYellow
				txtSpeedCorrectionFactor.ForeColor = Color.Red
				Do_btnSaveToBord_Enabled(False)
				Do_txt_enabled(False)
				' Saving and the other text boxes are disabled, but the offending box is
				' re-enabled and focused so only it can be corrected.
				sender.Enabled = True
				sender.Focus()
				Exit Sub
			End If
		End If
        ' Passes 0.5 and 2 with f_SpeedCorrectionFactor. This is reached only when the precision
        ' check passed or did not apply.
        Txt_box_Changed(sender, 0.5, 2, f_SpeedCorrectionFactor)

	End Sub

	''' <summary>
	''' Clicking the group box toggles its caption between the baud-rate view and the
	''' recovery-timeout view. Which controls are visible follows from the caption.
	''' </summary>
	Private Sub GrBaudrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrBaudrate.Click
		' No toggle while parameters are locked or the error label shows invalid or out-of-range
		' data.
		If ParamLockPW.FLag_Version_Before_Param_Locked Then Exit Sub
		If Me.lblErrMessage.Text = CommonMessages.csInvalid_Data Then Exit Sub
		If (Me.lblErrMessage.Text.IndexOf(CommonMessages.csValue_out_of_range) >= 0) Then Exit Sub
		' Each view's tooltip describes the other view, which is what the next click switches to.
		If GrBaudrate.Text = Messages.GrBaudrate_Txt Then
			GrBaudrate.Text = Messages.sRecovery_Timeout
			toolTip1.SetToolTip(Me.GrBaudrate, TooltipsSettings.csShow_Baudrate_value)
		Else
			GrBaudrate.Text = Messages.GrBaudrate_Txt
			toolTip1.SetToolTip(Me.GrBaudrate, TooltipsSettings.csShow_Recovery_timeout_value)
		End If
        ParamLockPW.Update_PW_Timeout()
         ' Visibility is read back from the caption just set. The recovery-timeout box and its
         ' unit label show in one view, and the baud-rate label in the other.
         txtRecoveryTimeout.Visible = (GrBaudrate.Text <> Messages.GrBaudrate_Txt)
		LbLUnitRecoveryTimeout.Visible = txtRecoveryTimeout.Visible
		LbLBaudRate.Visible = (GrBaudrate.Text = Messages.GrBaudrate_Txt)
	End Sub

End Class
