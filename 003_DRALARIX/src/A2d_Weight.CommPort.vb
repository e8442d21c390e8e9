' Handles the serial link to the controller and keeps the weighing form's progress bars, messages
' and menus in step with it. The port methods share m_CommPort, m_LCICPort and iBaudRateCur:
' Listen_Comm_Port records the port and baud and opens through OpenPort, and later exchanges such
' as Get_Response_From_LCIC2 and Do_Suspend_Resune close and reopen with those stored values.
' Replies are read with ReadCOM and then taken from InputStreamString, and read exceptions are
' often swallowed so that whatever did arrive is still inspected. The remaining helpers keep a
' stack of error messages, show a setpoint hint on mouse moves, validate text boxes and wait while
' pumping window messages.
Option Strict Off 
Option Explicit On 

Imports System.Threading
Imports System.Configuration.Install
Imports System.Runtime.InteropServices
Imports NineRays.Win.Widgets

#Disable Warning BC42016 ' Implicit conversion from 'String' to 'Double'.

Partial Public Class A2d_Weight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with LbLStatus.Text in Do_Suspend_Resune to decide whether Stop stays disabled
    ''' after the port is reopened.
    ''' </summary>
    Private Const csIDLE As String = "IDLE"

    ''' <summary>
    ''' Used by Set_Board_in_Gen_Mode as its time limit in milliseconds, so the probe gives up after
    ''' 2000 ms.
    ''' </summary>
    Private Const cFastModeBlockSize As Integer = 2000


    ''' <summary>
    ''' Reopens the port, writes CommandString, waits 20 ms and reads ResponseLength bytes. A read
    ''' that times out rewrites the command, up to five writes in all. It returns True once a write
    ''' succeeds, even if the reply is empty, and returns False only when the write or the reopen
    ''' throws.
    ''' </summary>
    Private Function Get_Response_From_LCIC2(ByVal CommandString As String, ByVal ResponseLength As Integer, ByRef ResponseString As String) As Boolean

        Try
            m_CommPort.Close()
            A2D_WGT_Flag = True
            ' Close then Open gives each exchange a freshly opened port at the current baud, using
            ' the same line settings as OpenPort: 8 data bits, no parity and 1 stop bit.
            m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)

            Dim timer_Delay_Interval As Long = 0
            Dim X As Integer = 0

            While True
                X = X + 1
                Try
                    m_CommPort.WriteCOM(CommandString)
                    Application.DoEvents()
                    Thread.Sleep(20)

                    Try

                        m_CommPort.ReadCOM(ResponseLength)

                    Catch ex As Exception
                        ' A retry is chosen only by this exact message text. Any other read error
                        ' falls through and takes whatever is in the input string.
                        If ex.Message = "Read Error: Timeout error" Then
                            If X < 5 Then
                                ' Jumps to the end of the loop body so the next pass writes the
                                ' command again. When X reaches 5, the timeout falls through and
                                ' the partial reply is used.
                                GoTo again
                            End If
                        Else
                        End If

                    End Try

                    Try
                        ' If reading the input string throws, ResponseString keeps the value the
                        ' caller passed in.
                        ResponseString = m_CommPort.InputStreamString
                    Catch exx As Exception

                    End Try


                    ' The port is closed after every completed exchange, so callers must reopen it
                    ' before any further write.
                    m_CommPort.Close()
                    Return True
                Catch ex As Exception
                    Return False

                End Try
