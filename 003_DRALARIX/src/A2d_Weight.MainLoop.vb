' Runs one pass of a timer-driven weighing loop per tick, plus a helper that reads weight pairs
' from a text file. Each pass measures the time since the previous pass and services pending
' request flags, most of which are cleared once handled. It then updates mode-dependent status
' displays, reads the input and output status strings, and requests one A/D reading over the
' serial port to update the stability figure. Flags, counters and timestamps are shared fields set
' elsewhere. The tick handler keeps passes from overlapping.
Imports System.IO
Imports DRALARIX.GlobalConsts

Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    'S=(Do_GRI_Started) ,  [=(Do_LEFT_Started)  ,  ]=(Do_RIGHT_Started), )=(Do_Do_GRI_Started)

    'new 5.1.2.
    'end new 5.1.2.

#Region "Globals"


    ''' <summary>
    ''' Early exits jump to EndOfCode, which skips the loop counter increment and display at
    ''' GoodByEnd. iLoopPlace marks progress and is written to the log only in the A/D read handler.
    ''' </summary>
    Public Sub Do_A1mainLoop()


        Dim sResp As String
        Dim MaxVal As Integer
        Dim iLoopPlace As Integer

        Dim chksum1 As Long
        Dim chksumOK As Boolean
        Dim iLoopCounter11 As Integer = 0

        Dim i As Integer
        Dim sDataF As String
        Dim StabilityPercent As Double
        Const iLOgMinimumPercent As Integer = 100

        MaxVal = 0
        chksumOK = False
        iLoopPlace = 0
        sDataF = "10101010"

        StabilityPercent = iLOgMinimumPercent 'percent

        Dim iNewVal As Integer

        '================================================

        Try
            ' Keeps the previous start tick, takes a new one and subtracts, so the label shows
            ' start-to-start time: previous 5000, now 5120 gives 120 ms.
            MainLoopEnd_time_ms = MainLoopStart_time_ms
            MainLoopStart_time_ms = GetTickCount()
            MainLoopEnd_time_ms = MainLoopStart_time_ms - MainLoopEnd_time_ms

            Me.LbLLoopTime_ms.Text = CStr(MainLoopEnd_time_ms)

            iLoopPlace = 10

            '---------------- to be used in case that the truck is erasing or printing ---

            If iFlag_Show_Details4Garlevik > 0 Then
                Show_Details4Garlevik()
            End If
            '---------------- to be used by the metronom ------------- 
            Do_Output()

            ' While suspended, each pass only sleeps 100 ms and skips all later work.
            If Do_Suspend_Resune() Then
                iLoopPlace = 12
                Threading.Thread.Sleep(100)
                GoTo EndOfCode
            End If

            If Flag_Do_Stop_TruckDynamic Then
                Do_Stop_Truck()
                Flag_Do_Stop_TruckDynamic = False
            End If

            If Flag_Do_Stop_TruckStatic Then
                Do_Stop_TruckStatic()
                Flag_Do_Stop_TruckStatic = False
            End If

            If Flag_Data_lost Then
                Do_Data_lost_Msgbox()
                Flag_Data_lost = False
            End If

            If Flag_Read_Truck_Report_from_Board Then
                Read_Truck_Report_from_Board()
                Flag_Read_Truck_Report_from_Board = False

                ' Setting both stop flags makes the next pass run both the dynamic and the static
                ' stop routines.
                Flag_Do_Stop_TruckDynamic = True
                Flag_Do_Stop_TruckStatic = True
            End If

            If Flag_LED Then
                Do_Scroll_TruckInfo_onLCD()
                Flag_LED = False
            End If

            Do_LbLErrorMessage_As_LeftRight()

            ' These simulated axle keys use the characters mapped in the comment at the top of the
            ' class; left and right pass 1111, GRI passes 11.
            If Flag_CTRL_L Then
                Do_SiM_Axle_CTRL_S("[", 1111)
                Flag_CTRL_L = False
            End If
            If Flag_CTRL_GRI Then
                Do_SiM_Axle_CTRL_S(")", 11)
                Flag_CTRL_GRI = False
            End If
            If Flag_CTRL_R Then
                Do_SiM_Axle_CTRL_S("]", 1111)
                Flag_CTRL_R = False
            End If
            ' Flag_CTRL_S stays set and sends "S" once per pass until iCTRL_S_Limit sends are
            ' done. With a limit of 3, passes one to three send, and pass four clears the flag and
            ' counter.
            If Flag_CTRL_S Then
                If iCTRL_S_counter < iCTRL_S_Limit Then
                    Do_SiM_Axle_CTRL_S("S", ciTruckStatusStartZero1)
                    iCTRL_S_counter = iCTRL_S_counter + 1
                Else
                    Flag_CTRL_S = False
                    iCTRL_S_counter = 0
                End If
            End If

            Select Case sFlag_DynamicOrStatic_Mode

                Case csDynamic
                    Do_Led_StatusInDynamic()
                    Do_Car_StatusInDynamic2()


                Case csStatic

                    AADo_Truck_Status_Car_inStatic()

            End Select

            '>>>>>>> switched to high speed

            If Flag_Apllication_Send_to_board_Hello Then
                ' The board must echo "/" followed by a carriage return, or the loop is stopped.
                ' On success the error label is cleared and the hello time is recorded.
                Do_High_Speed_LCIC_WIM_Command("/", sResp)
                If sResp.IndexOf("/" & vbCr) < 0 Then
                    DoStop()
                Else

                    Me.LbLErrorMessage.Text = ""
                    Me.LbLErrorMessage.Visible = False

                    Flag_Apllication_Send_to_board_Hello = False
                    iFlag_Apll_Sends2Board_HelloStart = GetTickCount()
                End If

            End If

            ' A nonzero timestamp counts as True here; it is reset to zero once more than 10000 ms
            ' have passed since the hello.
            If iFlag_Apll_Sends2Board_HelloStart Then
                If GetTickCount() - iFlag_Apll_Sends2Board_HelloStart > 10000 Then
                    iFlag_Apll_Sends2Board_HelloStart = 0
                End If
            End If
            '<<<<<<<<<

            If Flag_Scan_IOWA2DAOT = 1 Then
                ' In scan mode the fast-mode file, start, address and high-speed checks are all
                ' skipped.
                iLoopPlace = 20
            Else

                ' The file is deleted after use, so each StartFastmode.txt placed in the working
                ' directory triggers the zero start once.
                If System.IO.File.Exists("StartFastmode.txt") Then
                    iLoopPlace = 30

                    Do_Truck_StatusStartZero1()
                    File.Delete("StartFastmode.txt")
                End If

                If Start_Flag Then
                    iLoopPlace = 40

                    Me.LbLStability.Visible = False

                    Me.LbLSerialNumberD.Visible = False
                    SendHighSpeedCommand()

                End If

                iLoopPlace = 60

                fWgt_After_zero = Me.DLED_Weight.Text
                iLoopPlace = 60

                ' A new address or high-speed mode ends the pass before any I/O or A/D read.
                If New_address_Flag Then
                    New_address_Flag = False
                    iLoopPlace = 70
                    GoTo EndOfCode
                End If

                'new 5.1.2.
                If High_Speed_Mode_Flag Then
                    iLoopPlace = 80
                    GoTo EndOfCode
                End If
                'end new 5.1.2.
            End If

            Try
                Prev_Input_Status_String = Cur__Input_Status_String
                Dim iTrialsRemainCntr4 As Integer
                iTrialsRemainCntr4 = 0
