Option Strict Off
Option Explicit On

''' <summary>
''' The polling pass of the main window and the older names of the register routines.
''' </summary>
Partial Public Class FrmTORLATOS

    Private iMainLoopCounter As Integer

    ''' <summary>Older name of Read_LCIC_WIM, kept by the Fill reads and the simulator window.</summary>
    Public Sub Read_ELRELIO_WIM(ByVal R_command As String, ByRef txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String, ByVal defaultValue As String)
        Read_LCIC_WIM(R_command, txtControl, sResponseFormat, sResponse, defaultValue)
    End Sub

    ''' <summary>Older name of Write_LCIC_WIM.</summary>
    Public Sub Write_ELRELIO_WIM(ByVal W_command As String, ByVal txtControl As Control, ByVal sResponseFormat As String, ByRef sResponse As String)
        Write_LCIC_WIM(W_command, txtControl, sResponseFormat, sResponse)
    End Sub

    ''' <summary>The serial-number default (W555) is written only for the staff marker file.</summary>
    Private Function Set_Serial_Number() As Boolean
        Return Allow_Find_Board_Using_AppL()
    End Function

    ''' <summary>
    ''' One pass of TimerMainLoop: first the work the handlers asked for through their flags, then,
    ''' unless suspended, the weight ("?") with overflow and stability, and the outputs ("O").
    ''' </summary>
    Public Sub Do_A1mainLoop()
        Dim sResp As String = ""
        Try
            ' A channel chosen by Ctrl+1..4 or Ctrl+E is loaded, as at the start, once the splash is clicked.
            If bFlag_Channel_Was_Changed_By_CTRL_N Then
                If zast.Flag_GoTo_Cont Then
                    TimerMainLoop.Enabled = False
                    FrmLCIC_WIM_FILTERS__Activated(True)
                End If
                Exit Sub
            End If
            If Save_Board_Flag Then
                iFlag_SaveToBoardStarted = 55
                Get_Right_To_Save()
                SaveToBoard_Parameters(0)
                iFlag_SaveToBoardStarted = 0
                Save_Board_Flag = False
            End If
            If FLAG_Save_Default_Parameters Then
                FLAG_Save_Default_Parameters = False
                Get_Right_To_Save()
                Set_To_Defaut_Parameters()
            End If
            If New_baudRate_Flag Then
                New_baudRate_Flag = False
                Do_BaudRateSender()
                SaveNewBaudrate2Board(iNewBaudRate)
            End If
            If New_SampRate_Flag Then
                New_SampRate_Flag = False
                Get_Right_To_Save()
                SaveNewSampRate2Board(iNewSamplingRate)
            End If
            If Flag_Create_Output4_Form Then
                Flag_Create_Output4_Form = False
                Create_Output4_Form()
            End If
            ' The flag is up while the Advanced window asks before hiding; its boxes leave Coll only once it is gone.
            If Flag_User_is_Closing_Output4Form AndAlso frm_Output4.IsDisposed Then Close_Output4_Form()
            If Flag_frm_Output4_BringToFront Then
                Flag_frm_Output4_BringToFront = False
                If frm_Output4 IsNot Nothing Then frm_Output4.BringToFront()
            End If
            If Read_Simulator_Param_Flag Then
                Read_Simulator_Param_Flag = False
                SimulatorForm.ReadFromBoard_Simulator_Param()
            End If
            If Save_Simulator_Param_Flag Then
                Save_Simulator_Param_Flag = False
                Get_Right_To_Save()
                SimulatorForm.SaveToBoard_Simulator_Param()
            End If
            ' General setpoints: read when their window opens, saved on its button.
            If ReadFromBoard_SetPoints_Flag Then
                ReadFromBoard_SetPoints_Flag = False
                If SetpointForm IsNot Nothing Then Read_Setpoint_parameters()
            End If
            If SaveToBoard_SetPoints_Flag Then
                SaveToBoard_SetPoints_Flag = False
                Get_Right_To_Save()
                If SetpointForm IsNot Nothing Then SaveToBoard_Setpoint_parameters()
            End If
            ' A manual output's switch: its letter in lower case turns it on, in upper case off.
            If UserClickedSetPoint_Flag Then
                UserClickedSetPoint_Flag = False
                Do_High_Speed_LCIC_WIM_Command(Chr(If(SPchecked, 96, 64) + SPCurrIndex), sResp)
            End If
            If Flag_Save_Correction_Factor_table Then
                Flag_Save_Correction_Factor_table = False
                Get_Right_To_Save()
                Save_Correction_Factor_table()
            End If
            If Flag_Show_Password_window_by_CtrL_P Then
                Flag_Show_Password_window_by_CtrL_P = False
                Show_Password_window_by_CtrL_P()
            End If
            If bFlag_toAllowToDoNewMemTest Then
                bFlag_toAllowToDoNewMemTest = False
                WRITE_Param_FLag_MemTest()
                BackColor = SystemColors.Control
                Enabled = True
            End If
            ' The staff "hello": the controller must echo "/" and CR.
            If Flag_Apllication_Send_to_board_Hello Then
                Flag_Apllication_Send_to_board_Hello = False
                Do_High_Speed_LCIC_WIM_Command("/", sResp)
                If sResp.IndexOf("/" & vbCr) < 0 Then DoStop()
                lblErrMessage.Text = ""
                lblErrMessage.Visible = False
            End If
            ' While the sort-range program runs it has the port; its end is marked by ChildFileClosed.txt.
            If RunSortRangesForm_Flag Then
                If SortingForm_Is_Opened_Flag And Not IO.File.Exists("ChildFileClosed.txt") Then Exit Sub
                DeleteFile("ChildFileClosed.txt")
                RunSortRangesForm_Flag = False
                SortingForm_Is_Opened_Flag = False
                btnSortRange.Enabled = True
                btnSuspendResume.Enabled = True
            End If
            Do_Sensors_And_Password_Flags()
            Operation_completed_successfully()
            TemporaryErrMsg(ErrMessageDuration_ms)

            If Do_Suspend_Resune() Then
                Delay(100)
                Exit Sub
            End If
            iMainLoopCounter += 1
            Try
                Dim sWgt As String = Get_Weight_for_LED()
                If sWgt <> "" Then
                    DLED_WGT.Text = sWgt
                    Dim iA2D As Integer = Get_A2D_From_Weight(CSng(sWgt))
                    Overflow_test(iA2D)
                    Get_StAbility(iA2D)
                    Do_StabilizationTest(iA2D)
                End If
                ' Every tenth pass shows the spread of the readings as a share of the 24-bit range.
                If iMainLoopCounter Mod 10 = 0 Then
                    LbLStability.Text = CommonMessages.LbLStability_Text & " " & (100.0 * (1 - (Max_A2D - Min_A2D) / 16777216.0) ^ 30).ToString("0.00") & "%"
                    Stability_Flag = False
                End If
                If StabilizationCriterium_Flag Then GetStabilizationDeltaWeight()
                Do_Outputs()
            Catch ex As Exception
                If ex.Message = "Please initialize and open port before using this method" Then
                    m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                Else
                    Print_Log_A2D_Wgt("Do_A1mainLoop: " & ex.Message)
                    CommunicationTest("Do_A1mainLoop", ex)
                End If
            End Try
        Catch ex As Exception
            Print_Log_A2D_Wgt("Do_A1mainLoop: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The sensors window's read (on opening) and save; the end of the password's countdown locks
    ''' the parameters again (Ctrl+P asks for the password anew).
    ''' </summary>
    Private Sub Do_Sensors_And_Password_Flags()
        If Flag_Read_Sensors_parameters Then
            Flag_Read_Sensors_parameters = False
            Frm_Sensors.Read_Sensors_parameters()
        End If
        If Flag_Save_To_Board_Sensors_parameters Then
            Flag_Save_To_Board_Sensors_parameters = False
            Get_Right_To_Save()
            Frm_Sensors.SaveToBoard_Sensors_parameters()
        End If
        If ParamLockPW.Flag_Msg_NO Then
            ParamLockPW.Flag_Msg_NO = False
            TimerPasswordTimeout.Enabled = False
            LbLTimeoutMessage.Text = ""
            ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
            ParamLockPW.iStartTimeCurrentPassword = 0
            ParamLockPW.iPARAM_LOCK_Status = 3
            Lock_OR_Unlock_parameters(False)
        End If
    End Sub

End Class