again:
            End While

        Catch ex As Exception
            ResponseString = ""
            m_CommPort.Close()
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Fixes the baud at 115200 for both the current and PC values, opens the port and then only
    ''' listens. It returns True only when the controller sent something unprompted. A failed open,
    ''' a timeout or any other exception ends with the Boolean default, False.
    ''' </summary>
    Public Function Listen_Comm_Port(ByVal port As Integer, ByRef FirstLCIC_WIM_response As String) As Boolean
        Try
            m_LCICPort = port
            iBaudRateCur = 115200
            iBaudRateCurPC = iBaudRateCur


            'set appropriate com-port mscomm setup 

            If Me.OpenPort(port, iBaudRateCur) = True Then

                m_CommPort.Port = port
                ' Nothing has been written yet, so this read can only catch text the controller
                ' sends on its own, up to 50 bytes.
                m_CommPort.ReadCOM(50)

                Thread.Sleep(30)
                FirstLCIC_WIM_response = m_CommPort.InputStreamString
                If FirstLCIC_WIM_response <> "" Then
                    Return True
                Else
                    Return False
                End If
            End If


        Catch ex As Exception
            If ex.Message = "Read Error: Timeout error" Then
                Return False
            Else
            End If
        End Try
    End Function

    ''' <summary>
    ''' With Virtual_LCIC_Flag set, no port is touched and the Boolean default False comes back.
    ''' Otherwise any exception while closing or opening also returns False.
    ''' </summary>
    Public Function OpenPort(ByVal port As Integer, ByVal iBaudRate As Integer) As Boolean
        If Virtual_LCIC_Flag = False Then
            Try
                m_CommPort.Close()
                m_CommPort.Port = port
                ' sPortType is read after Port is assigned, so the type reflects the newly chosen
                ' port.
                If m_CommPort.sPortType = "COM" Then
                    m_CommPort.Open(port, iBaudRate, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                Else
                    ' Non-COM devices are picked by serial number with a zero-based index, so port
                    ' 1 uses Serial_Number(0).
                    m_CommPort.SerialNumber = Serial_Number(port - 1)
                    m_CommPort.Open(port, iBaudRate, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                End If
                Return True

            Catch ex As Exception
                Return False
            End Try
        Else
        End If

    End Function

    ''' <summary>
    ''' Closes the shared m_CommPort whatever port number is passed. With Virtual_LCIC_Flag set it
    ''' does nothing and returns False.
    ''' </summary>
    Public Function ClosePort(ByVal port As Integer) As Boolean
        If Virtual_LCIC_Flag = False Then
            Try
                m_CommPort.Close()

                Return True

            Catch ex As Exception
                Return False
            End Try
        Else
        End If

    End Function


    ''' <summary>
    ''' Advances three progress bars by the same step and clamps each at its Maximum. For example,
    ''' with Value 95, Maximum 100 and add_x 10, each bar is set to 100, and ProgressBar_0 and the
    ''' zast bar are hidden while the F_SEL_PRT bar stays visible.
    ''' </summary>
    Private Sub Add_Step_Show_ProgrBar(ByVal add_x As Integer)
        If (ProgressBar_0.Value + add_x) > ProgressBar_0.Maximum Then
            ProgressBar_0.Value = ProgressBar_0.Maximum
            ProgressBar_0.Visible = False
        Else
            ProgressBar_0.Value = ProgressBar_0.Value + add_x
            ProgressBar0.Refresh()
        End If

        If (F_SEL_PRT.ProgressBar1.Value + add_x) > F_SEL_PRT.ProgressBar1.Maximum Then
            F_SEL_PRT.ProgressBar1.Value = F_SEL_PRT.ProgressBar1.Maximum
        Else
            F_SEL_PRT.ProgressBar1.Value = F_SEL_PRT.ProgressBar1.Value + add_x
        End If

        If (zast.ProgressBar1.Value + add_x) > zast.ProgressBar1.Maximum Then
            zast.ProgressBar1.Value = zast.ProgressBar1.Maximum
            zast.ProgressBar1.Visible = False
        Else
            zast.ProgressBar1.Value = zast.ProgressBar1.Value + add_x
        End If
    End Sub

    ''' <summary>
    ''' Formats 2.5 with the current culture and takes the separator from the text. "2.5" gives ".",
    ''' and "2,5" gives the character at index 1, ",".
    ''' </summary>
    Private Function Get_DecSymbol() As String
        Dim a As Single
        Dim DecimalSymbol As String
        a = 2.5
        DecimalSymbol = a.ToString
        If DecimalSymbol = "2.5" Then
            Return "."
        Else
            Return DecimalSymbol.Substring(1, 1)
        End If
    End Function
    ''' <summary>
    ''' Classifies a controller reply by its first character only; the mode names themselves are
    ''' matched against sCard_version. It returns -10 for a leading line feed (code 10), -1 if
    ''' taking the first character throws, 9 for an LCIC-4CH prefix and -9 for an unknown L reply.
    ''' Otherwise it returns what Exit_From_XXX_mode gives for the matching mode.
    ''' </summary>
    Private Function Test_1st_Char(ByVal Card_Response As String) As Integer
        Dim Com_Code, card_ready As Integer
        Dim First_Char As String

        ' An empty reply leaves First_Char as Nothing, which matches no letter and goes to Case
        ' Else.
        If Card_Response.Length >= 1 Then
            Try
                First_Char = Card_Response.Substring(0, 1)
                If Asc(First_Char) = 10 Then Return -10
            Catch ex As Exception
                Return -1
            End Try
        End If


        Select Case First_Char

            Case "S"
                card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 9), "Sort-mode")
            Case "W"
                card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Wim-mode")
            Case "C"
                card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Cow-mode")
                ' A result of 3 moves on to the next C-named mode, trying Cow, CW, Catch, CHW and
                ' CAW in that order until some other value comes back.
                If card_ready = 3 Then
                    card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CW-mode")
                    If card_ready = 3 Then
                        card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "Catch-mode")
                        If card_ready = 3 Then
                            card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CHW-mode")
                            If card_ready = 3 Then
                                card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 7), "CAW-mode")
                            End If
                        End If
                    End If
                End If
            Case "F"
                ' F replies are split by whether sCard_version contains FLW-mode anywhere;
                ' otherwise a nine-character Fill-mode prefix is assumed.
                If sCard_version.IndexOf("FLW-mode") >= 0 Then
                    card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "FLW-mode")
                Else
                    card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 9), "Fill-mode")
                End If
            Case "L"
                If sCard_version.Substring(0, 8) = "LCIC-4CH" Then
                    card_ready = 9
                Else
                    If sCard_version.Substring(0, 3) = "Liw" Then
                        card_ready = Exit_From_XXX_mode(sCard_version.Substring(0, 8), "Liw-mode")
                    Else
                        card_ready = -9
                    End If

                End If
            Case Else
                ' sCard_version must have at least ten characters here. End_Application is reached
                ' only through the Wim-mode warning, because the other branch returns -10 first.
                If sCard_version.Substring(2, 8) = "Wim-mode" Then
                    MessageBox.Show("Controller is busy in Wim-mode." & vbLf & vbCr & "The program will terminate.", "Attention!!!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    Return -10
                End If

                End_Application()


        End Select

        Return card_ready

    End Function

    ''' <summary>
    ''' Sends every pending output in one write. Each channel 1 to 8 whose flag is 11 adds its
    ''' SentStringOut in channel order; for example, flags 2 and 5 give SentStringOut(2) &amp;
    ''' SentStringOut(5). The write is then logged and followed by a 100 ms pause.
    ''' </summary>
    Private Sub Do_Output()
        Dim X As Integer
        Dim TotalOutput As String = ""
        For X = 1 To 8
            If Output_button_Clicked_Flag2(X) = 11 Then
                Try
                    TotalOutput = TotalOutput & SentStringOut(X)
                    ' Resetting the flag right after queuing keeps the next call from sending the
                    ' same output again.
                    Output_button_Clicked_Flag2(X) = ciTruckStatusStop
                Catch ex As Exception
                    Print_Log_A2D_Wgt("Sub: Do_Output() " & ex.Message)
                End Try
            End If
        Next X


        If TotalOutput <> "" Then
            m_CommPort.WriteCOM(TotalOutput)
            Print_Log_A2D_Wgt("#" & LbLCounterD.Text & "    sTotalOutput =" & TotalOutput)
            Thread.Sleep(100)
        End If

    End Sub

    ''' <summary>
    ''' Only ports whose short name starts with SCI are polled, and the name needs at least three
    ''' characters. Each pass sends :999 plus a carriage return and reads up to 220 bytes. A failed
    ''' pass raises iCnt twice, so the third failure reaches 6 and returns False, which means at
    ''' most three writes.
    ''' </summary>
    Private Function Activate485_adress() As Boolean
        Dim sResponse As String
        Dim iBytes, iCnt As Integer
        Dim sRS232_485 As String

        sRS232_485 = sShortPortName
        iCnt = 0


        If sShortPortName.Substring(0, 3) = "SCI" Then
            While True
                m_CommPort.WriteCOM(":999" & vbCr)
                Thread.Sleep(10)
                Application.DoEvents()
                iCnt = iCnt + 1
                Try
                    iBytes = m_CommPort.ReadCOM(220)
                Catch ex As Exception
                End Try
                sResponse = m_CommPort.InputStreamString & ""
                ' A reply naming a mode means the controller already answers, so the address
                ' counts as active; a read that timed out is judged by what did arrive.
                If sResponse.IndexOf("-mode") > 0 Then
                    Return True
                End If

                ' OK must appear after the first character; a reply that starts with OK counts as
                ' a failed pass.
                If sResponse.IndexOf("OK") < 1 Then
                    iCnt = iCnt + 1
                    If iCnt >= 5 Then
                        Return False
                    End If
                Else
                    Exit While
                End If

            End While

            Return True
        Else
            Return True

        End If

    End Function
    Public Sub Read_Setpoint_parameters()
    End Sub

    ''' <summary>
    ''' Ignores events where the pointer has not moved. On the first of the four output rectangles
    ''' that holds the pointer, it saves the current error text, shows cSetpointMsg and starts
    ''' Timer1.
    ''' </summary>
    Private Sub Gr_Outputs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Gr_Outputs.MouseMove

        Dim i As Integer

        OutputXold = OutputX
        OutputYold = OutputY
        OutputX = e.X
        OutputY = e.Y
        If OutputXold = OutputX AndAlso OutputYold = OutputY Then Exit Sub

        ' Setpoint_is_defined_Flag(1) is cleared on every real move, so the check for rectangle 1
        ' is always false until it is set again below.
        Outputcounter = Outputcounter + 1
        Setpoint_is_defined_Flag(1) = False

        For i = 1 To 4

            If OutputX <= OutputRight(i) Then
                If OutputX >= OutputLeft(i) Then

                    If OutputY <= OutputBottom(i) Then
                        If OutputY >= OutputTop(i) Then

                            If Setpoint_is_defined_Flag(i) = False Then

                                ' Pushing the old text before replacing it lets
                                ' Get_from_Stack_Pop_ErrMsg restore it later. The cSetpointMsg
                                ' check keeps the hint itself from being pushed on each move
                                ' inside a rectangle.
                                If LbLErrorMessage.Text <> "" AndAlso LbLErrorMessage.Text <> cSetpointMsg Then
                                    Send_To_Stack_Push_ErrMsg(LbLErrorMessage.Text)
                                End If

                                If LbLErrorMessage.Text <> cSetpointMsg Then
                                    LastErrorMsg = LbLErrorMessage.Text
                                    LbLErrorMessage.Text = cSetpointMsg
                                End If


                                ' The first flag is set whichever rectangle matched.
                                Setpoint_is_defined_Flag(1) = True

                                Timer1.Enabled = True
                                Exit For

                            End If

                        End If
                    End If
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' The stack is one-based: slot 0 is never filled, and the top sits at iErrMessageStackSize.
    ''' After two pushes the size is 2 and the array holds three slots.
    ''' </summary>
    Private Sub Send_To_Stack_Push_ErrMsg(ByVal Value As String)

        iErrMessageStackSize = iErrMessageStackSize + 1
        ReDim Preserve sArrErrMessageStack(iErrMessageStackSize)
        sArrErrMessageStack(iErrMessageStackSize) = Value


    End Sub

    ''' <summary>
    ''' Returns Nothing on an empty stack. Otherwise it takes the top entry and shrinks the array by
    ''' one slot.
    ''' </summary>
    Private Function Get_from_Stack_Pop_ErrMsg() As String
        Dim s As String

        If iErrMessageStackSize > 0 Then
            s = sArrErrMessageStack(iErrMessageStackSize)
            iErrMessageStackSize = iErrMessageStackSize - 1
            ReDim Preserve sArrErrMessageStack(iErrMessageStackSize)
            Return s
        Else
            Return Nothing

        End If

    End Function
    Private Sub ImsSwtchOut_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Setpoint_is_defined_Flag(1) = False
    End Sub

    ''' <summary>
    ''' When the button shows csResume, it closes the port if Port_Stop_Flag is set, disables Stop
    ''' and LED and returns True. Otherwise, with Port_Cont_Flag set, it tries to reopen the port
    ''' with the stored settings. A failed reopen marks the board busy, shows the message, starts
    ''' Timer1 and returns True. A successful reopen, or no flag set, returns False.
    ''' </summary>
    Private Function Do_Suspend_Resune() As Boolean
        If btnSuspendResume.Text = csResume Then

            If Port_Stop_Flag = True Then
                m_CommPort.Close()
                Port_Stop_Flag = False
            End If
            Me.SetButtonAsEnabled(btnStop, False)
            Me.SetButtonAsEnabled(btnLED, False)
            Return True
        End If

        If Port_Cont_Flag = True Then

            Try
                m_CommPort.Close()
                Port_Cont_Flag = False
                m_CommPort.Open(m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
                Board_isBuzy_by_another_Application = False
                LbLErrorMessage.Text = PrevLbLNext_Text
                If Me.LbLStatus.Text = csIDLE Then
                    Me.SetButtonAsEnabled(btnStop, False)
                    ' While idle, Stop stays off and LED is enabled only if it is visible.
                    Me.SetButtonAsEnabled(btnLED, btnLED.Visible)
                Else
                    Me.SetButtonAsEnabled(btnStop, True)
                    Me.SetButtonAsEnabled(btnLED, True)
                End If
            Catch ex As Exception
                ' Setting the text back to csResume and Port_Cont_Flag back to True lets the next
                ' call retry the reopen.
                btnSuspendResume.Text = csResume
                Port_Cont_Flag = True
                Port_Stop_Flag = False
                LbLErrorMessage.Text = csBoard_isBuzy_by_another_Application
                Board_isBuzy_by_another_Application = True
                LbLErrorMessage.Visible = True
                Timer1.Enabled = True
                Return True
            End Try

        End If

        Return False
    End Function
    ''' <summary>
    ''' Steps ProgressBar0 through 1 to 10 with a full form repaint at each step and no delay, then
    ''' hides it.
    ''' </summary>
    Private Sub Show_progress_bar()
        ProgressBar0.Visible = True
        ProgressBar0.Value = 0
        ProgressBar0.Maximum = 10
        Dim x As Integer
        For x = 1 To 10
            ProgressBar0.Value = x
            Refresh()
        Next
        ProgressBar0.Visible = False
    End Sub

    ''' <summary>
    ''' Does nothing until Activated_form_Flag is set. The text is converted to Single through late
    ''' binding, and values above 150000 are rejected, so 150000 passes and 150000.5 fails. A
    ''' conversion failure lands in the Catch as Invalid Data. Either way Blok_AllTxtBoxes receives
    ''' the final flag.
    ''' </summary>
    Private Sub Txt_Valid_Test(ByVal sender As Object, ByRef txt_ErrMsg As String, ByRef txt_Invalid_flag As Boolean)
        Dim fla As Single
        If Not Activated_form_Flag Then Exit Sub

        Try
            txt_Invalid_flag = Not (Not_number_test(sender))
            If txt_Invalid_flag = False Then
                fla = sender.text
                If Not (fla <= 150000) Then
                    txt_Invalid_flag = True
                    Me.LbLErrorMessage.Text = "Value must be less than " & 150000
                End If
            Else
                Me.LbLErrorMessage.Text = "Invalid Data"
            End If
            ' On a valid value the label is left unchanged, so txt_ErrMsg receives whatever text
            ' was already shown.
            txt_ErrMsg = Me.LbLErrorMessage.Text
            Blok_AllTxtBoxes(sender, txt_Invalid_flag)


        Catch ex As Exception
            txt_Invalid_flag = True
            Me.LbLErrorMessage.Text = "Invalid Data"
            txt_ErrMsg = Me.LbLErrorMessage.Text
            Blok_AllTxtBoxes(sender, txt_Invalid_flag)
        End Try

    End Sub
    ''' <summary>
    ''' Busy-waits until more than Time_ms ticks have passed, pumping window messages each pass.
    ''' Other event handlers can therefore run in the middle of the caller.
    ''' </summary>
    Private Sub MySleep(ByVal Time_ms As Integer)
        Dim k As Integer
        Dim t_ks As Integer
        t_ks = GetTickCount()

        While True
            k = GetTickCount() - t_ks
            If k > Time_ms Then

                Exit While
            End If
            System.Windows.Forms.Application.DoEvents()
        End While

    End Sub
    Private Sub CMenuReject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMenuReject.Click


    End Sub
    ''' <summary>
    ''' Splits iTime_ms into ten waits of iTime_ms/10, rounded to an Integer, with a 10-point step
    ''' each, then waits once more. For example, 2000 ms gives ten 200 ms steps up to 100, plus a
    ''' final 200 ms, about 2200 ms in all.
    ''' </summary>
    Private Sub ShowProgressBar_0(ByVal iTime_ms As Integer)
        Const cDeltaFactor As Single = 10
        Dim i, delta_T_ms, iPorcent_Step As Integer
        delta_T_ms = iTime_ms / cDeltaFactor
        iPorcent_Step = 100 / cDeltaFactor
        Me.LbLErrorMessage.Text = "Wait, please."
        ProgressBar_0_flag = True


        Try
            ProgressBar_0.Visible = True
            ProgressBar0.Maximum = 100
            ProgressBar0.Minimum = 0
            ProgressBar_0.Value = 0
            ' Places the bar directly under the error label, with the same left edge and width.
            ProgressBar_0.Top = LbLErrorMessage.Top + LbLErrorMessage.Height
            ProgressBar_0.Width = LbLErrorMessage.Width
            ProgressBar_0.Left = LbLErrorMessage.Left

            For i = 0 To cDeltaFactor - 1
                MySleep(delta_T_ms)
                ProgressBar_0.Value = ProgressBar_0.Value + iPorcent_Step
            Next i
            MySleep(delta_T_ms)
            ProgressBar_0.Value = ProgressBar_0.Maximum
            ProgressBar_0.Visible = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the control's font with the same name and size. Style 0 to 3 maps to regular, bold,
    ''' italic and bold italic; any other value keeps the zero default, regular. The new font is
    ''' assigned to the control and also returned.
    ''' </summary>
    Private Function Get__Font(ByVal Control_Err As System.Windows.Forms.Control, ByVal FontStyle As Byte) As System.Drawing.Font
        Dim defaultStyle, boldStyle, italicStyle, boldItalicStyle As System.Drawing.FontStyle
        Dim sSFontStyle As System.Drawing.FontStyle
        Dim FontName As String
        Dim FontSize As Single
        'Font styles are specified in an enumeration so they can be combined
        defaultStyle = 0
        boldStyle = System.Drawing.FontStyle.Bold
        italicStyle = System.Drawing.FontStyle.Italic
        boldItalicStyle = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic

        FontName = Control_Err.Font.Name
        FontSize = Control_Err.Font.Size
        Select Case FontStyle
            Case 0
                sSFontStyle = defaultStyle
            Case 1
                sSFontStyle = boldStyle
            Case 2
                sSFontStyle = italicStyle
            Case 3
                sSFontStyle = boldItalicStyle
        End Select

        Control_Err.Font = New System.Drawing.Font(FontName, FontSize, sSFontStyle, System.Drawing.GraphicsUnit.Point, 177)
        Return Control_Err.Font
    End Function
    ''' <summary>
    ''' Averages numeric entries of iRd in groups of sampRate and writes one integer per line, each
    ''' ending in a carriage return. Index 0 and the last element are skipped. For example, with
    ''' sampRate 2 and entries 10, 20, 30, 40, 50 the output is 15, 35, 50, since the last group is
    ''' divided by its own count.
    ''' </summary>
    Private Function Get_New_Block(ByVal sampRate As Integer) As String
        Dim NumElem, i, iCounter, iSum As Integer
        Dim sData As String = ""
        Dim SampRateCur As Integer
        NumElem = iRd.Length()
        Dim s, ss As String
        ss = ""
        SampRateCur = sampRate
        iCounter = 0
        iSum = 0
        Try
            For i = 1 To NumElem - 2

                If IsNumeric2(iRd(i)) Then
                    ss = iRd(i)
                    iCounter = iCounter + 1
                    If iCounter <= SampRateCur Then
                        iSum = iSum + iRd(i)
                    Else
                        ' Assigning the quotient to an Integer rounds it. An exception part way
                        ' through returns the lines built so far.
                        iSum = iSum / (SampRateCur)
                        sData = sData & iSum & vbCr
                        iSum = iRd(i)
                        iCounter = 1

                    End If
                Else

                End If
            Next i
            iSum = iSum / iCounter
            sData = sData & iSum & vbCr
            Return sData
        Catch ex As Exception
            Return sData

        End Try
    End Function
    ''' <summary>
    ''' Repeatedly sends x, reads up to 4 bytes and waits 10 ms. It returns True once the reply
    ''' contains ms=, or False after cFastModeBlockSize milliseconds.
    ''' </summary>
    Private Function Set_Board_in_Gen_Mode() As Boolean
        Dim i, iTstart, GenModeDetectionTime_ms As Integer
        Dim res As String

        GenModeDetectionTime_ms = Me.cFastModeBlockSize
        iTstart = GetTickCount()
        While True
            i = GetTickCount() - iTstart

            If i > GenModeDetectionTime_ms Then
                Return False
            Else
            End If

            m_CommPort.WriteCOM("x")
            Try
                m_CommPort.ReadCOM(4)
            Catch ex As Exception
            End Try
            MySleep(10)
            res = m_CommPort.InputStreamString
            If res.IndexOf("ms=") >= 0 Then
                Return True
            End If
            Application.DoEvents()
        End While

    End Function

    ''' <summary>
    ''' Reads the board's stored baud rate and accepts only 19200, 28800, 38400, 57600 or 115200.
    ''' Another numeric value, for example 9600, is taken as 115200 without being written back. A
    ''' non-numeric reply, or any exception, writes 115200 to the board and assumes that rate.
    ''' </summary>
    Private Sub ReadSPIBaudRate2()
        Dim response As String
        Dim ibaud As Integer
        Try
            Read_LCIC_WIM(cR115BaudRate, LBLWork, "0", response, cD115BaudRate)
            If IsNumeric2(response) Then
                ' Going through Single first lets a reply such as 57600.0 convert to 57600.
                ibaud = Convert.ToInt32(Convert.ToSingle(response))
                Select Case ibaud
                    Case 19200, 28800, 38400, 57600, 115200
                        iBaudRateCurBrd = ibaud
                    Case Else
                        iBaudRateCurBrd = 115200
                End Select
            Else
                Write_LCIC_WIM(cW115BaudRate & Convert.ToString(Convert.ToInt32(115200)) & vbCr, "115", LBLWork, "0", response)
                iBaudRateCurBrd = 115200
            End If

        Catch ex As Exception
            Write_LCIC_WIM(cW115BaudRate & Convert.ToString(Convert.ToInt32(115200)) & vbCr, "115", LBLWork, "0", response)
            iBaudRateCurBrd = 115200
        End Try
    End Sub


    ''' <summary>
    ''' Adds one menu item, titled RS485-&gt; and the one-based address, for each checked entry 0 to
    ''' 63 in the address list, and wires each to SelectRS485address_Click. The item for
    ''' iFirstRS485Address is then disabled and checked, and iPrev_RS485Address is set from it.
    ''' </summary>
    Public Sub CreateItemsForConMenu()
        Dim j, iCR485Count, iCheckedAddress As Integer
        Dim iCheckSTate As CheckState

        iPrev_RS485Address = iFirstRS485Address
        For j = 0 To 63
            iCheckSTate = F_SEL_RS485Address.ChkLstbxRS485Address.GetItemCheckState(j)
            If iCheckSTate = CheckState.Checked Then
                MenuItem64(j) = New MenuItem()
                Me.ContextMenuSelectAddress.MenuItems.AddRange(New MenuItem() {MenuItem64(j)})
                ' The menu position comes from a running count of checked addresses, starting at
                ' 0, so items appear in address order.
                MenuItem64(j).Index = iCR485Count
                iCR485Count = iCR485Count + 1
                MenuItem64(j).Text = "RS485->" & j + 1
                If j + 1 = iFirstRS485Address Then
                    iCheckedAddress = j
                End If
                AddHandler MenuItem64(j).Click, New System.EventHandler(AddressOf SelectRS485address_Click)

            End If
        Next j

        If iCheckedAddress >= 0 And iCheckedAddress <= 63 Then
            MenuItem64(iCheckedAddress).Enabled = False
            ' Checked is set to the inverse of Enabled, so the current address shows as ticked and
            ' cannot be chosen again.
            MenuItem64(iCheckedAddress).Checked = Not (MenuItem64(iCheckedAddress).Enabled)
            iPrev_RS485Address = iCheckedAddress + 1
        End If

    End Sub

End Class