' A reset card is re-read after pumping events and a 100 ms delay, giving at most five reads in
' total. After the fifth reset the code falls through with that reply. Exceptions here are
' swallowed.
TryAgain4:
                iLoopPlace = 130
                Cur__Input_Status_String = Read_I_O_Status("I")
                Do_Wgt_Dynamic_Mode()

                If Card_was_Reset(Cur__Input_Status_String) Then


                    iLoopPlace = 140
                    iTrialsRemainCntr4 += 1
                    If iTrialsRemainCntr4 < 5 Then
                        Application.DoEvents()
                        Delay(100)
                        GoTo TryAgain4
                    End If

                End If
                ' Inputs are shown only for replies of at least eight characters.
                If Cur__Input_Status_String.Length >= 8 Then
                    iLoopPlace = 150
                    Show_Inputs_Status()
                End If
                If Flag_Scan_IOWA2DAOT = 1 Then
                    iLoopPlace = 160
                    ' Scan mode skips the output read and A/D request but still reaches the
                    ' counter increment.
                    GoTo GoodByEnd
                End If
            Catch ex As Exception
                Exit Try
            End Try

            Try

                Prev_Output_Status_String = Cur__Output_Status_String
                ' Unlike the input read, this loop has no retry count; it repeats, pumping events,
                ' until Card_was_Reset returns False.
                Do
                    Cur__Output_Status_String = Read_I_O_Status("O")

                    iLoopPlace = 160
                    If Card_was_Reset(Cur__Output_Status_String) Then
                        iLoopPlace = 170
                        Application.DoEvents()

                    Else
                        Exit Do
                    End If

                Loop
                If Cur__Output_Status_String.Length >= 8 Then
                    iLoopPlace = 180
                    Show_Outputs_Status()
                Else
                End If

            Catch ex As Exception
                iLoopPlace = 190
            End Try

            Try
                If New_address_Flag Then
                    New_address_Flag = False
                    GoTo EndOfCode
                End If

            Catch ex As System.Exception

                iLoopCounter11 = 1
                iLoopCounter11 = 1
                iLoopPlace = 270
                Print_Log_A2D_Wgt("iLoopPlace =  ex.msg = " & ex.Message)
                CommunicationTest(2, ex)
            End Try

            Try
                If New_address_Flag Then
                    New_address_Flag = False
                    GoTo EndOfCode
                End If

                ' "<" requests an A/D reading, and the returned count gives the length of the
                ' reply.
                m_CommPort.WriteCOM("<")
                iLoopPlace = 280

                Dim iResp As Integer
                iResp = m_CommPort.ReadCOM(10)

                Dim sRawDataF As String

                sRawDataF = ""

                If iResp > 0 Then
                    sRawDataF = m_CommPort.InputStreamString
                    ' Drops the last received character: a count of 7 for "123456" plus a
                    ' terminator yields "123456".
                    sRawDataF = sRawDataF.Substring(0, iResp - 1)

                    If GlobalConsts.IsNumeric2(sRawDataF) Then
                        iNewVal = CInt(sRawDataF)

                        Me.DLED_A2D.Text = sRawDataF

                        Overflow_test(iNewVal)

                    Else
                    End If

                Else
                End If
                ' iNewVal stays 0 when no numeric reply arrived in this pass, so chksum1 is then
                ' 0.
                chksum1 = iNewVal

                '------- show Stability -------

                If iLoopCounter Mod 10 = 0 Then
                    ' On every tenth pass, the spread Max_A2D minus Min_A2D is scaled to the
                    ' 24-bit range, and one minus that ratio is raised to the 30th power. A spread
                    ' of 16777 gives 0.999 to the 30th, about 0.9704, shown as "Stability
                    ' 97.043%".
                    StabilityPercent = 1.0 - CDbl((Max_A2D - Min_A2D)) / ((2 ^ 24))
                    StabilityPercent = iLOgMinimumPercent * Math.Pow(StabilityPercent, 30)

                    If StabilityPercent >= 0 Then ' new and ok 5.1.2.
                        Me.LbLStability.Text = "Stability " & StabilityPercent.ToString("0.000") & "%"
                    End If
                    Stability_Flag = False
                Else
                    ' A zero reading jumps to EndOfCode, so iLoopCounter is not advanced and the
                    ' next pass repeats the same Mod 10 test.
                    If chksum1 Then
                        Get_StAbility(chksum1)
                    Else
                        GoTo EndOfCode
                    End If
                End If

            Catch ex4 As Exception
                iLoopCounter11 = 2
                iLoopCounter11 = 1
                iLoopPlace = 290

                ' Logs the progress marker with the message before the communication test.
                Print_Log_A2D_Wgt("iLoopPlace = " & CStr(iLoopPlace) & " ex.msg = " & ex4.Message)
                CommunicationTest(4, ex4)
            End Try

