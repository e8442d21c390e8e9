' Builds and removes the rows of an axle table on a weighing form, and drives a controller over a
' serial port with short text commands. Every serial exchange here follows one pattern: write a
' command, call Delay, call ReadCOM with a character limit, cut InputStreamString to the count
' read, then check the reply. Weighting_Truck polls the wheel count through Is_NewTruck_Axle; when
' the count grows, Show_Truck_Axles asks for axle data, and LocateAxlesData turns a new axle
' number into a row through CreateNewAxle. Rows live in parallel arrays indexed 1..NewAxleCounter,
' which CreateNewAxle, DeleteAxle and DeleteAllAxles all share. The Start and Stop handlers reset
' or set the status flags and timing fields that the polling depends on.
Imports NineRays.Win.Widgets
Imports System
Imports System.IO.Ports
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient


Imports NineRays.Win.Widgets.Common

Partial Public Class A2d_Weight : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one axle row. It increments NewAxleCounter, grows every parallel array to that
    ''' bound, and builds a GroupBox and five labels that copy their positions and sizes from the
    ''' Base template controls. The box is then added to GrAxlesAll. LastAxle "" only updates the
    ''' caption. A value such as "Fill3" parses what follows its first four characters and calls
    ''' Fill_AxleLine(3).
    ''' </summary>
    Public Sub CreateNewAxle(ByVal LastAxle As String)
        Dim PointGrAxleLine, PointLbLAxlesSerNumber, PointLbLWheelLeft, PointLbLWheelRight, PointLbLAxlesError As Point
        Dim PointLbLAxlesHelp As Point
        Dim TotalHeight As Integer
        Try
            Dim SizeLbLAxlesSerNumberBase, SizeLbLWheelLeftBase, SizeLbLWheelRightBase As Size
            Dim SizeLbLAxlesErrorBase, SizeLbLAxlesHelpBase As Size

            ' Template positions and sizes are read before any new control exists, and each new
            ' label reuses its template's location inside the new group box.
            PointGrAxleLine = Me.GrAxlesLineBase.Location
            PointLbLAxlesSerNumber = Me.LbLAxlesSerNumberBase.Location
            PointLbLWheelLeft = Me.LbLWheelLeftBase.Location
            PointLbLWheelRight = Me.LbLWheelRightBase.Location
            PointLbLAxlesError = Me.LbLAxlesErrorBase.Location
            PointLbLAxlesHelp = Me.LbLAxlesHelpBase.Location


            SizeLbLAxlesSerNumberBase = Me.LbLAxlesSerNumberBase.Size
            SizeLbLWheelLeftBase = Me.LbLWheelLeftBase.Size
            SizeLbLWheelRightBase = Me.LbLWheelRightBase.Size
            SizeLbLAxlesErrorBase = Me.LbLAxlesErrorBase.Size
            SizeLbLAxlesHelpBase = Me.LbLAxlesHelpBase.Size


            ' The counter is raised before the ReDim so that the new upper bound equals the new
            ' row's index: going from 2 rows to 3 redims every array to 0..3 and fills slot 3, and
            ' slot 0 is never filled here.
            NewAxleCounter = NewAxleCounter + 1
            If CurrWheel > 0 Then
                If CurrWheel <> (NewAxleCounter * 2) Then
                End If
            End If
            ' Preserve keeps the references to earlier rows; without it those array slots would be
            ' cleared while their controls stayed on screen.
            ReDim Preserve LbLAxleSerNumLR(NewAxleCounter), LbLAxleLeft2(NewAxleCounter), LbLAxleRight(NewAxleCounter)
            ReDim Preserve LbLAxleErrorLR(NewAxleCounter), LbLAxleHelpLR(NewAxleCounter)
            ReDim Preserve toolTipAxleHelpLR1(NewAxleCounter), toolTipAxleHelpLR2(NewAxleCounter)
            ReDim Preserve fAxleWeightLplusR(NewAxleCounter), fAxleSpeedLAverR(NewAxleCounter)
            ReDim Preserve GrAxleLineLR(NewAxleCounter)

            LbLAxleSerNumLR(NewAxleCounter) = New Label
            LbLAxleLeft2(NewAxleCounter) = New Label
            LbLAxleRight(NewAxleCounter) = New Label
            LbLAxleErrorLR(NewAxleCounter) = New Label
            LbLAxleHelpLR(NewAxleCounter) = New Label
            GrAxleLineLR(NewAxleCounter) = New GroupBox
            toolTipAxleHelpLR1(NewAxleCounter) = ""
            toolTipAxleHelpLR2(NewAxleCounter) = ""

            ' CreateNewGrBox gives the box the template location and a fixed 605x40 size; Top and
            ' Width are then replaced below.
            CreateNewGrBox(GrAxleLineLR(NewAxleCounter), PointGrAxleLine)
            ' Later rows stack under the previous one and overlap it by 10 pixels: a previous Top
            ' of 100 with Height 40 gives 130. The first row sits 30 pixels below the template,
            ' and its Top is kept in StartFirstTop.
            If NewAxleCounter > 1 Then
                GrAxleLineLR(NewAxleCounter).Top = GrAxleLineLR(NewAxleCounter - 1).Top + GrAxleLineLR(NewAxleCounter - 1).Height - 10
            Else
                GrAxleLineLR(NewAxleCounter).Top = GrAxlesLineBase.Top + NewAxleCounter * 30
                StartFirstTop = GrAxleLineLR(NewAxleCounter).Top
            End If
            GrAxleLineLR(NewAxleCounter).Width = Me.GrAxlesLineBase.Width

            CreateNewLabel(GrAxleLineLR(NewAxleCounter), LbLAxleSerNumLR(NewAxleCounter), PointLbLAxlesSerNumber, SizeLbLAxlesSerNumberBase)
            GrAxleLineLR(NewAxleCounter).Controls.Add(LbLAxleSerNumLR(NewAxleCounter))

            CreateNewLabel(GrAxleLineLR(NewAxleCounter), LbLAxleLeft2(NewAxleCounter), PointLbLWheelLeft, SizeLbLWheelLeftBase)
            GrAxleLineLR(NewAxleCounter).Controls.Add(LbLAxleLeft2(NewAxleCounter))

            CreateNewLabel(GrAxleLineLR(NewAxleCounter), LbLAxleRight(NewAxleCounter), PointLbLWheelRight, SizeLbLWheelRightBase)
            GrAxleLineLR(NewAxleCounter).Controls.Add(LbLAxleRight(NewAxleCounter))

            CreateNewLabel(GrAxleLineLR(NewAxleCounter), LbLAxleErrorLR(NewAxleCounter), PointLbLAxlesError, SizeLbLAxlesErrorBase)
            GrAxleLineLR(NewAxleCounter).Controls.Add(LbLAxleErrorLR(NewAxleCounter))

            CreateNewLabel(GrAxleLineLR(NewAxleCounter), LbLAxleHelpLR(NewAxleCounter), PointLbLAxlesHelp, SizeLbLAxlesHelpBase)
            GrAxleLineLR(NewAxleCounter).Controls.Add(LbLAxleHelpLR(NewAxleCounter))
            ' The "?" help label reuses the template's mouse handlers, and its tooltip starts
            ' empty, as do the matching toolTipAxleHelpLR1/2 entries.
            AddHandler LbLAxleHelpLR(NewAxleCounter).MouseMove, AddressOf Me.LbLAxlesHelpBase_MouseMove
            AddHandler LbLAxleHelpLR(NewAxleCounter).MouseLeave, AddressOf Me.LbLAxlesHelpBase_MouseLeave
            LbLAxleHelpLR(NewAxleCounter).Text = "?"
            toolTip1.SetToolTip(LbLAxleHelpLR(NewAxleCounter), "")

            Me.GrAxlesAll.Controls.Add(GrAxleLineLR(NewAxleCounter))
            Select Case LastAxle
                Case ""
                    GrAxlesAll.Text = "Axles(" & NewAxleCounter & ")"
                Case Else
                    Dim iIndexNumb As Integer
                    Dim Numbr As Integer
                    iIndexNumb = LastAxle.IndexOf("Fill")
                    If iIndexNumb >= 0 Then
                        ' Substring(4) takes everything after the first four characters, so
                        ' "Fill12" gives 12; a non-numeric tail makes CInt throw, which the catch
                        ' below logs.
                        Numbr = (CInt(LastAxle.Substring(4)))
                        Fill_AxleLine(Numbr)
                    Else

                    End If
            End Select
            ScrollColl.Add(GrAxleLineLR(NewAxleCounter))
            ' TotalHeight is the row height minus the 10-pixel overlap, 30 for a 40-pixel box.
            ' When the new row's bottom passes the GrAxlesAll height, the content shifts up by
            ' that amount and totalShift records it; with btnLED visible the shift is applied
            ' three times in all.
            TotalHeight = GrAxleLineLR(NewAxleCounter).Height - 10
            If GrAxleLineLR(NewAxleCounter).Top + TotalHeight > Me.GrAxlesAll.Height Then
                totalShift += TotalHeight
                Do_ShiftTop(-TotalHeight)
                If Me.btnLED.Visible Then
                    totalShift += TotalHeight
                    Do_ShiftTop(-TotalHeight)
                    totalShift += TotalHeight
                    Do_ShiftTop(-TotalHeight)
                End If
            End If

        Catch ex As Exception
            ' Exceptions are only logged, so the caller carries on with whatever part of the row
            ' was already built and with the counter already raised.
            Print_Log_A2D_Wgt("CreateNewAxle() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Styles a group box as an axle row: template location, fixed 605x40 size, no tab stop, and
    ''' the same Name as the template for every box.
    ''' </summary>
    Public Sub CreateNewGrBox(ByVal GrBox As GroupBox, ByVal LLocation As Point)
        Try
            GrBox.BackColor = System.Drawing.SystemColors.ControlLight
            GrBox.Location = LLocation
            GrBox.Name = "GrAxlesLineBase"
            GrBox.Size = New System.Drawing.Size(605, 40)
            GrBox.TabIndex = 4
            GrBox.TabStop = False
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' Gives a row label the shared look: a 3D border and the serial-number template's font. It
    ''' places the label at the given location and size and adds it to GrBox. Tag gets the current
    ''' NewAxleCounter, which is the index of the row being built when CreateNewAxle is the caller.
    ''' The text stays "Axles#" until later code overwrites it.
    ''' </summary>
    Public Sub CreateNewLabel(ByVal GrBox As GroupBox, ByVal NewLabel As Label, ByVal LLocation As Point, ByVal sz As Size)
        Dim FontOfLbLAxlesSerNumber As Font
        Try
            FontOfLbLAxlesSerNumber = Me.LbLAxlesSerNumberBase.Font

            NewLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
            NewLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            NewLabel.Font = FontOfLbLAxlesSerNumber
            NewLabel.Location = LLocation
            NewLabel.Name = "NewLabel"
            NewLabel.Size = sz
            NewLabel.TabIndex = 4
            NewLabel.Text = "Axles#"
            NewLabel.Tag = NewAxleCounter
            GrBox.Controls.Add(NewLabel)

        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' Sends "w"; only a reply containing "w" plus a carriage return resets iFlag_Truck_Status to 0
    ''' and then waits Delay(1111). TimeoutCounter rises on every call, whatever the reply.
    ''' </summary>
    Public Sub RunToWimMode()
        Dim LbStr As String = ""
        Try
            m_CommPort.WriteCOM("w")
            Delay(10)

            TimeoutCounter += 1

            Dim inCount As Integer = m_CommPort.ReadCOM(20)
            If inCount > 0 Then
                LbStr = m_CommPort.InputStreamString
                ' Substring(0, inCount) needs InputStreamString to hold at least inCount
                ' characters; a shorter string throws and is logged.
                LbStr = LbStr.Substring(0, inCount)
                If LbStr.IndexOf("w" & vbCr) >= 0 Then
                    iFlag_Truck_Status = 0
                    Delay(1111)
                Else
                    System.Diagnostics.Debugger.Break()
                End If
            Else
                System.Diagnostics.Debugger.Break()
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("RunToWimMode()  ex" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the base column headers, with the unit taken from the current Cbx_Unit text.
    ''' </summary>
    Public Sub StartTruck()
        LbLWheelLeftBase.Text = "Left Weight (" & Cbx_Unit.Text & " / %)"
        LbLWheelRightBase.Text = "Right Weight (" & Cbx_Unit.Text & " / %)"
        LbLAxlesErrorBase.Text = "Error Code"
    End Sub

    ''' <summary>
    ''' Dispose also detaches a control from its actual parent, which covers the row labels that sit
    ''' inside group boxes rather than directly on the form.
    ''' </summary>
    Public Sub RemoveOldControl(ByVal OldsLabel As Control)
        Me.Controls.Remove(OldsLabel)
        OldsLabel.Dispose()
    End Sub

    ''' <summary>
    ''' Deletes only the last row, the one at index NewAxleCounter.
    ''' </summary>
    Private Sub btnDeleteAxle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteAxle.Click
        DeleteAxle(NewAxleCounter)
    End Sub

    ''' <summary>
    ''' Sends the channel number as text and expects it back as a number, then sends "_" and reads
    ''' up to 6 characters. The result is either that reply, when it equals csLastZeroFromCalib, or
    ''' csLastZeroFromManual for no reply or any mismatch. There is no Try here, so a non-numeric
    ''' first reply makes CDbl throw to the caller.
    ''' </summary>
    Public Function getZeroFrom(ByVal Channel As Integer) As String
        m_CommPort.WriteCOM("" & Channel)
        Delay(10)
        Dim inCount As Integer = m_CommPort.ReadCOM(30)
        If inCount > 0 Then
            Dim LbStr As String = m_CommPort.InputStreamString
            LbStr = LbStr.Substring(0, inCount)
            If CDbl(LbStr) = Channel Then
                m_CommPort.WriteCOM("_")
                Delay(30)
                inCount = m_CommPort.ReadCOM(6)
                If inCount > 0 Then
                    LbStr = m_CommPort.InputStreamString
                    LbStr = LbStr.Substring(0, inCount)
                    If LbStr = csLastZeroFromCalib Then
                        Return (LbStr)
                    End If
                End If
            End If
        End If
        Return (csLastZeroFromManual)
    End Function

    ''' <summary>
    ''' Sends "x" and reads up to 30 characters of reply; the reply changes no state, and exceptions
    ''' are logged.
    ''' </summary>
    Public Sub ExitFromWim_mode()
        Try
            m_CommPort.WriteCOM("x")
            Delay(10)

            Dim inCount As Integer = m_CommPort.ReadCOM(30)
            If inCount > 0 Then
                Dim LbStr As String = m_CommPort.InputStreamString
                LbStr = LbStr.Substring(0, inCount)
                If LbStr = "x" & vbCr Then
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("ExitFromWim_mode() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the per-truck state before a new run: error text, data-lost flags, scroll shift and
    ''' timing marks. The truck ID is locked. If a previous truck's summary button is showing, every
    ''' axle row is removed first.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        btnStop.Visible = True
        btnLED.Visible = False
        Frm_TruckSummary.Hide()
        Me.VScrollBarAxlesAll.Visible = False
        Me.LbLErrorMessage.Text = ""
        Flag_Data_lost0 = False
        Flag_Data_lost = False
        totalShift = 0
        Me.txtTruckID.Enabled = False
        Me.txtTruckID.ForeColor = Color.Black
        Me.txtTruckID.BackColor = Color.White
        VScrollBarAxlesAllCounter = 0
        StartTimeOfLastAxle = 0
        StartTimeOfLastStop = 0

        If btnShowTruckSummary.Visible Then
            btnShowTruckSummary.Visible = False
            btnLED.Visible = False
            btnStop.Visible = True
            DeleteAllAxles()
        End If
        ' Dynamic mode restarts the wheel count and calls Do_Truck_StatusStartZero1. Static mode
        ' sets bFlag_UserPushedON and raises a negative wheel count to 0. Because the block above
        ' has already hidden btnShowTruckSummary, the check below finds it hidden and static mode
        ' always sets iFlag_Truck_StatusInStaic to 40.
        If sFlag_DynamicOrStatic_Mode = csDynamic Then
            NewWheelCounter = 0
            Do_Truck_StatusStartZero1()
        Else
            bFlag_UserPushedON = True
            If NewWheelCounter < 0 Then
                NewWheelCounter = 0
            Else
            End If
            If btnShowTruckSummary.Visible Then
            Else
                iFlag_Truck_StatusInStaic = 40
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts only 11 (start) or ciTruckStatusStop; any other value returns before the port is
    ''' touched. Both cases send "v". A start reply containing "v-&gt;On" plus CR enables Stop,
    ''' shows csHUNTING on green and sets the Ready status. A stop reply containing "v-&gt;Off" plus
    ''' CR re-enables the controls, shows csIDLE on yellow and sets the Stop status. A reply without
    ''' the expected text changes nothing.
    ''' </summary>
    Public Sub Start_or_Finish_Truck(ByVal Start11_or_Finish22 As Integer)
        Dim LbStr As String
        Try
            If (Start11_or_Finish22 <> 11) And (Start11_or_Finish22 <> ciTruckStatusStop) Then
                Exit Sub
            End If
            m_CommPort.WriteCOM("v")
            Delay(10)
            Dim ibytes As Integer = m_CommPort.ReadCOM(30)
            If ibytes > 0 Then
                LbStr = m_CommPort.InputStreamString
                LbStr = LbStr.Substring(0, ibytes)
                If Start11_or_Finish22 = 11 Then
                    If LbStr.IndexOf("v->On" & vbCr) >= 0 Then
                        SetButtonAsEnabled(btnStop, True)
                        btnStop.Focus()
                        LbLStatus.BackColor = Color.LightGreen
                        LbLStatus.Text = csHUNTING
                        iFlag_Truck_Status = ciTruckStatusReady
                    End If

                Else
                    If Start11_or_Finish22 = ciTruckStatusStop Then
                        If LbStr.IndexOf("v->Off" & vbCr) >= 0 Then
                            Do_controls_Enabled(True)
                            LbLStatus.BackColor = Color.LightYellow
                            LbLStatus.Text = csIDLE
                            iFlag_Truck_Status = ciTruckStatusStop
                        End If

                    Else
                        System.Diagnostics.Debugger.Break()
                    End If
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Start_or_Finish_Truck() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while IsTruckIdValid returns a message. It also refuses while less than
    ''' TimeLimitAfterLastAxle has passed since StartTimeOfLastAxle: with the last axle at 5000, now
    ''' 5300 and a limit of 1000, 300 &lt; 1000 and Stop is rejected. StartTimeOfLastStop is stored
    ''' even when rejected.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            Dim Ms As String = IsTruckIdValid(Me.txtTruckID.Text)
            If Ms <> "" Then
                Exit Sub
            End If
            StartTimeOfLastStop = GetTickCount_Ext()
            If StartTimeOfLastStop - StartTimeOfLastAxle < TimeLimitAfterLastAxle Then
                Me.LbLErrorMessage.Text = "Application still receives data from controller. ‘Stop’ is rejected."
                Exit Sub
            End If
            ' Acts only when Flag_Stop_MouseMove is set. Dynamic mode flags the stop and shows the
            ' summary at once. Static mode sets bFlag_UserPushedOFF and disables Stop.
            If Flag_Stop_MouseMove Then
                Me.LbLErrorMessage.Text = "Wait please..."
                If sFlag_DynamicOrStatic_Mode = csDynamic Then
                    Flag_Do_Stop_TruckDynamic = True
                    Show_Frm_TruckSummary()
                Else
                    bFlag_UserPushedOFF = True
                    SetButtonAsEnabled(btnStop, False)
                End If
            End If
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()

        End Try
    End Sub

    ''' <summary>
    ''' One polling step: axle data is requested only when Is_NewTruck_Axle reports a larger wheel
    ''' count.
    ''' </summary>
    Public Sub Weighting_Truck()
        If Is_NewTruck_Axle() Then
            Show_Truck_Axles()
        End If
    End Sub

    ''' <summary>
    ''' Sends any command and waits iDelay only when the reply echoes that command followed by a
    ''' carriage return; an empty reply does nothing.
    ''' </summary>
    Public Sub Do_SiM_Axle_CTRL_S(ByVal ChCmd As String, ByVal iDelay As Integer)
        If btnStart.Enabled = True And btnStop.Enabled = False Then
        End If
        Try
            m_CommPort.WriteCOM(ChCmd)
            Delay(20)
            Dim inCount As Integer = m_CommPort.ReadCOM(30)
            If inCount > 0 Then
                Dim LbStr As String = m_CommPort.InputStreamString
                LbStr = LbStr.Substring(0, inCount)
                If LbStr.IndexOf(ChCmd & vbCr) >= 0 Then
                    Delay(iDelay)
                Else
                    System.Diagnostics.Debugger.Break()
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Do_SiM_Axle_CTRL_S() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends "l" and expects "L=&lt;count&gt;" plus CR within 7 characters, which leaves room for
    ''' up to four digits. The local CurrWheel shadows the field, and Me.CurrWheel is the field.
    ''' Only even counts are taken. With the field at 4, a reply of "L=6" plus CR sets PrevWheel 4,
    ''' CurrWheel 6 and NextWheel 7, and returns True. An odd count such as 5 leaves the fields
    ''' untouched and returns False.
    ''' </summary>
    Public Function Is_NewTruck_Axle() As Boolean
        Dim LbStr As String
        Dim CurrWheel As Integer
        Try
            m_CommPort.WriteCOM("l")
            Delay(10)

            Dim inCount As Integer = m_CommPort.ReadCOM(7)
            If inCount > 0 Then
                m_CommPort.ClearInputBuffer()
                LbStr = m_CommPort.InputStreamString
                LbStr = LbStr.Substring(0, inCount)
                ' A reply shorter than two characters makes Substring throw and is logged;
                ' IndexOf(vbCr) > 0 needs at least one character before the carriage return.
                If LbStr.Substring(0, 2) = "L=" Then
                    LbStr = LbStr.Substring(2)
                    inCount = LbStr.IndexOf(vbCr)
                    If inCount > 0 Then
                        LbStr = LbStr.Substring(0, inCount)
                        If GlobalConsts.IsNumeric2(LbStr) Then
                            CurrWheel = CInt(LbStr)
                            If CurrWheel Mod 2 = 0 Then
                                PrevWheel = Me.CurrWheel
                                Me.CurrWheel = CurrWheel
                                NextWheel = Me.CurrWheel + 1
                                If PrevWheel < Me.CurrWheel Then
                                    Return (True)
                                End If
                            End If
                        Else
                            System.Diagnostics.Debugger.Break()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Is_NewTruck_Axle() ex " & ex.Message)
        End Try
        Return (False)
    End Function

    ''' <summary>
    ''' Sends "M" and reads up to 50 characters. A reply containing csNo_Axles is ignored. Otherwise
    ''' only the text before the first carriage return goes to LocateAxlesData, and a reply without
    ''' one is dropped.
    ''' </summary>
    Public Sub Show_Truck_Axles()
        Dim LbStr As String = ""
        Try
            m_CommPort.WriteCOM("M")
            Delay(10)

            Dim inCount As Integer = m_CommPort.ReadCOM(50)
            If inCount > 0 Then
                Dim iIndexNumb As Integer

                LbStr = m_CommPort.InputStreamString
                LbStr = LbStr.Substring(0, inCount)

                If LbStr.IndexOf(csNo_Axles) >= 0 Then
                Else
                    iIndexNumb = LbStr.IndexOf(vbCr)
                    If iIndexNumb >= 0 Then
                        LbStr = LbStr.Substring(0, iIndexNumb)
                        LocateAxlesData(LbStr)
                    End If
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Show_Truck_Axles() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads tab-separated fields: "#&lt;number&gt;", left weight, right weight, an error value and
    ''' an integer error code. A row is created only when the number is above the previous one. A
    ''' jump of more than one sets Flag_Data_lost0: after 2, a reply starting "#4" creates one row
    ''' and sets the flag. An equal number changes nothing. With no Try here, parse errors reach the
    ''' catch in Show_Truck_Axles.
    ''' </summary>
    Public Sub LocateAxlesData(ByVal AxlesData As String)
        Dim ItemsOfLine() As String
        Dim LeftWeight, RightWeight As Single
        Dim I_Err_Code As Integer
        Dim Str_Err_Code As String
        Dim ss As String
        Dim iIndexNumb As Integer

        PrevLastAxleNumber = LastAxleNumber
        With AxlesData
            ItemsOfLine = .Split(vbTab)
            ss = ItemsOfLine(0).Substring(1)
            If GlobalConsts.IsNumeric2(ss) Then
                LastAxleNumber = CInt(ss)
                If LastAxleNumber > PrevLastAxleNumber Then
                    Dim LbStr As String
                    CreateNewAxle("")
                    If LastAxleNumber > PrevLastAxleNumber + 1 Then
                        Flag_Data_lost0 = True
                    End If
                    ' Pads the number for display: "#7" becomes "7", then " 7", then "  7 "; "#12"
                    ' becomes " 12 ".
                    LbStr = ItemsOfLine(0).Replace("#", "")
                    If CInt(LbStr) < 10 Then
                        LbStr = " " & LbStr
                    End If
                    LbStr = " " & LbStr & " "
                    LbLAxleSerNumLR(NewAxleCounter).Text = LbStr
                    GrAxlesAll.Text = "Axles(" & CInt(LbStr) & ")"
                    LeftWeight = CSng(ItemsOfLine(1))
                    RightWeight = CSng(ItemsOfLine(2))
                    Str_Err_Code = ItemsOfLine(3)
                    I_Err_Code = CInt(ItemsOfLine(4))
                    ' The error-value field is converted to Single and passed together with the
                    ' integer code from the fifth field.
                    Do_LeftWgt_RightWgt_Err_Help(NewAxleCounter, LeftWeight, RightWeight, CSng(Str_Err_Code), I_Err_Code)
                ElseIf LastAxleNumber = PrevLastAxleNumber Then
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Enables or disables Start, the truck ID box, the change-ID button and the zero controls as
    ''' one group.
    ''' </summary>
    Public Sub Do_controls_Enabled(ByVal FT As Boolean)
        SetButtonAsEnabled(btnStart, FT)
        Me.txtTruckID.Enabled = FT
        Me.btnChangeTruckID.Enabled = FT
        Do_Zeros_enabled(FT)
    End Sub

    ''' <summary>
    ''' Removes and disposes the five labels and the group box of the given row, then sets
    ''' NewAxleCounter to one below that index. A value of 0 or less does nothing. The arrays keep
    ''' their size, and the next CreateNewAxle writes new controls into the freed slot.
    ''' </summary>
    Public Sub DeleteAxle(ByVal NewAxleNumber As Integer)
        Try
            If NewAxleNumber > 0 Then
                RemoveOldControl(LbLAxleSerNumLR(NewAxleNumber))
                RemoveOldControl(LbLAxleLeft2(NewAxleNumber))
                RemoveOldControl(LbLAxleRight(NewAxleNumber))
                RemoveOldControl(LbLAxleErrorLR(NewAxleNumber))
                RemoveOldControl(LbLAxleHelpLR(NewAxleNumber))
                RemoveOldControl(GrAxleLineLR(NewAxleNumber))
                NewAxleCounter = NewAxleNumber - 1
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("DeleteAxle() ex " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the axle-number tracking so that LocateAxlesData treats the next reported axle as
    ''' new, then removes rows from last to first until the counter reaches 0.
    ''' </summary>
    Public Sub DeleteAllAxles()
        PrevLastAxleNumber = 0
        LastAxleNumber = 0
        Do While NewAxleCounter > 0
            DeleteAxle(NewAxleCounter)
        Loop
        GrAxlesAll.Text = "Axles"
    End Sub

    ''' <summary>
    ''' Toggles the Suspend/Resume button. While it shows csResume it stays visible, and a message
    ''' explains that Resume must be clicked first.
    ''' </summary>
    Public Sub Do_CTRL_I()
        If btnSuspendResume.Visible = True Then
            If btnSuspendResume.Text = csResume Then
                Dim LbStr As String = "The controller is in status 'Suspend'" & vbCrLf
                LbStr += "First click 'Resume'" & vbCrLf
                LbStr += "and then type 'CTRL+I' again." & vbCrLf
                MessageBox.Show(LbStr, "Attention!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                btnSuspendResume.Visible = False
            End If
        Else
            btnSuspendResume.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a read address as channel*1000 + base: channel 2 with base 15 gives "R2015" plus CR.
    ''' A channel above 2147483 overflows the Integer multiplication.
    ''' </summary>
    Public Function getRAddr(ByVal Chan As Integer, ByVal AddressBase As Integer) As String
        Return ("R" & CStr(CInt((Chan * 1000)) + AddressBase) & vbCr)
    End Function

    ''' <summary>
    ''' Same arithmetic as getRAddr with a "W" prefix; getWAddrForChannel below returns the
    ''' identical string.
    ''' </summary>
    Public Function getWAddr(ByVal Chan As Integer, ByVal AddressBase As Integer) As String
        Return ("W" & CStr(CInt((Chan * 1000)) + AddressBase) & vbCr)
    End Function

    Public Function getWAddrForChannel(ByVal Chan As Integer, ByVal AddressBase As Integer) As String
        Return ("W" & CStr(CInt((Chan * 1000)) + AddressBase) & vbCr)
    End Function

    ''' <summary>
    ''' Returns the numeric address alone: channel 2 with base 15 gives 2015.
    ''' </summary>
    Public Function getiAddr(ByVal Chan As Integer, ByVal AddressBase As Integer) As Integer
        Return (CInt((Chan * 1000)) + AddressBase)
    End Function

    ''' <summary>
    ''' Disabled buttons also get the ScrollBar colour as text colour so they look greyed; enabling
    ''' restores ControlText.
    ''' </summary>
    Public Sub SetButtonAsEnabled(ByVal btnEn As MultimediaButton, ByVal FT As Boolean)
        btnEn.Enabled = FT
        If FT Then
            btnEn.ForeColor = SystemColors.ControlText
        Else
            btnEn.ForeColor = SystemColors.ScrollBar
        End If
    End Sub

    ''' <summary>
    ''' Disables the LED button and sets Flag_LED; Do_Scroll_TruckInfo_onLCD enables the button
    ''' again after the "s" echo or after an exception.
    ''' </summary>
    Private Sub btnLCD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLED.Click
        SetButtonAsEnabled(btnLED, False)
        Flag_LED = True
    End Sub

    ''' <summary>
    ''' Sends "s", waits Delay(222) and reads up to 5 characters. An echo of "s" plus CR re-enables
    ''' the LED button, while an empty reply leaves it disabled.
    ''' </summary>
    Public Sub Do_Scroll_TruckInfo_onLCD()
        Try
            m_CommPort.WriteCOM("s")
            Delay(222)

            Dim inCount As Integer = m_CommPort.ReadCOM(5)
            If inCount > 0 Then
                Dim LbStr As String = ""
                LbStr = m_CommPort.InputStreamString
                LbStr = LbStr.Substring(0, inCount)

                If LbStr.IndexOf("s" & vbCr) >= 0 Then
                    SetButtonAsEnabled(btnLED, True)

                Else
                    System.Diagnostics.Debugger.Break()
                End If
            End If
        Catch ex As Exception
            Print_Log_A2D_Wgt("Do_Scroll_TruckInfo_onLCD () ex " & ex.Message)
            System.Diagnostics.Debugger.Break()
            SetButtonAsEnabled(btnLED, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clears two three-slot filters: their sums, their indices and slots 0 to 2. Each filter array
    ''' needs at least three elements.
    ''' </summary>
    Public Sub InitWgtAfterFilters()
        ApplWgtFilterSum1 = 0
        ApplWgtFilterIndex1 = 0
        For I As Integer = 0 To 2
            ApplWgtFilter1(I) = 0
        Next
        ApplWgtFilterSum2 = 0
        ApplWgtFilterIndex2 = 0
        For I As Integer = 0 To 2
            ApplWgtFilter2(I) = 0
        Next
    End Sub

End Class
