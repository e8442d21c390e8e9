' Handles first-time startup of the calibration form and keeps the load inputs and the resolution
' list consistent. On its first activation the form picks a communication driver, tries ports read
' from file until one answers as the card, loads the calibration parameters and waits for the
' splash form to close. It then shows step 1 and starts weight reading. The maximum-load and
' capacity text handlers check their ranges and that capacity is at least the maximum load. On
' success, Do_AutoResolution turns the maximum load into a 1-2-5 range through
' Get_Current_Resolution and fills CbxResolution through Do_Resolution_Array. DecSym and
' Activated_form_Flag, set during startup, are read by the later handlers.
Partial Public Class frm_LCIC_4CH_CALIB
    Inherits System.Windows.Forms.Form

 #Region " Windows Form Designer generated code "

#End Region



    ''' <summary>
    ''' Only the label text is set on every activation. Activated_form_Flag is set before the
    ''' message boxes, the port loop and the DoEvents wait, so an Activated event raised during
    ''' those steps stops at the guard and does not run the startup again.
    ''' </summary>
    Private Sub Calib_ACtivate()

        zast2.LBLClick.Text = "Click here to continue"
        Dim iUartBaudRate As Integer = 115200

        If Activated_form_Flag Then Exit Sub

        Dim File_Name As String = "..\UseSerialPortOnly.txt"
        iErrLogFileCounter = 0
        LbLbtnNLAdjustment.Text = ""
        LbLbtnNLAdjustment.BackColor = Me.BackColor
        Color_Data_Changed = Color.LightBlue
        ContinueMode = True
        Me.Visible = False
        Activated_form_Flag = True
        ' The main loop stays off while the start talks to the board (Ctrl+E runs it again); do_A2D_WGT
        ' starts the loop again.
        TimerMainLoop.Enabled = False
        Dim OS_Name As String

        Init_Labels()
        Init_ReadAfterSave_Flag(1)
        F_SEL_PRT.ShowAllPorts()
        Create_Coll()
        Dim iPort_number As Integer
        Dim i_File_Number As Integer

        toolTip1.SetToolTip(Me.txtZeroBalance_REAL, TipZeroBalance)
        toolTip1.SetToolTip(Me.LbLZeroBalance, TipZeroBalance)

        ' Numbers here are built and parsed as strings with "." as the separator, for example the
        ' resolution steps, so any other system decimal symbol ends the application.
        DecSym = Get_DecSymbol

        If DecSym <> "." Then
            Update_PW_Timeout()
            MessageBox.Show(TheDecimalSymbol, cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Do_End_Application()
        End If

        TmrLCIC_ResponceSimulator.Enabled = True
        GrBoxParameters.Enabled = True


        Me.Visible = False


        OS_Name = GetOSVersion()
        ' GetLCIC_Driver_Type is asked only on WinXP; every other system goes straight to the
        ' serial port driver.
        If OS_Name = "WinXP" Then
            Driver_TYPE = GetLCIC_Driver_Type()
        Else
            Driver_TYPE = "COM"
        End If

        Select Case Driver_TYPE
            Case "USB"
                GetUSB_Serial_Numbers()
            Case "COM"
            ' Any driver type other than USB or COM means no usable driver was found. The marker
            ' file then decides whether the user is asked at all.
            Case Else
                If Not System.IO.File.Exists(File_Name) Then
                    Update_PW_Timeout()
                    Dim result As System.Windows.Forms.DialogResult = _
                        MessageBox.Show _
                        (
"LCIC driver is not installed." & vbCrLf & _
"In this case you can't use a USB port to communicate LCIC-4CH with PC." & vbCrLf & _
"Options:" & vbCrLf & _
"        Visit our site: http://www.vendor.example to read manual how to install LCIC driver." & vbCrLf & _
"        Click 'Yes' if you want to use Serial Communicatons Port only." & vbCrLf & _
"        Click 'No' to terminate the application.", _
cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                    Update_PW_Timeout()

                    If result = System.Windows.Forms.DialogResult.No Then
                        m_CommPort.Close()
                        Do_End_Application()
                    Else

                        ' Writing the marker file makes later startups take the Else branch and
                        ' use COM without asking again.
                        Driver_TYPE = "COM"
                        i_File_Number = FreeFile()
                        FileOpen(i_File_Number, File_Name, OpenMode.Output)
                        PrintLine(i_File_Number, "UseSerialPortOnly")
                        FileClose(i_File_Number)

                    End If

                Else
                    Driver_TYPE = "COM"
                End If
        End Select
        ' The port object needs the final driver type before the port loop below probes any port.
        m_CommPort.sPortType = Driver_TYPE

        'Set dt default values here

        txtA2D_Fast.Text = ""
        txtA2D_Wgt_Aver.Text = ""
        txtA2D_Fast.Visible = False
        txtA2D_Wgt_Aver.Visible = False
        txtA2D_Wgt_Aver.Text = 0

        iFirstRS485Address = 9999

        ' The initial value is replaced on the first pass, because Get_Port_NumberFromFile is read
        ' at the top of every pass.
        iPort_number = ciFlag_StartZeroNLSAStatus
        Do
            iUartBaudRate = 115200
            iPort_number = F_SEL_PRT.Get_Port_NumberFromFile()
            ' A port number outside 1..255 ends the loop. A port that Is_LCIC_Port confirms also
            ' ends it. A rejected port is marked and the selection form is reset, and then the
            ' next pass reads the file again.
            If iPort_number >= 1 And iPort_number <= 255 Then

                Flag_AppLSupports_NonLinearScale = GetAppLSupports_NonLinearScale()

                iFirstRS485Address = iFirstRS485Address
                ' Only when iFirstRS485Address is 999 is the port taken and saved without probing.
                ' Otherwise Is_LCIC_Port must confirm the port first.
                If iFirstRS485Address = 999 Then
                    m_LCICPort = iPort_number
                    F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                Else
                    If F_SEL_RS485Address Is Nothing Then
                    Else
                        F_SEL_RS485Address.Hide()
                    End If

                    If Is_LCIC_Port(iPort_number) Then
                        MasterForm_Flag = True
                        m_LCICPort = iPort_number
                        F_SEL_PRT.Save_LastPort_Config(m_LCICPort)
                        Exit Do
                    Else
                        Update_PW_Timeout()

                        MessageBox.Show(sPortIsNotConnected2Card & vbCr & SelectAnotherPort, _
                                          sError, _
                                         MessageBoxButtons.OK)
                        Update_PW_Timeout()

                        ' Flagging the port in COMM_PortsNotLCIC_WIM and redrawing the list with
                        ' ShowPorts(0) marks it for the user. The button state is reset so that
                        ' another port can be chosen before the next read.
                        F_SEL_PRT.COMM_PortsNotLCIC_WIM(iPort_number) = 1
                        F_SEL_PRT.ShowPorts(0)


                        F_SEL_PRT.btnUserAction.Text = cClick_when_Disconnected
                        F_SEL_PRT.btnStart.Enabled = False
                        F_SEL_PRT.ManualSelectedPort_flag = False
                    End If
                End If
            Else
                Exit Do
            End If
        Loop
        ' Read again after the loop, because the loop sets this flag only on passes with an
        ' in-range port.
        Flag_AppLSupports_NonLinearScale = GetAppLSupports_NonLinearScale()

        App_To_ErrorLogFile(Me.Text, 0)

        F_SEL_PRT.Top = 0
        F_SEL_PRT.Left = 580
        LbLShortPortName.Text = sShortPortName

        ' BackCalibUnit and Read_All_Calib_Parameters run with the caption saved beforehand, and
        ' the saved caption is written back afterwards.
        gCaption_origin = Me.Text
        ' Only 115200 is ever assigned to iUartBaudRate, so the label shows that rate.
        LbLBaudRate.Text = iUartBaudRate
        BackCalibUnit()
        Read_All_Calib_Parameters(1)
        Get_ParamLock_Status()
        Me.Text = gCaption_origin

        zast2.ProgressBar1.Value = zast2.ProgressBar1.Maximum
        Delay(200)
        F_SEL_PRT.Close()

        zast2.ProgressBar1.Value = zast2.ProgressBar1.Maximum
        zast2.ProgressBar1.Visible = False
        zast2.btnOk.Visible = True

        ' Width and Height are integers, so each product is rounded back. For example, 400 becomes
        ' 480.
        zast2.Width *= 1.2
        zast2.Height *= 1.2

        zast2.Refresh()

        zast2.btnOk.Focus()
        ' Blocks here, polling every 10 ms, until Zast_Close_Flag is true. DoEvents lets other
        ' handlers run in the meantime, including one that can set the flag.
        Do Until Zast_Close_Flag
            Delay(10)
            Application.DoEvents()
        Loop

        zast2.Visible = False
        Update_btnNLAdjustment()

        ' Step 1 is set up while the form is still hidden. The form is shown right after.
        Show_Step_Number(1)

        Me.Visible = True
        btnNext.Focus()
        Me.Focus()
        A2D_WGT_Flag = True

        Activated_form_End_Flag = True

        DLED_Weight.Text = "9999999"
        toolTip1.SetToolTip(Me.txtCalibCounter, "Calibration Counter")

        If Set_Serial_Number() Then
            Timing_Flag = True
        End If

        ' The non-linear adjustment is opened only when GetAppLSupports_NonLinearScale reported
        ' support.
        If Flag_AppLSupports_NonLinearScale Then
            Do_CTRL_OpenCalibAJUST2()
        End If

        LocateGrShowAllChannels()

        Read_Auto_ZeroMinMax_Parameters()
        ' Flag_Ready is set just before do_A2D_WGT, which is the call that restarts the main loop
        ' that was disabled above.
        Flag_Ready = True
        do_A2D_WGT()
    End Sub

    ''' <summary>
    ''' Fires on every activation. Calib_ACtivate's own guard limits the startup work to the first
    ''' one.
    ''' </summary>
    Private Sub frm_LCIC_WIM_CALIB_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Calib_ACtivate()
    End Sub

    ''' <summary>
    ''' Returns True only when both texts are numeric, capacity is at most cMaxFullLoadCell, maximum
    ''' load is at least 3, and capacity is at least the maximum load. The failure text is left in
    ''' LbLNext. Yellow backgrounds set by earlier failures are reset to white only on success.
    ''' </summary>
    Private Function Validation_test() As Boolean
        Dim Errors_Descriptioni As String
        Dim fReal_LoadCellsCapacity As Single
        Dim fReal_MaximumLoad As Single
        Dim BackColor_dt As Color
        Dim Valid_Data_Flag As Boolean
        Dim Error_Message_Value As String
        Valid_Data_Flag = True

        Errors_Descriptioni = ""

        'Check Capacity string for Number, and for value <= 160000

        If IsNumeric2(txtLoadCellsCapacity.Text) Then
            fReal_LoadCellsCapacity = Convert.ToSingle(txtLoadCellsCapacity.Text)
            If fReal_LoadCellsCapacity > cMaxFullLoadCell Then
                ' Plain assignment, not append. A too-large capacity is reported without turning
                ' its box yellow, and its description alone is enough to skip the
                ' capacity-versus-load comparison below.
                Errors_Descriptioni = gsErrorString1.Replace("XXXXX", cMaxFullLoadCell) & " " & Cbx_Unit.Text
                Valid_Data_Flag = False
            End If
        Else
            Errors_Descriptioni &= txtLoadCellsCapacity.Text & gsValueNotNumeric & vbCr
            txtLoadCellsCapacity.BackColor = Color.Yellow
            Valid_Data_Flag = False
        End If

        'Check MaximumLoad string for Number, and for value >= 3

        If IsNumeric2(txtMaximumLoad.Text) Then
            fReal_MaximumLoad = Convert.ToSingle(txtMaximumLoad.Text)
            ' A maximum load below 3 returns at once and also disables step 2. The capacity checks
            ' above have already run, but their message is replaced.
            If fReal_MaximumLoad < 3 Then
                txtMaximumLoad.BackColor = Color.Yellow
                Error_Message_Value = gsMustBeAtLeast

                Error_Message_Value = gsMustBeAtLeast.Replace("XXXXX", LbLMaximumLoad.Text)
                Error_Message_Value = Error_Message_Value.Replace("YYYYY", 3)

                LbLNext.Text = Error_Message_Value
                Do_EnDis_ableStep2(False, Me.txtMaximumLoad)
                Valid_Data_Flag = False
                Return False
            End If
        Else
            Errors_Descriptioni &= txtMaximumLoad.Text & gsValueNotNumeric & vbCr
            txtMaximumLoad.BackColor = Color.Yellow
            Valid_Data_Flag = False
        End If

        ' The comparison runs only when both values were parsed and capacity was in range. For
        ' example, capacity 1000 with load 1200 fails here, turns both boxes yellow and shows
        ' csMaxAppliedCapacity.
        If Errors_Descriptioni <> "" Then
            Valid_Data_Flag = False
        Else
            'Next by default
            If fReal_LoadCellsCapacity >= fReal_MaximumLoad Then
                BackColor_dt = txtMaximumLoad.BackColor
                If BackColor_dt.Equals(Color.Yellow) Then
                    txtMaximumLoad.BackColor = Color.White
                End If

                BackColor_dt = txtLoadCellsCapacity.BackColor
                If BackColor_dt.Equals(Color.Yellow) Then
                    txtLoadCellsCapacity.BackColor = Color.White
                End If

                Valid_Data_Flag = True
            Else
                Errors_Descriptioni = Messages.csMaxAppliedCapacity
                txtLoadCellsCapacity.BackColor = Color.Yellow
                txtMaximumLoad.BackColor = Color.Yellow
                Valid_Data_Flag = False
                LbLNext.Text = Errors_Descriptioni
            End If
        End If

        If Valid_Data_Flag = False Then
            LbLNext.Text = Errors_Descriptioni
        End If

        Return Valid_Data_Flag
    End Function

    ''' <summary>
    ''' Takes only a sender and carries no Handles clause. It applies the maximum-load range checks
    ''' and, when the load fits the capacity, enables step 2 and rebuilds the resolution list. It
    ''' does nothing until startup has set Activated_form_Flag.
    ''' </summary>
    Private Sub txt_MaximumLoad_TextChanged(ByVal sender As Object)

        If Not Activated_form_Flag Then Exit Sub

        Dim s_point As String = ""
        Dim fMaximumLoad As Single
        Dim Error_Message_Value As String
        Try
            ' s_point collects one mark per checkpoint passed, so an exception report shows how
            ' far the handler got. For example, "1235" means the upper-bound check was reached.
            s_point &= "1"

            txtMaximumLoad.BackColor = Color.White


            If IsNumeric2(txtMaximumLoad.Text) Then

                s_point &= "2"
                fMaximumLoad = Convert.ToDouble(txtMaximumLoad.Text)
                s_point &= "3"
                ' As in Validation_test, exactly 3 is accepted.
                If fMaximumLoad < 3 Then

                    s_point &= "4"
                    txtMaximumLoad.BackColor = Color.Yellow
                    Error_Message_Value = gsMustBeAtLeast

                    Error_Message_Value = gsMustBeAtLeast.Replace("XXXXX", LbLMaximumLoad.Text)
                    Error_Message_Value = Error_Message_Value.Replace("YYYYY", 3)


                    LbLNext.Text = Error_Message_Value
                    Do_EnDis_ableStep2(False, Me.txtMaximumLoad)
                    Exit Sub
                End If
                s_point &= "5"
                ' Like the lower bound, this branch exits, so the capacity comparison
                ' below does not run.
                If fMaximumLoad > cMaxLoadApplied Then

                    s_point &= "6"
                    txtMaximumLoad.BackColor = Color.Yellow
                    LbLNext.Text = "Value must be <= " & cMaxLoadApplied & " " & Cbx_Unit.Text
                    Do_EnDis_ableStep2(False, Me.txtMaximumLoad)
                    Exit Sub
                Else

                    ' sCurMaximumLoad_last holds the latest in-range text. An earlier invalid
                    ' sample weight is re-tested against the new load, and the flag clears once
                    ' MaxLoadWeight_Test passes.
                    s_point &= "7"
                    sCurMaximumLoad_last = txtMaximumLoad.Text
                    If Invalid_sample_weight_Flag Then
                        Invalid_sample_weight_Flag = Not MaxLoadWeight_Test()
                    End If
                End If

                If IsNumeric2(txtLoadCellsCapacity.Text) Then

                    s_point &= "8"
                    ' Capacity minus load must be zero or more. For example, capacity 500 with
                    ' load 500 passes and rebuilds the resolutions; with load 600 it fails, shows
                    ' a message and disables step 2.
                    If Convert.ToDouble(txtLoadCellsCapacity.Text) - Convert.ToDouble(txtMaximumLoad.Text) >= 0 Then
                        s_point &= "A"
                        Do_EnDis_ableStep2(True, Me.txtMaximumLoad)
                        Do_AutoResolution()
                    Else
                        s_point &= "B"
                        txtLoadCellsCapacity.BackColor = Color.Yellow
                        txtMaximumLoad.BackColor = Color.Yellow
                        LbLNext.Text = Messages.csMaxAppliedCapacity
                        Update_PW_Timeout()
                        MessageBox.Show(Messages.csMaxAppliedCapacity, sError & "! " & csInvalid_Data, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Update_PW_Timeout()

                        Do_EnDis_ableStep2(False, Me.txtMaximumLoad)
                        txtLoadCellsCapacity.BackColor = Color.White

                    End If
                End If
            Else
                s_point &= "C"
                Do_EnDis_ableStep2(False, Me.txtMaximumLoad)
            End If


            Try
                s_point &= "D"

                ' Do_BackColor compares the sender with fCurMaximumLoad. Its result decides
                ' whether the new text is recorded in fCurMaximumLoad_new and whether
                ' b_MaximumLoad_Flag is set.
                If Do_btnNext_EnableStatus(sender, csInvalid_Data) Then
                    s_point &= "E"

                    If Do_BackColor(sender, fCurMaximumLoad) Then
                        fCurMaximumLoad_new = sender.Text
                        s_point &= "F"
                        b_MaximumLoad_Flag = True
                    Else
                        s_point &= "G"
                        b_MaximumLoad_Flag = False
                    End If
                Else


                End If

            Catch exc As Exception
                s_point &= "H"
                Print_Exceptions(sender.name & " TextChanged", exc.Message)
            End Try


        Catch exc As Exception
            s_point &= "J"
            Print_Exceptions("txtMaximumLoad TextChanged " & s_point, exc.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Txt_box_Changed gets the field width 4, the capacity limit and the previous value. The
    ''' stored new capacity and the "next" prompt are updated only when the text is numeric and the
    ''' full Validation_test passes.
    ''' </summary>
    Private Sub txtLoadCellsCapacity_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtLoadCellsCapacity.TextChanged


        Txt_box_Changed(sender, 4, cMaxFullLoadCell, fCurLoadCellsCapacity_old)


        If IsNumeric2(sender.text) Then
            fCurLoadCellsCapacity_new = sender.text
            If Validation_test() Then
                LbLNext.Text = cNext2
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rounds MaxValue up to a 1-2-5 step string. For values below 1 it uses the count of zeros
    ''' after the point, and for values of 1 or more it uses the number of integer digits, which
    ''' GetRightZeros returns as a negative number. Zero or negative input gives "", which callers
    ''' treat as not numeric.
    ''' </summary>
    Private Function Get_Current_Resolution(ByVal MaxValue As Double) As String
        Dim Number As Double
        Dim resolution As String
        Dim RightZerosNumber As Integer
        If MaxValue <= 0 Then Return ""

        Number = MaxValue
        RightZerosNumber = GetRightZeros(Number)

        If RightZerosNumber >= 0 Then
            resolution = Get_RightZeroResolution(Number, RightZerosNumber)
        Else
            resolution = Get_IntegerResolution(Number, -(RightZerosNumber))
        End If

        If DecSym <> "." Then
            Return resolution.Replace(".", DecSym)
        Else
            Return resolution
        End If

    End Function
    ''' <summary>
    ''' IntegerNumber is the number of integer digits. The candidates are 1, 2 and 5 followed by
    ''' IntegerNumber-1 zeros. For example, 24 has 2 digits, giving 10, 20 and 50; 24 is above 20,
    ''' so "50" is returned. A value above the 5 step gets the cD_WIM_THESHOLD_N prefix with the
    ''' same zeros.
    ''' </summary>
    Private Function Get_IntegerResolution(ByVal Number As Double, ByVal IntegerNumber As Integer) As String
        Dim sNumber As String = Number.ToString("0.000")
        sNumber = sNumber.Substring(0, IntegerNumber + 1)

        If IntegerNumber > 0 Then
            If IntegerNumber = 1 Then
                sNumber = ""
            Else
                sNumber = Space(IntegerNumber - 1).Replace(" ", "0")
            End If

            Dim cD_WIM_THESHOLD_N_real As String = cD_WIM_THESHOLD_N & sNumber
            Dim d5_real As String = "5" & sNumber
            Dim d2_real As String = "2" & sNumber
            Dim d1_real As String = "1" & sNumber

            Dim epsilon_real As Double = Convert.ToDouble(cD_WIM_THESHOLD_N_real)
            Dim d5 As Double = Convert.ToDouble(d5_real)
            Dim d2 As Double = Convert.ToDouble(d2_real)
            Dim d1 As Double = Convert.ToDouble(d1_real)

            If Number > d5 Then
                Return cD_WIM_THESHOLD_N_real
            ElseIf Number > d2 Then
                Return d5_real
            ElseIf Number > d1 Then
                Return d2_real
            Else
                Return d1_real
            End If
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' The prefix is the formatted number cut after "0." and its leading zeros. Appending "1",
    ''' "05", "02" and "01" gives the next decade and the 5, 2 and 1 steps. For example, 0.0012 has
    ''' 2 zeros, so the prefix is "0.0" and the steps are 0.01, 0.005, 0.002 and 0.001; 0.0012 is
    ''' above 0.001, so "0.002" is returned.
    ''' </summary>
    Private Function Get_RightZeroResolution(ByVal Number As Double, ByVal RightZerosNumber As Integer) As String
        Dim sNumber As String = Number.ToString("0.000000000")


        If RightZerosNumber >= 0 Then
            sNumber = Number.ToString("0.000000000")
            sNumber = sNumber.Substring(0, RightZerosNumber + 1)

            Dim d1_real As String = sNumber & "1"
            Dim d5_real As String = sNumber & "05"
            Dim d2_real As String = sNumber & "02"
            Dim d1_real1 As String = sNumber & "01"

            Dim d1 As Double = Convert.ToDouble(sNumber & "1")
            Dim d5 As Double = Convert.ToDouble(sNumber & "05")
            Dim d2 As Double = Convert.ToDouble(sNumber & "02")
            Dim d1_1 As Double = Convert.ToDouble(sNumber & "01")
            ' With no zeros the prefix is only "0", with no point, so the appended strings would
            ' not form the intended steps. The steps 1, 0.5, 0.2 and 0.1 are set directly instead.
            If RightZerosNumber = 0 Then
                d1_real = "1"
                d5_real = "0.5"
                d2_real = "0.2"
                d1_real1 = "0.1"
                d1 = 1
                d5 = 0.5
                d2 = 0.2
                d1_1 = 0.1
            End If
            If Number > d5 Then
                Return d1_real
            ElseIf Number > d2 Then
                Return d5_real
            ElseIf Number > d1_1 Then
                Return d2_real
            Else
                Return d1_real1
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' For values below 1, returns the number of zeros right after the point. For example, 0.0012
    ''' formats as "0.001200000000", the first non-zero character is at index 4, and the result is
    ''' 4-2 = 2. For values of 1 or more, returns minus the position of the point, which is the
    ''' integer digit count. For example, 24 gives -2.
    ''' </summary>
    Private Function GetRightZeros(ByVal d_Number As Double) As Integer
        Dim s_Number As String = d_Number.ToString("0.000000000000")
        If DecSym <> "." Then s_Number.Replace(".", DecSym)
        Dim lLength As Integer = s_Number.Length
        Dim s_Number2 As String = Math.Abs(d_Number)
        If Convert.ToDouble(s_Number2) < 1 Then

            Dim i As Integer
            GetRightZeros = 0
            For i = 2 To lLength - 1
                If s_Number.Substring(i, 1) <> "0" Then
                    i = i - 2
                    Exit For
                End If
            Next i
            ' If the For loop finds no non-zero character it runs to the end, and i then equals
            ' the string length.
            Return i
        ElseIf Convert.ToDouble(s_Number2) > 0 Then
            GetRightZeros = -(s_Number.IndexOf(DecSym, 0))

        Else
            GetRightZeros = -999
        End If
       

    End Function


    ''' <summary>
    ''' Fills CbxResolution from Min_Resolution up to Max_Resolution in 1-2-5 order. It keeps the
    ''' combo's previous value when that value was among the steps, and otherwise selects the
    ''' maximum. Nothing is filled if the minimum exceeds the maximum, and equal bounds give a
    ''' single item.
    ''' </summary>
    Public Sub Do_Resolution_Array(ByVal Min_Resolution As String, ByVal Max_Resolution As String)
        Dim next_resolution As String

        If Convert.ToSingle(Min_Resolution) > Convert.ToSingle(Max_Resolution) Then Exit Sub
        Dim dNext_resolution As Double
        Dim dcurrent_resolution As Double
        Dim dmax_resolution As Double
        Dim i As Integer
        Dim sCbxResolution_curValue As String
        Dim p As Integer
        Dim currResolution_flag As Boolean
        Dim sNext_resolution As String

        currResolution_flag = False
        sCbxResolution_curValue = CbxResolution.Text
        dmax_resolution = Convert.ToDouble(Max_Resolution)
        Dim sResolutionArray(0 To 1) As String

        i = 0
        CbxResolution.Items.Clear()
        sResolutionArray(i) = Min_Resolution
        CbxResolution.Items.Add(sResolutionArray(i))
        next_resolution = Min_Resolution
        Do While next_resolution <> Max_Resolution
            dcurrent_resolution = Convert.ToDouble(next_resolution)
            i += 1

            sNext_resolution = Min_Resolution
            ' A step containing the digit "2" is multiplied by 2.5, and any other step by 2, which
            ' walks 1, 2, 5, 10. For example, 0.002 gives 0.005, then 0.01, 0.02, 0.05 and 0.1.
            p = next_resolution.IndexOf("2", 0)

            If p >= 0 Then
                dNext_resolution = dcurrent_resolution * 2.5
            Else
                dNext_resolution = dcurrent_resolution * 2
            End If

            ' Only steps below the maximum are checked here. If the previous value equals the
            ' maximum, the Else branch below selects that same value anyway.
            If dcurrent_resolution = CDbl(sCbxResolution_curValue) Then currResolution_flag = True

            ReDim Preserve sResolutionArray(0 To i)
            sResolutionArray(i) = dNext_resolution
            CbxResolution.Items.Add(sResolutionArray(i))
            ' A tolerance is used because the steps are products of doubles. The loop ends only
            ' when a step meets the maximum, which happens when both ends lie on the same 1-2-5
            ' sequence.
            If Math.Abs(dNext_resolution - dmax_resolution) < 0.000001 Then
                If currResolution_flag Then
                    CbxResolution.Text = sCbxResolution_curValue
                Else
                    CbxResolution.Text = sResolutionArray(i)
                End If

                Exit Do
            End If
            dcurrent_resolution = dNext_resolution
            next_resolution = dcurrent_resolution.ToString("0.0000000000")

        Loop

    End Sub

    ''' <summary>
    ''' The range runs from maximum load / 50000 to maximum load / 1000, each rounded up to a 1-2-5
    ''' step. For example, load 100 gives 0.002 and 0.1, so the list is 0.002 to 0.1.
    ''' </summary>
    Private Sub Do_AutoResolution()

        Dim sCurrent_resolution_minimum, sCurrent_resolution_maximum As String
        Dim dCurrent_resolution_minimum, dCurrent_resolution_maximum, dCurrent_resolution_absolute_minimum, dMinResolution_coeff, dMaxResolution_coeff As Double
        dMinResolution_coeff = Convert.ToDouble(txtMaximumLoad.Text) / 50000

        dMaxResolution_coeff = Convert.ToDouble(txtMaximumLoad.Text) / 1000
        dCurrent_resolution_absolute_minimum = 0.0001

        'Correct limits
        sCurrent_resolution_minimum = Get_Current_Resolution(dMinResolution_coeff)
        If IsNumeric2(sCurrent_resolution_minimum) Then
            dCurrent_resolution_minimum = Convert.ToDouble(sCurrent_resolution_minimum)
            ' The minimum is raised to at least 0.0001 and the maximum is capped at 50, so both
            ' limits stay on the 1-2-5 sequence.
            If dCurrent_resolution_minimum < dCurrent_resolution_absolute_minimum Then
                dCurrent_resolution_minimum = dCurrent_resolution_absolute_minimum
            End If
        Else
            Exit Sub
        End If

        sCurrent_resolution_maximum = Get_Current_Resolution(dMaxResolution_coeff)
        If IsNumeric2(sCurrent_resolution_maximum) Then
            dCurrent_resolution_maximum = Convert.ToDouble(sCurrent_resolution_maximum)
            If dCurrent_resolution_maximum > 50 Then
                dCurrent_resolution_maximum = 50
            End If
        Else
            Exit Sub
        End If
        ' The Double limits are passed to String parameters and converted on the call.
        Do_Resolution_Array(dCurrent_resolution_minimum, dCurrent_resolution_maximum)
    End Sub

    ''' <summary>
    ''' Each step shown is recorded with Do_current_protocoll first. Only steps 1 to 5 exist, and
    ''' any other number is reported through Print_Exceptions.
    ''' </summary>
    Public Sub Show_Step_Number(ByVal step_number As Byte)
        Do_current_protocoll("Step " & step_number)

        Select Case step_number
            Case 1
                Show_Step_1()
            Case 2
                Show_Step_2()
            Case 3
                Show_Step_3()
            Case 4
                Show_Step_4()
            Case 5
                Show_Step_5()
            Case Else
                Print_Exceptions("CurStep = " & step_number & " not exists", "Show step number")
        End Select

    End Sub
End Class