GoodByEnd:

            Application.DoEvents()

            iLoopPlace = 300
            ' The counter advances only on passes that reach GoodByEnd.
            iLoopCounter += 1
            Me.LbLCounterD.Text = iLoopCounter.ToString()
        Catch ex As Exception
            ' Any exception not handled by the inner blocks stops the loop through DoStop.
            DoStop()
        End Try


EndOfCode:

        Application.DoEvents()
    End Sub 'Do_A1mainLoop
#End Region 'Globals

#Region "Events"


    Private Sub TimerMainLoop_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMainLoop.Tick

        ' The timer stays off while the pass runs, because the DoEvents calls inside could
        ' otherwise let another Tick re-enter Do_A1mainLoop. It is re-enabled afterwards.
        TimerMainLoop.Enabled = False ' ?????? too frequent call and do not stop
        TimerMainLoop.Enabled = False
        Do_A1mainLoop()
        TimerMainLoop.Enabled = True

    End Sub 'tickMainLoop

#End Region 'Events

#Region "Helper_Functions"



    ''' <summary>
    ''' Reads Advertising.txt as a title line followed by five left/right line pairs. It then copies
    ''' the pair selected by NewAxleCounter into the weight fields.
    ''' </summary>
    Public Sub Advertising2()

        Dim sPathAndFleName As String = "Advertising.txt"

        If Not File.Exists(sPathAndFleName) Then
            Exit Sub
        End If

        Dim sFileName As String
        Dim fleNum As Integer

        fleNum = FreeFile()
        ' Only indexes 1 to 5 are filled; index 0 stays Nothing, so an axle counter of 0 yields
        ' empty weights.
        Dim LeftWgt(10) As String
        Dim RightWgt(10) As String

        Dim iCounter As Integer
        iCounter = 0

        ' The file needs at least eleven lines, since every LineInput here is unconditional.
        FileOpen(fleNum, sPathAndFleName, OpenMode.Input)
        sFileName = LineInput(fleNum).Trim


        iCounter = iCounter + 1
        LeftWgt(iCounter) = LineInput(fleNum).Trim
        RightWgt(iCounter) = LineInput(fleNum).Trim

        iCounter = iCounter + 1
        LeftWgt(iCounter) = LineInput(fleNum).Trim
        RightWgt(iCounter) = LineInput(fleNum).Trim

        iCounter = iCounter + 1
        LeftWgt(iCounter) = LineInput(fleNum).Trim
        RightWgt(iCounter) = LineInput(fleNum).Trim

        iCounter = iCounter + 1
        LeftWgt(iCounter) = LineInput(fleNum).Trim
        RightWgt(iCounter) = LineInput(fleNum).Trim

        iCounter = iCounter + 1
        LeftWgt(iCounter) = LineInput(fleNum).Trim
        RightWgt(iCounter) = LineInput(fleNum).Trim


        ' FileClose with no argument closes every file opened with FileOpen, not only fleNum.
        FileClose()

        iCounter = NewAxleCounter
        ' Counters above five leave the weight and speed fields unchanged.
        If iCounter > 5 Then
            Exit Sub
        End If

        fLeftWgt = LeftWgt(iCounter)
        fRightWgt = RightWgt(iCounter)
        ' The file's first line goes into fLeftSpeed, and fRightSpeed is set to zero.
        fLeftSpeed = sFileName
        fRightSpeed = 0
    End Sub 'Advertising2

#End Region

End Class
